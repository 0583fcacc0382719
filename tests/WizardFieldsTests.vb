Imports SyncTool
Imports lng = SyncTool.My.Resources.frmMain2_lng

''' <summary>The wizard's Fields, Folders and Folder Fields steps, driven as a user does.</summary>
Public Class WizardFieldsTests

    <Fact>
    Public Sub TheCellComboMapsAFieldToAnIndexFieldAndNoneUnassignsIt()
        Dim mapped As New List(Of String)
        OpenWizard(Sub(wizard)
                       ToFields(wizard)
                       wizard.btnAllFieldsToIndexFields.PerformClick()
                       ' The mapping object is fetched once before the combo is used, so the two
                       ' later reads show the same object changed in place.
                       Dim subject = wizard.BatchMappingSetup.BatchMapping.GetDocClassFieldMapping("Letter").FieldMappings("subject")
                       Dim sender = wizard.Tree_Fields.FindStringExact(0, 0, "Sender")
                       ' Picking Subject in the Sender row's combo sets the subject mapping's
                       ' XDocFieldName to "Sender"; picking the none item then clears it to an
                       ' empty string.
                       Choose(wizard.Tree_Fields, sender, "Subject")
                       mapped.Add(subject.XDocFieldName)
                       Choose(wizard.Tree_Fields, sender, lng.__none__)
                       mapped.Add(subject.XDocFieldName)
                       Close(wizard)
                   End Sub)

        Assert.Equal({"Sender", ""}, mapped)
    End Sub

    <Fact>
    Public Sub TheDisplayBoxMakesAMappedFieldTheDisplayField()
        Dim shown As String = Nothing
        OpenWizard(Sub(wizard)
                       ToFields(wizard)
                       wizard.btnAllFieldsToIndexFields.PerformClick()
                       ' Clicking column 2 of a mapped field's row makes it the display field,
                       ' which Tree_DC then shows in column 1 of the current document class row.
                       ClickRow(wizard.Tree_Fields, wizard.Tree_Fields.FindStringExact(0, 0, "Sender"), 2)
                       shown = wizard.Tree_DC.CellText(wizard.Tree_DC.ListIndex, 1)
                       Close(wizard)
                   End Sub)

        Assert.Equal("Sender", shown)
    End Sub

    <Fact>
    Public Sub NewFolderClassIsCreatedOnceAndATakenNameRefused()
        Dim refused As List(Of String) = Nothing
        Dim count As Integer
        OpenWizard(Sub(wizard)
                       ToFields(wizard)
                       wizard.btnNext.PerformClick()
                       ' The first Archive creates the folder class; the second identical name is
                       ' refused with one message box and adds no second class.
                       TypeIn("Archive", AddressOf wizard.btnCreateNewFolder.PerformClick)
                       refused = TypeIn("Archive", AddressOf wizard.btnCreateNewFolder.PerformClick)
                       count = wizard.BatchMappingSetup.GetFolderClassDataCount()
                       Close(wizard)
                   End Sub)

        Assert.Equal(1, count)
        Assert.Equal({lng.MsgInfo_FoldernameAlreadyExists}, refused)
    End Sub

    <Fact>
    Public Sub TheCombosMapABatchAndAFolderFieldAndATakenFolderFieldNameIsRefused()
        Dim mapped As New List(Of String)
        Dim refused As List(Of String) = Nothing
        OpenWizard(Sub(wizard)
                       ToFolderFields(wizard)
                       TypeIn("BatchNo", AddressOf wizard.btnNewFolderField.PerformClick)
                       ' While Tree_FC is on row 0, choosing the typed BatchNo in row 0's combo
                       ' maps it to the BatchReference batch field; after clicking row 1 the next
                       ' folder field maps to the customer folder's CustomerNumber.
                       Choose(wizard.Tree_FolderFields, 0, "BatchNo")
                       ClickRow(wizard.Tree_FC, 1)
                       TypeIn("Number", AddressOf wizard.btnNewFolderField.PerformClick)
                       Choose(wizard.Tree_FolderFields, 0, "Number")
                       ' Typing Number again in the same folder class is refused with one message,
                       ' and the null-conditional read below yields Nothing if the customer
                       ' mapping is missing.
                       refused = TypeIn("Number", AddressOf wizard.btnNewFolderField.PerformClick)
                       mapped.Add(wizard.BatchMappingSetup.BatchMapping.BatchFieldMapping("BatchReference").ACFolderFieldName)
                       mapped.Add(wizard.BatchMappingSetup.GetFolderClassData("customer").FolderMapping.FieldMapping("CustomerNumber")?.ACFolderFieldName)
                       Close(wizard)
                   End Sub)

        Assert.Equal({lng.MsgInfo_FieldnameAlreadyExists}, refused)
        Assert.Equal({"BatchNo", "Number"}, mapped)
    End Sub

    <Fact>
    Public Sub TheDisplayBoxOfAnUnmappedFolderFieldDoesNothing()
        Dim shown As String = Nothing
        OpenWizard(Sub(wizard)
                       ToFields(wizard)
                       wizard.btnNext.PerformClick()
                       wizard.btnNext.PerformClick()
                       ClickRow(wizard.Tree_FC, 1)
                       ' Clicking the display column before anything is mapped must not fail.
                       ClickRow(wizard.Tree_FolderFields, 0, 2)
                       wizard.btnPrevious.PerformClick()
                       wizard.btnAllNewFolderAndAssign.PerformClick()
                       wizard.btnNext.PerformClick()
                       ClickRow(wizard.Tree_FC, 1)
                       ' Only row 1 gets a field here and row 0 stays unmapped, so clicking row
                       ' 0's display column must leave the folder class's display text empty.
                       ClickRow(wizard.Tree_FolderFields, 1)
                       wizard.btnFieldToFolderField.PerformClick()
                       ClickRow(wizard.Tree_FolderFields, 0, 2)
                       shown = wizard.BatchMappingSetup.GetFolderClassData("customer").DisplayFieldText
                       Close(wizard)
                   End Sub)

        Assert.Equal("", shown)
    End Sub

    <Fact>
    Public Sub SelectedFieldTakesTheProjectsVerifyFlagAndANewFieldOfItsName()
        Dim names As List(Of String) = Nothing
        Dim verify As New List(Of Boolean)
        OpenWizard(Sub(wizard)
                       ToFolderFields(wizard)
                       ' On the first Tree_FC row this maps the selected project field to the
                       ' batch; on the customer row, where CustomerNumber was just typed, it maps
                       ' to that folder field instead of adding another, so the folder ends with
                       ' one field.
                       wizard.btnFieldToFolderField.PerformClick()
                       ClickRow(wizard.Tree_FC, 1)
                       TypeIn("CustomerNumber", AddressOf wizard.btnNewFolderField.PerformClick)
                       wizard.btnFieldToFolderField.PerformClick()
                       Dim customer = wizard.BatchMappingSetup.GetFolderClassData("customer").FolderMapping
                       names = customer.FieldMappings.Values.Select(Function(m) m.ACFolderFieldName).ToList()
                       verify.Add(wizard.BatchMappingSetup.BatchMapping.BatchFieldMapping("BatchReference").Verify)
                       verify.Add(customer.FieldMapping("CustomerNumber").Verify)
                       Close(wizard)
                   End Sub, Function(project) project.Replace("""BatchReference"" verification=""None""", """BatchReference"" verification=""Always"""))

        Assert.Equal({"CustomerNumber"}, names)
        Assert.Equal({True, True}, verify)
    End Sub

    ''' <summary>Creates the Letter document class and goes on to the Fields step.</summary>
    Private Shared Sub ToFields(wizard As frmMain2)
        CreateDocumentClassFor(wizard, "Letter")
        wizard.btnNext.PerformClick()
    End Sub

    ''' <summary>Goes on to the Folder Fields step with a new folder class on every level.</summary>
    Private Shared Sub ToFolderFields(wizard As frmMain2)
        ToFields(wizard)
        wizard.btnNext.PerformClick()
        wizard.btnAllNewFolderAndAssign.PerformClick()
        wizard.btnNext.PerformClick()
    End Sub

    ''' <summary>Closes the wizard without synchronizing.</summary>
    Private Shared Sub Close(wizard As frmMain2)
        ' The Yes answer is prepared before Close because closing shows a question the test must
        ' answer.
        AnswerNext("Yes")
        wizard.Close()
    End Sub

    ''' <summary>Opens the row's column 1 combo and picks the item, as the mouse does.</summary>
    Private Shared Sub Choose(tree As Control, row As Integer, item As String)
        ' Clicking column 1 opens the row's combo inside the tree, where it is found among the
        ' tree's descendants.
        ClickRow(tree, row, 1)
        Dim list = Descendants(tree).OfType(Of ComboBox)().First()
        list.SelectedItem = item
        ' Setting SelectedItem does not raise SelectionChangeCommitted, which WinForms raises only
        ' for user input, so the protected OnSelectionChangeCommitted is invoked through
        ' reflection to run the wizard's handler.
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs start, typing the text into the input box it opens; returns the texts of the message
    ''' boxes it then shows, each answered OK.
    ''' </summary>
    Private Shared Function TypeIn(text As String, start As Action) As List(Of String)
        Dim shown As New List(Of String)
        ' A 50 ms timer polls for boxes because the input and message boxes are modal and start
        ' does not return until they close.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       ' A visible plain Form is taken as the input box and a form
                                       ' whose type is named MessageBoxForm as a message box; one
                                       ' with a TextBox gets the text, any other has its text read
                                       ' from the private msgbox_text field.
                                       Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso (f.GetType() Is GetType(Form) OrElse f.GetType().Name = "MessageBoxForm"))
                                       If box Is Nothing Then Return
                                       Dim input = box.Controls.OfType(Of TextBox)().FirstOrDefault()
                                       If input Is Nothing Then shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))) Else input.Text = text
                                       ' Each box is closed with its OK button so start can go on
                                       ' and the next box can appear.
                                       box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                   End Sub
            timer.Start()
            ' start runs on this thread, and the timer's ticks are handled inside the modal loops
            ' it opens; disposing the timer at End Using stops the polling.
            start()
        End Using
        Return shown
    End Function

End Class
