Imports Kofax.Capture.AdminModule.InteropServices
Imports SyncTool

Public Class WizardTests

    Private _app As HostApplication

    ''' <summary>
    ''' Opens the wizard from the Batch Class menu on a batch class that points at a copy of the
    ''' sample project, waits until the project is shown, and acts on it.
    ''' </summary>
    Private Sub OpenWizard(act As Action(Of frmMain2))
        _app = NewApplication("LCI.Mailroom", "Extraction Server", "Extraction Server 2")
        Dim setup = CreateByProgId("SyncTool_NET.MailroomServerSetup")
        setup.Application = _app
        _app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())
        WhileOpen(Of frmMain2)(Sub() Send(setup, 15, "Synchronize Extraction Project..."),
                               Sub(wizard)
                                   WaitFor(Function() wizard.Enabled AndAlso wizard.Tree_Classes.ListCount > 1)
                                   act(wizard)
                               End Sub)
    End Sub

    ''' <summary>Clicks the project class and creates a document class with a form type for it.</summary>
    Private Sub CreateDocumentClassFor(wizard As frmMain2, className As String)
        ClickRow(wizard.Tree_Classes, wizard.Tree_Classes.FindStringExact(0, 0, className))
        wizard.btnCreateDocClass.PerformClick()
    End Sub

    <Fact>
    Public Sub S5_W1_TheMenuOpensTheWizardOnTheProjectAndTheBatchClass()
        Dim classes As New List(Of String)
        OpenWizard(Sub(wizard)
                       For i = 0 To wizard.Tree_Classes.ListCount - 1
                           classes.Add(wizard.Tree_Classes.CellText(i, 0))
                       Next
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({"Project", "Invoice", "DomesticInvoice", "ForeignInvoice", "Letter"}, classes)
        Assert.Equal(255, _app.FieldTypes("ExtractionFieldType").Length)
    End Sub

    <Fact>
    Public Sub W16_NextLeadsOnOnlyOnceADocumentClassExists()
        Dim steps As New List(Of Object)
        OpenWizard(Sub(wizard)
                       steps.Add(wizard.btnNext.Enabled)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       steps.Add(wizard.UltraTabControl1.ActiveTab.Key)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({CObj(False), "Fields"}, steps)
    End Sub

    <Fact>
    Public Sub W15_ClosingWithoutSynchronizingDropsWhatWasCreated()
        Dim setup As BatchMappingSetup = Nothing
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       setup = wizard.BatchMappingSetup
                       Dim question = AnswerNext("Yes")
                       wizard.btnCancel.PerformClick()
                       WaitFor(Function() question.Count = 1)
                   End Sub)

        Assert.Equal(0, setup.GetDocClassDataCount())
        Assert.Equal(0, _app.ActiveBatchClass.DocumentClasses.Count)
    End Sub

    <Fact>
    Public Sub W5_W18_W21_W24_SynchronizeCreatesTheMappedClassesFieldsAndFolders()
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       wizard.btnAllFieldsToIndexFieldsAllClasses.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnAllNewFolderAndAssign.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnSynch.PerformClick()
                   End Sub)

        Dim letter = _app.ActiveBatchClass.DocumentClasses("Letter")
        Assert.Equal("FT_Letter", letter.FormTypes(1).Name)
        Assert.Equal("Sender", letter.IndexFields("Sender").Name)
        Assert.Equal("Customer", _app.ActiveBatchClass.FolderClasses(1).Name)
        Assert.Equal("Letter", modXML.DoUTF7Decoding(letter.FormTypes(1).CustomStorageString("TM.FT.TMClass")))
    End Sub

End Class
