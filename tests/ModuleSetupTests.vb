''' <summary>
''' Checks the queue-order rules of the validation, verification, correction and document-review
''' setup objects. Each object is created by ProgID and attached to a host application whose queue
''' is the list of module names passed to NewApplication. Each test drives the object through Send
''' with numeric events and reads the returned message list, where the entry at index 1 holds the
''' message under test. Event 1001 answers empty on its first call after attaching or after event 7,
''' and reports on the call after that, so the tests send it twice.
''' </summary>
Public Class ModuleSetupTests

    <Fact>
    Public Sub SecondValidationInstanceReportsMissingFirstInstance()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomValidationSetup")
        setup.Application = NewApplication("LCI.Validation2", "Scan", "Extraction Server", "Extraction Validation 2")

        Assert.Empty(Send(setup, 1001))
        Dim errors = Send(setup, 1001)

        ' The queue holds "Extraction Validation 2" but no plain "Extraction Validation", so the
        ' message names the offending instance in brackets before the rule.
        Assert.Equal(2, errors.Count)
        Assert.Equal("[Extraction Validation 2]: The first instance of ""Extraction Validation"" must be in the queue.", errors(1))
    End Sub

    <Fact>
    Public Sub VerificationNeedsValidationInTheQueue()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomVerificationSetup")
        setup.Application = NewApplication("LCI.Verification", "Scan", "Extraction Server", "Extraction Verification")

        ' With no project stored, event 1000 reports nothing for this queue; the queue rule only
        ' shows on the second 1001.
        Assert.Empty(Send(setup, 1000))
        Send(setup, 1001)
        Assert.Equal("The module ""Extraction Validation"" must be in the queue before verification.", Send(setup, 1001)(1))
    End Sub

    <Fact>
    Public Sub InstancesOutOfOrderAreReportedOnceWithoutProject()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomValidationSetup")
        setup.Application = NewApplication("LCI.Validation", "Extraction Server", "Extraction Validation 3", "Extraction Validation")

        Send(setup, 1001)
        ' Skip(1) drops the leading entry, so only the reported messages are checked for
        ' duplicates.
        Dim errors = Send(setup, 1001).Skip(1).ToList()

        Assert.Equal(errors.Distinct().Count(), errors.Count)
        Assert.NotEmpty(errors)
    End Sub

    <Fact>
    Public Sub AfterCancelVerificationSeesTheProjectSynchronizedMeanwhile()
        Dim app = NewApplication("LCI.Verification", "Extraction Server", "Extraction Validation", "Scan", "Extraction Verification")
        Dim setup = CreateByProgId("SyncTool_NET.MailroomVerificationSetup")
        setup.Application = app
        Assert.Empty(Send(setup, 1000))
        Send(setup, 7)

        ' The project is stored after event 7 with no further call to the setup, so the non-empty
        ' result of the next 1000 comes from the batch class as it is now.
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())

        Assert.NotEmpty(Send(setup, 1000))
    End Sub

    <Fact>
    Public Sub CorrectionAfterValidationIsAllowedAsWarningButIsAPublishError()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomCorrectionSetup")
        setup.Application = NewApplication("LCI.Correction", "Extraction Server", "Extraction Validation", "Extraction Correction")

        ' Event 1000 accepts this queue order while the second 1001 rejects it, so the two events
        ' judge the same queue differently.
        Assert.Empty(Send(setup, 1000))
        Send(setup, 1001)
        Assert.Equal("Document Extraction: no validation or document review may sit between ""Extraction Server"" and ""Extraction Correction"" in the queue.", Send(setup, 1001)(1))
    End Sub

    <Fact>
    Public Sub DocumentReviewNeedsTheServerBeforeIt()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomDocReviewSetup")
        setup.Application = NewApplication("LCI.DocReview", "Scan", "Extraction Document Review", "Extraction Server")

        Send(setup, 1001)
        ' Event 7 starts the pair over, so the 1001 right after it is again the empty first call.
        Send(setup, 7)
        Assert.Empty(Send(setup, 1001))
        Assert.Equal("The module ""Extraction Server"" must be in the queue before ""Extraction Document Review"".", Send(setup, 1001)(1))
    End Sub

End Class
