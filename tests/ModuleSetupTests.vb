Public Class ModuleSetupTests

    <Fact>
    Public Sub M1_SecondValidationInstanceReportsMissingFirstInstance()
        Dim setup = CreateByProgId("SyncTool_NET.MailroomValidationSetup")
        setup.Application = NewApplication("LCI.Validation2", "Scan", "Extraction Server", "Extraction Validation 2")

        Assert.Empty(Send(setup, 1001))
        Dim errors = Send(setup, 1001)

        Assert.Equal(2, errors.Count)
        Assert.Equal("[Extraction Validation 2]: The first instance of ""Extraction Validation"" must be in the queue.", errors(1))
    End Sub

End Class
