Imports Kofax.Capture.AdminModule.InteropServices
Imports SyncTool

Public Class WizardTests

    <Fact>
    Public Sub S5_W1_TheMenuOpensTheWizardOnTheProjectAndTheBatchClass()
        Dim classes As New List(Of String)
        Dim app = OpenWizard(Sub(wizard)
                       For i = 0 To wizard.Tree_Classes.ListCount - 1
                           classes.Add(wizard.Tree_Classes.CellText(i, 0))
                       Next
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({"Project", "Invoice", "DomesticInvoice", "ForeignInvoice", "Letter"}, classes)
        Assert.Equal(255, app.FieldTypes("ExtractionFieldType").Length)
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
        Dim app = OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       setup = wizard.BatchMappingSetup
                       Dim question = AnswerNext("Yes")
                       wizard.btnCancel.PerformClick()
                       WaitFor(Function() question.Count > 0)
                   End Sub)

        Assert.Equal(0, setup.GetDocClassDataCount())
        Assert.Equal(0, app.ActiveBatchClass.DocumentClasses.Count)
    End Sub

    <Fact>
    Public Sub W5_W18_W21_W24_SynchronizeCreatesTheMappedClassesFieldsAndFolders()
        Dim app = OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       wizard.btnAllFieldsToIndexFieldsAllClasses.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnAllNewFolderAndAssign.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnSynch.PerformClick()
                   End Sub)

        Dim letter = app.ActiveBatchClass.DocumentClasses("Letter")
        Assert.Equal("FT_Letter", letter.FormTypes(1).Name)
        Assert.Equal("Sender", letter.IndexFields("Sender").Name)
        Assert.Equal("Customer", app.ActiveBatchClass.FolderClasses(1).Name)
        Assert.Equal("Letter", modXML.DoUTF7Decoding(letter.FormTypes(1).CustomStorageString("TM.FT.TMClass")))
    End Sub

    <Fact>
    Public Sub W6_W10_AddedDocumentClassCanBeDeletedAgain()
        Dim counts As New List(Of Integer)
        OpenWizard(Sub(wizard)
                       ClickTool(wizard, "Batch Class ...")
                       counts.Add(wizard.BatchMappingSetup.GetDocClassDataCount())
                       ClickRow(wizard.Tree_DocClasses, 0)
                       ClickTool(wizard, "Unassign Document Classes")
                       counts.Add(wizard.BatchMappingSetup.GetDocClassDataCount())
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({1, 0}, counts)
    End Sub

    <Fact>
    Public Sub W12_PropertiesFromTheWizardWaitForTheSynchronization()
        Dim copyProject As Boolean
        Dim app = OpenWizard(Sub(wizard)
                       WhileOpen(Of dlgProperties)(Sub() ClickTool(wizard, "Properties"),
                                                   Sub(dialog)
                                                       dialog.chkCopyProject.Checked = Not dialog.chkCopyProject.Checked
                                                       dialog.btnOK.PerformClick()
                                                   End Sub)
                       copyProject = wizard.BatchMappingSetup.BatchMapping.CSS_CopyProject
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.False(copyProject)
        Assert.Throws(Of KeyNotFoundException)(Function() app.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT"))
    End Sub

    <Fact>
    Public Sub W14_AboutShowsTheModule()
        Dim about As List(Of String) = Nothing
        OpenWizard(Sub(wizard)
                       about = AnswerNext("OK")
                       ClickTool(wizard, "About ...")
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal("About Synchronization Tool", about(0))
    End Sub

    <Fact>
    Public Sub W4_UnassignFormTypeDropsTheClassMapping()
        Dim letter As FormTypeData = Nothing
        Dim shown As String = Nothing
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ClickTool(wizard, "Unassign Form Type")
                       letter = wizard.BatchMappingSetup.GetDocClassData("Letter").GetFormTypeData("FT_Letter")
                       shown = wizard.Tree_Classes.CellText(wizard.Tree_Classes.FindStringExact(0, 0, "Letter"), 1)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.False(letter.ResultMappingExists("Letter"))
        Assert.Equal("", shown)
    End Sub

End Class
