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

    ''' <summary>Clicks the wizard's menu item of that caption, as the user does.</summary>
    Private Sub ClickTool(wizard As frmMain2, caption As String)
        Dim items = wizard.Controls.OfType(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of MenuStrip)()).
            SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)()).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripItem)())
        items.First(Function(i) i.Text.Replace("&", "") = caption).PerformClick()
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
                       WaitFor(Function() question.Count > 0)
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
        OpenWizard(Sub(wizard)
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
        Assert.Throws(Of KeyNotFoundException)(Function() _app.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT"))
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
