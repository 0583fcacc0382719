Imports Kofax.Capture.AdminModule.InteropServices
Imports SyncTool

Public Class WizardTests

    <Fact>
    Public Sub TheMenuOpensTheWizardOnTheProjectAndTheBatchClass()
        Dim classes As New List(Of String)
        Dim app = OpenWizard(Sub(wizard)
                       For i = 0 To wizard.Tree_Classes.ListCount - 1
                           classes.Add(wizard.Tree_Classes.CellText(i, 0))
                       Next
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        ' The class tree lists the project root first and then its classes in tree order; the host
        ' also ends up with an ExtractionFieldType field type of length 255.
        Assert.Equal({"Project", "Invoice", "DomesticInvoice", "ForeignInvoice", "Letter"}, classes)
        Assert.Equal(255, app.FieldTypes("ExtractionFieldType").Length)
    End Sub

    <Fact>
    Public Sub NextLeadsOnOnlyOnceADocumentClassExists()
        Dim steps As New List(Of Object)
        OpenWizard(Sub(wizard)
                       ' Next starts disabled, a document class added through the Batch Class tool
                       ' enables it, and after a class with its form type Next leads to the Fields
                       ' tab.
                       steps.Add(wizard.btnNext.Enabled)
                       ClickTool(wizard, "Batch Class ...")
                       steps.Add(wizard.btnNext.Enabled)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       steps.Add(wizard.UltraTabControl1.ActiveTab.Key)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({CObj(False), True, "Fields"}, steps)
    End Sub

    <Fact>
    Public Sub ClosingWithoutSynchronizingDropsWhatWasCreated()
        Dim setup As BatchMappingSetup = Nothing
        Dim app = OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       setup = wizard.BatchMappingSetup
                       ' The answer is prepared before cancel, and WaitFor holds until the
                       ' question has been shown and answered, because cancelling asks before the
                       ' wizard closes.
                       Dim question = AnswerNext("Yes")
                       wizard.btnCancel.PerformClick()
                       WaitFor(Function() question.Count > 0)
                   End Sub)

        ' Answering Yes empties the mapping's document classes and leaves none in the batch class.
        Assert.Equal(0, setup.GetDocClassDataCount())
        Assert.Equal(0, app.ActiveBatchClass.DocumentClasses.Count)
    End Sub

    <Fact>
    Public Sub AfterAFailedSynchronizationClosingStillAsksAndDropsWhatWasCreated()
        Dim failure As List(Of String) = Nothing
        Dim question As List(Of String) = Nothing
        Dim setup As BatchMappingSetup = Nothing
        OpenWizard(Sub(wizard)
                       ' The project's Letter class is renamed to contain a colon, which the
                       ' synchronization rejects with a message naming the class.
                       CreateDocumentClassFor(wizard, "Let:ter")
                       setup = wizard.BatchMappingSetup
                       ' Selecting the Synchronize tab directly skips the intermediate steps.
                       wizard.UltraTabControl1.Tabs("Synchronize").Selected = True
                       ' The failure message is answered with OK and its text kept for the assert
                       ' below.
                       failure = AnswerNext("OK")
                       wizard.btnSynch.PerformClick()
                       ' Closing after the failed synchronization still asks, and Yes drops what
                       ' was created.
                       question = AnswerNext("Yes")
                       wizard.Close()
                   End Sub, Function(project) project.Replace("<Class name=""Letter"">", "<Class name=""Let:ter"">"))

        Assert.Contains("Let:ter", failure(1))
        Assert.NotEmpty(question)
        Assert.Equal(0, setup.GetDocClassDataCount())
    End Sub

    <Fact>
    Public Sub ASelectedSubclassOfAClassThatBringsItsSubclassesIsCreatedOnce()
        Dim names As New List(Of String)
        OpenWizard(Sub(wizard)
                       ' Clicking Invoice and then also selecting DomesticInvoice gives a
                       ' multi-selection of a class and one of its own subclasses.
                       ClickRow(wizard.Tree_Classes, wizard.Tree_Classes.FindStringExact(0, 0, "Invoice"))
                       wizard.Tree_Classes.Selected(wizard.Tree_Classes.FindStringExact(0, 0, "DomesticInvoice")) = True
                       ' A Yes answer is prepared for the message box the create button shows with
                       ' this selection.
                       AnswerNext("Yes")
                       wizard.btnCreateDocClass.PerformClick()
                       For i = 0 To wizard.BatchMappingSetup.GetDocClassDataCount() - 1
                           names.Add(wizard.BatchMappingSetup.GetDocClassData(i).Name)
                       Next
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        ' Invoice brings its subclasses along, so DomesticInvoice is created once, not once for
        ' itself and again through Invoice.
        Assert.Equal({"DomesticInvoice", "ForeignInvoice", "Invoice"}, names)
    End Sub

    <Fact>
    Public Sub SynchronizeCreatesTheMappedClassesFieldsAndFolders()
        Dim app = OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       ' Each step is passed with its bulk button: all fields of all classes
                       ' become index fields, every folder level gets a new folder class, and the
                       ' last Next reaches the Synchronize step.
                       wizard.btnAllFieldsToIndexFieldsAllClasses.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnAllNewFolderAndAssign.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnNext.PerformClick()
                       wizard.btnSynch.PerformClick()
                   End Sub)

        Dim letter = app.ActiveBatchClass.DocumentClasses("Letter")
        ' The form type is named FT_ plus the class name and stores the project class in
        ' TM.FT.TMClass, UTF-7 encoded.
        Assert.Equal("FT_Letter", letter.FormTypes(1).Name)
        Assert.Equal("Sender", letter.IndexFields("Sender").Name)
        ' FolderClasses, like FormTypes, is indexed from 1 here.
        Assert.Equal("Customer", app.ActiveBatchClass.FolderClasses(1).Name)
        Assert.Equal("Letter", modXML.DoUTF7Decoding(letter.FormTypes(1).CustomStorageString("TM.FT.TMClass")))
    End Sub

    <Fact>
    Public Sub AddedDocumentClassCanBeDeletedAgain()
        Dim counts As New List(Of Integer)
        OpenWizard(Sub(wizard)
                       ' The Batch Class tool adds one document class; with its row clicked,
                       ' Unassign Document Classes removes it again.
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
    Public Sub PropertiesFromTheWizardWaitForTheSynchronization()
        Dim copyProject As Boolean
        Dim app = OpenWizard(Sub(wizard)
                       ' Toggling the box yields False, so it starts checked; the change stays in
                       ' the wizard's mapping and TM.COPYPROJECT is absent from the batch class,
                       ' so reading it throws.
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
    Public Sub AboutShowsTheModule()
        Dim about As List(Of String) = Nothing
        OpenWizard(Sub(wizard)
                       ' The About box is a message box whose first entry is its title.
                       about = AnswerNext("OK")
                       ClickTool(wizard, "About ...")
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal("About Synchronization Tool", about(0))
    End Sub

    <Fact>
    Public Sub UnassignFormTypeDropsTheClassMapping()
        Dim letter As FormTypeData = Nothing
        Dim shown As String = Nothing
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ' With Letter just created, Unassign Form Type drops the Letter mapping
                       ' from FT_Letter and clears the form type shown beside the class.
                       ClickTool(wizard, "Unassign Form Type")
                       letter = wizard.BatchMappingSetup.GetDocClassData("Letter").GetFormTypeData("FT_Letter")
                       shown = wizard.Tree_Classes.CellText(wizard.Tree_Classes.FindStringExact(0, 0, "Letter"), 1)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.False(letter.ResultMappingExists("Letter"))
        Assert.Equal("", shown)
    End Sub

    <Fact>
    Public Sub LoadProjectAsksFirstAndCancelLeavesTheWizardAsItWas()
        Dim other = CopySampleProject()
        Dim question As List(Of String) = Nothing
        Dim afterCancel As New List(Of Object)
        Dim loaded As String = Nothing
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ClickRow(wizard.Tree_DocClasses, 0)
                       ' The file for the open dialog and the Cancel answer are prepared before
                       ' the tool, because loading first asks whether to load.
                       ChooseFile(other)
                       question = AnswerNext("Cancel")
                       ClickTool(wizard, "Load Project...")
                       ' After Cancel the one document class, its one result mapping and the first
                       ' project file are all still in place.
                       afterCancel.AddRange({wizard.BatchMappingSetup.GetDocClassDataCount(), wizard.BatchMappingSetup.BatchMapping.ResultMappings.Count, wizard.BatchMappingSetup.Project.FileName})
                       ChooseFile(other)
                       AnswerNext("Yes")
                       ClickTool(wizard, "Load Project...")
                       loaded = wizard.BatchMappingSetup.Project.FileName
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal("Do you want to load this project?", question(1))
        ' The third item is compared with itself so this check covers only the counts; the next
        ' assert checks the file name.
        Assert.Equal({CObj(1), 1, afterCancel(2)}, afterCancel)
        Assert.NotEqual(other, afterCancel(2))
        Assert.Equal(other, loaded)
    End Sub

    <Fact>
    Public Sub AnUnassignedFormTypeIsOfferedWhenClassesAreAssignedToItsDocumentClass()
        Dim unassigned As Integer = -1
        Dim shown As String = Nothing
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ClickTool(wizard, "Form Type ...")
                       ' Form Type ... adds a form type named New Form Type with no class mapped
                       ' to it.
                       unassigned = wizard.BatchMappingSetup.GetDocClassData("Letter").GetFormTypeData("New Form Type").ResultMappings.Count
                       ClickRow(wizard.Tree_DocClasses, 0)
                       ClickRow(wizard.Tree_Classes, wizard.Tree_Classes.FindStringExact(0, 0, "DomesticInvoice"))
                       ' Assign Classes with DomesticInvoice selected opens a chooser listing the
                       ' unmapped form type; picking it maps the class to it, which the class tree
                       ' then shows in column 1.
                       WhileOpen(Of frmSelectFormType)(Sub() wizard.btnAssignClasses.PerformClick(),
                                                       Sub(form)
                                                           form.lstFormTypes.SelectedItem = "New Form Type"
                                                           form.btnOK.PerformClick()
                                                       End Sub)
                       shown = wizard.Tree_Classes.CellText(wizard.Tree_Classes.FindStringExact(0, 0, "DomesticInvoice"), 1)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal(0, unassigned)
        Assert.Equal("New Form Type", shown)
    End Sub

    <Fact>
    Public Sub NewFormTypeIsMadeForTheSelectedClassInTheDocumentClass()
        Dim assigned As Boolean
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ClickRow(wizard.Tree_Classes, wizard.Tree_Classes.FindStringExact(0, 0, "DomesticInvoice"))
                       ' Create Form Type adds to the current Letter document class a form type
                       ' named FT_ plus the clicked class and maps that class to it.
                       wizard.btnCreateFormType.PerformClick()
                       assigned = wizard.BatchMappingSetup.GetDocClassData("Letter").GetFormTypeData("FT_DomesticInvoice").ResultMappingExists("DomesticInvoice")
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.True(assigned)
    End Sub

    <Fact>
    Public Sub RenamedNewDocumentClassAndFormTypeKeepTheirClassesAndFields()
        Dim kept As New List(Of Object)
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       wizard.btnNext.PerformClick()
                       wizard.btnAllFieldsToIndexFields.PerformClick()
                       wizard.btnPrevious.PerformClick()
                       ' Row 0 of the document classes tree is the class and row 1 its form type;
                       ' renaming both must keep the Letter mapping and the Sender field mapping
                       ' made on the Fields step.
                       RenameRow(wizard, 0, "Letters")
                       RenameRow(wizard, 1, "FT_Letters")
                       Dim letters = wizard.BatchMappingSetup.GetDocClassData("Letters")
                       kept.AddRange({letters.GetFormTypeData("FT_Letters").ResultMappingExists("Letter"), letters.GetFieldMapping("Sender")?.ACFieldName})
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal({CObj(True), "Sender"}, kept)
    End Sub

    <Fact>
    Public Sub RenameRefusesAnEmptyNameAndANameThatDiffersOnlyInCase()
        Dim empty As List(Of String) = Nothing
        Dim duplicate As List(Of String) = Nothing
        Dim names As New List(Of String)
        OpenWizard(Sub(wizard)
                       ' Two clicks create Documents1 and Documents2.
                       ClickTool(wizard, "Batch Class ...")
                       ClickTool(wizard, "Batch Class ...")
                       empty = AnswerNext("OK")
                       ' A blank name is refused with a message and the old name stays; DOCUMENTS1
                       ' differs from row 0 only in case and is refused with its own message.
                       RenameRow(wizard, 0, " ")
                       duplicate = AnswerNext("OK")
                       RenameRow(wizard, 1, "DOCUMENTS1")
                       names.AddRange({wizard.Tree_DocClasses.CellText(0, 0), wizard.Tree_DocClasses.CellText(1, 0)})
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.Equal("It is not allowed to create a document class with an empty name.", empty(1))
        Assert.Equal("Enter unique name", duplicate(1))
        Assert.Equal({"Documents1", "Documents2"}, names)
    End Sub

    <Fact>
    Public Sub ExpandAllFromTheProjectMenuOpensEveryClass()
        Dim expanded As Boolean
        OpenWizard(Sub(wizard)
                       Dim invoice = wizard.Tree_Classes.FindStringExact(0, 0, "Invoice")
                       ' Invoice is collapsed first so the check shows the popup item expanded it.
                       wizard.Tree_Classes.ItemExpand(invoice) = False
                       ' Right-clicking row 0, the project root, opens the context menu that
                       ' ClickPopupItem finds as the only visible popup.
                       ClickRow(wizard.Tree_Classes, 0, button:=MouseButtons.Right)
                       ClickPopupItem(wizard, "Expand All")
                       expanded = wizard.Tree_Classes.ItemExpand(invoice)
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.True(expanded)
    End Sub

    <Fact>
    Public Sub HelpShowsTheTopicOfTheStep()
        Dim topics As New List(Of String)
        OpenWizard(Sub(wizard)
                       CreateDocumentClassFor(wizard, "Letter")
                       ' Nothing as the first item checks help on the current step without moving;
                       ' the second pass presses Next first.
                       For Each stepButton In {Nothing, wizard.btnNext}
                           stepButton?.PerformClick()
                           Dim help = AnswerNext("OK")
                           wizard.btnHelp.PerformClick()
                           WaitFor(Function() help.Count > 0)
                           ' The help message's first line, up to the first carriage return, is
                           ' the topic address: context 3 for the first step and 4 for the Fields
                           ' step.
                           topics.Add(help(1).Split(ChrW(13))(0))
                       Next
                       AnswerNext("Yes")
                       wizard.Close()
                   End Sub)

        Assert.EndsWith("/SynchronizationTool/default.htm#context=3", topics(0))
        Assert.EndsWith("/SynchronizationTool/default.htm#context=4", topics(1))
    End Sub

End Class
