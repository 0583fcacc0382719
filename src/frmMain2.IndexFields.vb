' Maps the extraction fields, tables and table columns of the document class selected in Tree_DC
' to capture index fields, table definitions and table columns, and shows the results in column 1
' of Tree_Fields. The click handlers pick rows by their FieldType in ItemData and route them
' through FieldToIndexField or TableColumnToIndexField, which call CreateIndexField or
' CreateTableColumn to change the DocClassData. Each successful assignment sets
' BatchMappingSetup.SyncNeeded, which PrepareSynch clears on a good sync and FormClosing checks
' before letting the form go. The file also holds the form's Load sequence, the Paint code that
' rebuilds the gradient brush used for the section headers, the help lookup and the folder class
' buttons.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Kofax.Shared
Imports Kofax.Cascade.Project
Imports Kofax.Capture.Mailroom.Common

Partial Public Class frmMain2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Re-picks the icon of an edited cell in column 1: the normal index field icon if the mapping
	''' for the typed name already exists in capture, otherwise the "new" icon. The lookup uses the
	''' lowercased cell text, and when no mapping matches, the picture is left as it was.
	''' </summary>
	Private Sub Tree_Fields_PostEdit(sender As Object, e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_PostEditEvent) Handles Tree_Fields.PostEdit
		' While _doPostEdit is False the handler does nothing, so edits made during that time
		' leave the icons untouched.
		If _doPostEdit = False Then
			Exit Sub
		End If

		Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)
		Dim row As Integer = Tree_Fields.ListIndex

		Dim columnValue As String = Tree_Fields.CellText(row, 1)
		Dim oDocClassFieldMapping As ACDocClassFieldMapping = BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(docClass)

		If oDocClassFieldMapping.FieldMappings.ContainsKey(columnValue.ToLower()) Then
			If oDocClassFieldMapping.FieldMappings(columnValue.ToLower()).ExistsInAC Then
				Tree_Fields.CellPicture(row, 1) = picIndexField.Image
			Else
				Tree_Fields.CellPicture(row, 1) = picIndexFieldNew.Image
			End If
		End If
	End Sub

    ''' <summary>
    ''' Enables btnFieldToIndexField for field and table rows, and for column rows only when the
    ''' parent table row names a real table def rather than one of the two placeholder texts.
    ''' </summary>
    Private Sub Tree_Fields_CaretChange(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_CaretChangeEvent) Handles Tree_Fields.CaretChange

        ' Caret moves before Load sets _initialized are ignored, so building the tree does not
        ' toggle the button.
        If _initialized = False Then
            Exit Sub
        End If

        Dim enabled As Boolean = False
        ' ItemData holds the row's FieldType; any type other than field, table or column leaves
        ' the button disabled.
        Dim selectedType As FieldType = CType(Tree_Fields.ItemData(Tree_Fields.ListIndex), FieldType)

        If selectedType = FieldType.eftField Or selectedType = FieldType.eftTable Then
            enabled = True
        ElseIf selectedType = FieldType.eftColumn Then
            'Store the value of the column only if the parent table field is mapped to some table.
            'Otherwise no need to store its value and so disable the button
            Dim strTableFieldValue As String = Tree_Fields.CellText(Tree_Fields.ParentItem(e.index), 1)
            ' Example: a column whose parent shows "none" stays disabled, while one whose parent
            ' shows a table def name enables the button.
            If strTableFieldValue <> My.Resources.frmMain2_lng.__none__ And strTableFieldValue <> My.Resources.frmMain2_lng.__No_Table_Fields_available__ Then
                enabled = True
            End If
        End If

        'Enable/Disable it only when the tree is initialized. 
        'btnNewIndexField (create new index field is always available).
        btnFieldToIndexField.Enabled = enabled

    End Sub

	''' <summary>
	''' A cancelled dialog (Nothing) or an empty name creates nothing.
	''' </summary>
	Private Sub btnNewIndexField_Click(sender As Object, e As EventArgs) Handles btnNewIndexField.Click
		'Create new field by using the field name dialog
		Dim input As String = InputDialog.InputBox(My.Resources.frmMain2_lng.Enter_index_field_name_, MailroomServerSetup.OemSyncTool.MsgBoxTitle, "")
        If (Not (input Is Nothing)) AndAlso (input.Length <> 0) Then
            ' bUserDefined makes CreateIndexField check the name's length and uniqueness and
            ' report problems itself; the toolbar is refreshed only on success.
            If CreateIndexField(input, bUserDefined:=True) Then
                UpdateTools(eSteps.esFields)
            End If
        End If
	End Sub

    ''' <summary>
    ''' captureFieldName is the requested name for user-defined fields and an output otherwise; it
    ''' always holds the capture field name that was kept or assigned when True is returned. A table
    ''' mapping under the extraction name is dropped first, because a plain field cannot reuse a
    ''' table def.
    ''' </summary>
    Private Function CreateIndexField(ByRef captureFieldName As String, Optional ByVal sExtractionFieldName As String = "", Optional ByVal bUserDefined As Boolean = False) As Boolean
        Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)
        Dim oDocClassData As DocClassData = Me.BatchMappingSetup.GetDocClassData(docClass)
        Dim oACFieldMapping As ACFieldMapping = oDocClassData.GetFieldMapping(sExtractionFieldName)

        If oACFieldMapping IsNot Nothing AndAlso oACFieldMapping.IsTable Then
            oDocClassData.UnAssignField(oACFieldMapping.ACFieldName)
            oACFieldMapping = Nothing
        End If

        If oACFieldMapping IsNot Nothing Then
            ' For generated fields an existing mapping is kept and its name returned, so running
            ' the mapping twice does not create a second index field.
            If bUserDefined = False Then 'If it is not a user defined field return the assigned field
                captureFieldName = oACFieldMapping.ACFieldName
                Return True
            Else
                ' A user-defined field replaces whatever the extraction name was mapped to before.
                oDocClassData.UnAssignField(oACFieldMapping.ACFieldName)
            End If
        End If

        If bUserDefined = True Then
            'Verify ACfield length.
            If Len(captureFieldName) > 32 Then
                MessageBox.Show(My.Resources.frmMain2_lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                Return False
            End If

            'Search next available name
            Dim validFieldName As String = oDocClassData.GetNextUniqueFieldName(captureFieldName)

            ' GetNextUniqueFieldName returns a different name when the requested one is taken; for
            ' a user-typed name that counts as a clash and is refused rather than silently
            ' renamed. Example: typing "Amount" when "Amount" exists shows the message and returns
            ' False.
            If validFieldName <> captureFieldName Then
                MessageBox.Show(String.Format(My.Resources.frmMain2_lng.MsgInfo_FieldnameAlreadyExists, captureFieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                captureFieldName = validFieldName
            End If
        Else
            oACFieldMapping = oDocClassData.GetFieldMapping(sExtractionFieldName)
            ' A mapping found here with an empty XDocFieldName is reused by binding this
            ' extraction field to its capture name instead of creating a new field.
            If oACFieldMapping IsNot Nothing AndAlso Len(oACFieldMapping.XDocFieldName) = 0 Then
                captureFieldName = oACFieldMapping.ACFieldName
                oDocClassData.AssignField(sExtractionFieldName, captureFieldName)
                Me.BatchMappingSetup.SyncNeeded = True
                Return True
            End If
            ' Generated fields take a unique variant of the extraction field name as their capture
            ' name.
            captureFieldName = oDocClassData.GetNextUniqueFieldName(sExtractionFieldName)
        End If

        oDocClassData.AssignField(sExtractionFieldName, captureFieldName)

        Dim row As Integer
        ' Once any index field exists, every placeholder "no index fields available" cell in
        ' column 1 becomes "none".
        For row = 0 To Tree_Fields.ListCount - 1
            If Tree_Fields.CellText(row, 1) = My.Resources.frmMain2_lng.__No_Index_Fields_available__ Then
                Tree_Fields.CellText(row, 1) = My.Resources.frmMain2_lng.__none__
            End If
        Next

        ' Marks the mapping as changed; FormClosing asks the user about this flag.
        Me.BatchMappingSetup.SyncNeeded = True

        Return True
    End Function
    ''' <summary>
    ''' Ensures a table mapping exists for extractionTableName and assigns one of its columns.
    ''' acTableDefName is set only when a new table def is created; acColumnIndexField always
    ''' receives the column's capture name when True is returned, and True is returned on every
    ''' path.
    ''' </summary>
    Private Function CreateTableColumn(ByVal sTableModelName As String, ByRef acTableDefName As String, ByVal extractionTableName As String, _
                    ByRef acColumnIndexField As String, ByVal extractionColumnName As String, ByVal globalColumnId As Integer) As Boolean

        Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)
        Dim oDocClassData As DocClassData = Me.BatchMappingSetup.GetDocClassData(docClass)
        Dim oACFieldMapping As ACFieldMapping = oDocClassData.GetFieldMapping(extractionTableName)
        ' A plain field mapped under the table's extraction name is removed so a table def can
        ' take its place.
        If oACFieldMapping IsNot Nothing AndAlso Not oACFieldMapping.IsTable Then
            oDocClassData.UnAssignField(oACFieldMapping.ACFieldName)
            oACFieldMapping = Nothing
        End If
        Dim oACTableMapping As ACTableMapping
        If oACFieldMapping IsNot Nothing Then
            oACTableMapping = oACFieldMapping.GetTableMapping
            Dim oColInfo As ColInfo = oACTableMapping.GetColumnByExtractionColumnName(extractionColumnName)
            ' A column that already has a capture name is returned unchanged; one with an empty
            ' name is unassigned and assigned again below.
            If oColInfo IsNot Nothing Then
                If Len(oColInfo.ACColName) > 0 Then
                    acColumnIndexField = oColInfo.ACColName
                    Return True
                Else
                    oACTableMapping.UnAssignColumn(oColInfo.ACColName)
                End If
            End If
        Else
            ' A new table def gets a unique name and is set up with the project's global columns
            ' and the table model name from the caller.
            acTableDefName = oDocClassData.GetNextUniqueTableDefName(extractionTableName)
            oACFieldMapping = oDocClassData.AssignTable(extractionTableName, acTableDefName)

            oACFieldMapping.InitTableMappingForSetup("", BatchMappingSetup.Project.GlobalColumns)
            oACTableMapping = oACFieldMapping.GetTableMapping
            oACTableMapping.TableModelName = sTableModelName
        End If

        ' Column names are made unique with the same helper used for index fields.
        acColumnIndexField = oDocClassData.GetNextUniqueFieldName(extractionColumnName)

        oACTableMapping = oACFieldMapping.GetTableMapping
        ' globalColumnId is -1 when the caller found no global column with a matching display
        ' name.
        oACTableMapping.AssignColumn(globalColumnId, acColumnIndexField)
        Dim row As Integer
        For row = 0 To Tree_Fields.ListCount - 1
            ' Replaces the "no table fields available" placeholders now that a table def exists.
            If Tree_Fields.CellText(row, 1) = My.Resources.frmMain2_lng.__No_Table_Fields_available__ Then
                Tree_Fields.CellText(row, 1) = My.Resources.frmMain2_lng.__none__
            End If
        Next

        BatchMappingSetup.SyncNeeded = True

        Return True
    End Function

    ''' <summary>
    ''' Dispatches the selected row by its FieldType; UpdateTools runs after any row type, including
    ''' those that changed nothing.
    ''' </summary>
    Private Sub btnFieldToIndexField_Click(sender As Object, e As EventArgs) Handles btnFieldToIndexField.Click

		Dim row As Integer = Tree_Fields.ListIndex

		Dim itemType As FieldType = CType(Tree_Fields.ItemData(row), FieldType)
		Dim extractionFieldName As String = Tree_Fields.CellText(row, 0)

		Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)

		Dim oDocClassFieldMapping As ACDocClassFieldMapping = BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(docClass)

		If itemType = FieldType.eftField Then
			FieldToIndexField(row, extractionFieldName, oDocClassFieldMapping)
		ElseIf itemType = FieldType.eftTable Then
			TableToTableDefWithIndexFields(row, oDocClassFieldMapping)
		ElseIf itemType = FieldType.eftColumn Then
			TableColumnToIndexField(row, extractionFieldName, oDocClassFieldMapping)
		End If

		UpdateTools(eSteps.esFields)
	End Sub

	''' <summary>
	''' A table's columns are the DependentCount rows right after it. Example: a table at row 4 with
	''' 3 columns maps rows 5, 6 and 7.
	''' </summary>
	Private Sub TableToTableDefWithIndexFields(row As Integer, oDocClassFieldMapping As ACDocClassFieldMapping)
		Dim noOfColumns As Integer
		noOfColumns = Tree_Fields.DependentCount(row, 0)

		For ii As Integer = row + 1 To row + noOfColumns
			Dim sExtractionColumnName As String = Tree_Fields.CellText(ii, 0)
			TableColumnToIndexField(ii, sExtractionColumnName, oDocClassFieldMapping)
		Next
	End Sub

    ''' <summary>
    ''' Reads the parent table row's capture name (column 1) and extraction name (column 0), takes
    ''' the table model from the extraction field definition, and resolves the column's global ID by
    ''' comparing its default display name.
    ''' </summary>
    Private Function TableColumnToIndexField(row As Integer, sExtractionColumnName As String, oDocClassFieldMapping As ACDocClassFieldMapping) As Boolean

        Dim sAcTableField As String = Tree_Fields.CellText(Tree_Fields.ParentItem(row), 1)
        Dim sExtractionTableField As String = Tree_Fields.CellText(Tree_Fields.ParentItem(row), 0)

        Dim oDocClassData As DocClassData = Me.BatchMappingSetup.GetDocClassData(oDocClassFieldMapping.DocClassName)
        Dim oCscFieldDef As ICscFieldDef = oDocClassData.GetCscFieldDef(sExtractionTableField)
        Dim sTableModelName As String = oCscFieldDef.TableModelName

        ' Stays -1 when no global column's default display name equals the column text.
        Dim iColumnId As Integer = -1
        For i As Integer = 0 To Me.BatchMappingSetup.Project.GlobalColumns.Count - 1
            Dim oGlobalColumn As CscGlobalColumn = Me.BatchMappingSetup.Project.GlobalColumns.ItemByIndex(i)
            If oGlobalColumn.DisplayNameLocalizations.Default = sExtractionColumnName Then
                iColumnId = oGlobalColumn.ID
                Exit For
            End If
        Next


        Dim sColumnIndexField As String = ""
        ' sAcTableField is passed ByRef, so a newly created table def name comes back here and is
        ' written into the parent row.
        Dim bRes As Boolean = CreateTableColumn(sTableModelName, sAcTableField, sExtractionTableField, sColumnIndexField, sExtractionColumnName, iColumnId)
        ' The table mapping is looked up by the lowercased table def name.
        Dim oACFieldMapping As ACFieldMapping = oDocClassFieldMapping.FieldMappings(sAcTableField.ToLower)
        Tree_Fields.CellText(Tree_Fields.ParentItem(row), 1) = sAcTableField
        If oACFieldMapping.ExistsInAC Then
            Tree_Fields.CellPicture(Tree_Fields.ParentItem(row), 1) = picTableIndexField.Image
        Else
            Tree_Fields.CellPicture(Tree_Fields.ParentItem(row), 1) = picTableDefNew.Image
        End If

        Tree_Fields.CellText(row, 1) = sColumnIndexField
        ' The column icon shows whether that column already exists in capture.
        If oACFieldMapping.GetTableMapping.GetColumnByACColumnName(sColumnIndexField).ExistsInAC = True Then
            Tree_Fields.CellPicture(row, 1) = picTableColumnIndexField.Image
        Else
            Tree_Fields.CellPicture(row, 1) = picTableIndexColumnNew.Image
        End If

        Return bRes
    End Function
    ''' <summary>
    ''' ItemDataTag carries the row's Boolean verify flag, which is copied onto the new mapping.
    ''' Returns True on every path, so the bulk handlers count each field row as assigned.
    ''' </summary>
    Private Function FieldToIndexField(row As Integer, extractionFieldName As String, oDocClassFieldMapping As ACDocClassFieldMapping) As Boolean
        Dim verifyBoxes As Boolean = CType(Tree_Fields.ItemDataTag(row), Boolean)
        Dim columnIndexField As String = ""

        ' columnIndexField starts empty and is filled by CreateIndexField through its ByRef
        ' parameter.
        CreateIndexField(columnIndexField, extractionFieldName)

        Dim oACFieldMapping As ACFieldMapping = oDocClassFieldMapping.FieldMappings(columnIndexField.ToLower())
        oACFieldMapping.Verify = verifyBoxes
        ' The row whose text matches the classification result resource also becomes the class's
        ' ClsResultField.
        If extractionFieldName = My.Resources.frmMain2_lng.Classification_Result Then
            oDocClassFieldMapping.ClsResultField = columnIndexField
        End If

        Tree_Fields.CellText(row, 1) = columnIndexField
        If oACFieldMapping.ExistsInAC Then
            ' Column 1 shows whether the field exists in capture; column 2 shows the
            ' UseAsDisplayField state as a check box icon.
            SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexField)
        Else
            SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexFieldNew)
        End If

        If oACFieldMapping.UseAsDisplayField = False Then
            SetCellPictureIDispatch(Tree_Fields, 2, row, IconUnchecked)
        Else
            SetCellPictureIDispatch(Tree_Fields, 2, row, IconChecked)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Maps every field and column row of the current document class; table rows are skipped
    ''' because their columns are handled one by one, which also creates the table def.
    ''' </summary>
    Private Sub btnAllFieldsToIndexFields_Click(sender As Object, e As EventArgs) Handles btnAllFieldsToIndexFields.Click
        Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)
        Dim oDocClassFieldMapping As ACDocClassFieldMapping = BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(docClass)

        Dim anyAssigned = False

        'Loop through the tree row by row an make the assignmnets for extraction fields and tables
        For row As Integer = 0 To (Tree_Fields.ListCount - 1)

            Dim extractionFieldName As String = Tree_Fields.CellText(row, 0)
            'Normal Fields
            If Tree_Fields.ItemData(row) = FieldType.eftField Then
                If FieldToIndexField(row, extractionFieldName, oDocClassFieldMapping) Then
                    anyAssigned = True
                End If
                'Table Columns
            ElseIf Tree_Fields.ItemData(row) = FieldType.eftColumn Then
                If TableColumnToIndexField(row, extractionFieldName, oDocClassFieldMapping) Then
                    anyAssigned = True
                End If
            End If
        Next

        'Update toolbar icons if necessary
        If anyAssigned = True Then
            UpdateTools(eSteps.esFields)
        End If

    End Sub

    ''' <summary>
    ''' Repeats the per-class mapping for every document class. Tree_DC has BulkUpdate set while the
    ''' classes are walked, and the wait cursor shows until the loop ends.
    ''' </summary>
    Private Sub btnAllFieldsToIndexFieldsAllClasses_Click(sender As Object, e As EventArgs) Handles btnAllFieldsToIndexFieldsAllClasses.Click
        Me.Cursor = Cursors.WaitCursor
        Tree_DC.BulkUpdate = True
        Dim anyAssigned As Boolean = False

        For indexDC As Integer = 0 To Tree_DC.ListCount - 1

            Tree_DC.ListIndex = indexDC
            Tree_DC.Selected(indexDC) = True
            ' Calling the caret handler directly rebuilds Tree_Fields for this class before its
            ' rows are read; without it every pass would map the previous class's rows.
            Tree_DC_CaretChange(Tree_DC, New Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_CaretChangeEvent(indexDC))

            Dim docClass As String = Tree_DC.CellText(Tree_DC.ListIndex)
            Dim oDocClassFieldMapping As ACDocClassFieldMapping = BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(docClass)

            'Loop through the tree row by row an make the assignmnets for extraction fields and tables
            For row As Integer = 0 To (Tree_Fields.ListCount - 1)

                Dim extractionFieldName As String = Tree_Fields.CellText(row, 0)
                'Normal Fields
                If Tree_Fields.ItemData(row) = FieldType.eftField Then
                    If FieldToIndexField(row, extractionFieldName, oDocClassFieldMapping) Then
                        anyAssigned = True
                    End If
                    'Table Columns
                ElseIf Tree_Fields.ItemData(row) = FieldType.eftColumn Then
                    If TableColumnToIndexField(row, extractionFieldName, oDocClassFieldMapping) Then
                        anyAssigned = True
                    End If
                End If
            Next
        Next
        Tree_DC.BulkUpdate = False
        Me.Cursor = Cursors.Default
        'Update toolbar icons if necessary
        If anyAssigned = True Then
            UpdateTools(eSteps.esFields)
        End If

    End Sub

    ''' <summary>
    ''' The form closes only after a successful sync; on failure it stays open for another try.
    ''' </summary>
    Private Sub btnSynch_Click(sender As Object, e As EventArgs) Handles btnSynch.Click
		If PrepareSynch() Then
			Close()
		End If
	End Sub

    ''' <summary>
    ''' Both outcomes restore the label and button. Success clears SyncNeeded; a failure sets it,
    ''' so closing still asks and removes what was created. The click handler closes the form
    ''' only on True.
    ''' </summary>
    Private Function PrepareSynch() As Boolean
        ' Disabling the button keeps a second click from starting another sync while this one
        ' runs.
        btnSynch.Enabled = False

        lblMsgSynch.Text = String.Format(My.Resources.frmMain2_lng.MessageLabel_SynchronizingProject, MailroomServerSetup.CaptureAppTitle)

        If SyncProject() Then
            BatchMappingSetup.SyncNeeded = False

            lblSynchStat.Text = ""
            prgSynch.Visible = False

            lblMsgSynch.Text = String.Format(My.Resources.frmMain2_lng.MessageLabel_ClickSynchronizingProject, MailroomServerSetup.CaptureAppTitle)
            btnSynch.Enabled = True
            Return True
        Else
            BatchMappingSetup.SyncNeeded = True

            lblSynchStat.Text = ""
            prgSynch.Visible = False

            lblMsgSynch.Text = String.Format(My.Resources.frmMain2_lng.MessageLabel_ClickSynchronizingProject, MailroomServerSetup.CaptureAppTitle)

            btnSynch.Enabled = True
            Return False
        End If
    End Function

	''' <summary>
	''' With unsynced changes, No cancels closing; Yes calls RemoveCreatedObjects before saving user
	''' settings. Without pending changes, only the settings are saved.
	''' </summary>
	Private Sub frmMain2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		If BatchMappingSetup.SyncNeeded Then
			If MessageBox.Show(String.Format(My.Resources.frmMain2_lng.InfoClosingSynchronization, MailroomServerSetup.OemSyncTool.ProductName, MailroomServerSetup.OemSyncTool.ModuleName, MailroomServerSetup.CaptureAppTitle), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
				e.Cancel = True
				Exit Sub
			Else
                BatchMappingSetup.RemoveCreatedObjects()
                SetUserSettings()
				Exit Sub
			End If
		End If
		SetUserSettings()
	End Sub

	''' <summary>
	''' Builds the form behind a progress window: it localizes labels, initializes the trees, then
	''' loads and syncs the project or, with no project, shows an error row and locks navigation.
	''' _initialized is set only after user settings are applied, so the caret handlers stay inert
	''' during setup.
	''' </summary>
	Private Sub frmMain2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor = Cursors.AppStarting

		'Get current colors
		_controlDarkDark = lblStep5.ForeColor

        ' An existing progress form is reused rather than recreated.
        If _frmProgress Is Nothing Then
			_frmProgress = New frmProgress
        End If

        AddOwnedForm(_frmProgress)
        _frmProgress.Init(MailroomServerSetup.OemSyncTool.ProductName, MailroomServerSetup.OemSyncTool.ModuleName)
        _frmProgress.Show()

		_frmProgress.UpdateMainStatus(String.Format(My.Resources.frmMain2_lng.ProgressInfo, MailroomServerSetup.OemSyncTool.ModuleName))

        lblStep1.Text = String.Format(My.Resources.frmMain2_lng.Label_Step1, MailroomServerSetup.CaptureAppTitle)
		lblStep2.Text = String.Format(My.Resources.frmMain2_lng.Label_Step2, MailroomServerSetup.CaptureAppTitle)
		lblStep3a.Text = String.Format(My.Resources.frmMain2_lng.Label_Step3a, MailroomServerSetup.CaptureAppTitle)
		lblStep3.Text = String.Format(My.Resources.frmMain2_lng.Label_Step3, MailroomServerSetup.CaptureAppTitle)
		lblStep4.Text = String.Format(My.Resources.frmMain2_lng.Label_Step4, MailroomServerSetup.CaptureAppTitle)
		lblStep5.Text = String.Format(My.Resources.frmMain2_lng.Label_Step5, MailroomServerSetup.CaptureAppTitle)
    
		lblDocClasses.Text = String.Format(My.Resources.frmMain2_lng.Label_DocClasses, MailroomServerSetup.CaptureAppTitle)
		lblFolderClasses.Text = String.Format(My.Resources.frmMain2_lng.Label_FolderClasses, MailroomServerSetup.CaptureAppTitle)
		lblDC.Text = String.Format(My.Resources.frmMain2_lng.Label_DocClasses, MailroomServerSetup.CaptureAppTitle)
		lblMsgSynch.Text = String.Format(My.Resources.frmMain2_lng.Label_SyncMessage, MailroomServerSetup.CaptureAppTitle)
    
		' These calls do nothing while _brushGradient is still Nothing; Paint then creates the
		' brush and refreshes the same labels.
		RefreshLabel(lblClasses)
		RefreshLabel(lblDocClasses)
		RefreshLabel(lblFields)
		RefreshLabel(lblDC)
		RefreshLabel(lblFolderFields)
		RefreshLabel(lblFolderStructure)
		RefreshLabel(lblFolderClasses)

		Init_Tree_Classes()
        Init_Tree_DocClasses()
        Init_Tree_DC()
        Init_Tree_FCStructure()
        Init_Tree_Fields()
        Init_Tree_FolderFields()
        Init_Tree_FC()

		LocalizeMenus()
		LocalizeTabs()

		If BatchMappingSetup.ProjectIsLoaded Then
			UltraStatusBar2.Panels(0).Text = BatchMappingSetup.Project.FileName
            UltraStatusBar2.Panels(1).Text = BatchMappingSetup.AscentBatchClassName

			UltraStatusBar2.Panels(0).ToolTipText = UltraStatusBar2.Panels(0).Text
			UltraStatusBar2.Panels(1).ToolTipText = UltraStatusBar2.Panels(1).Text

			ShowProject()
			SyncProjectWithBatchClass()
		Else
			Tree_Classes.AddItem(My.Resources.frmMain2_lng.__Invalid_project_path__)
			Tree_Classes.MakeColumnOptimal(0)
			Tree_Classes.ColumnMinWidth(0) = Tree_Classes.ColumnWidth(0)
			' The horizontal extent covers both columns plus a 200 margin.
			Tree_Classes.HorizontalExtent = Tree_Classes.ColumnWidth(0) + Tree_Classes.ColumnWidth(1) + 200

            btnNext.Enabled = False
            AllowTabNavigation(False)
            btnAssignClasses.Enabled = False
            btnCreateDocClass.Enabled = False
            btnCreateFormType.Enabled = False

            ShowPanelClasses(False)
        End If

		UpdateAllData()

		_frmProgress.Close()

        If Len(MailroomServerSetup.OemSyncTool.ProductName) > 0 Then
            Text = MailroomServerSetup.OemSyncTool.ProductName + " - " + MailroomServerSetup.OemSyncTool.ModuleName
        Else
            Text = MailroomServerSetup.OemSyncTool.ModuleName
        End If
        Icon = MailroomServerSetup.OemSyncTool.Icon
        ' Cleared after the load-time sync with the batch class.
        BatchMappingSetup.CaptureUpdateNeeded = False

		' Get the user settings and apply them

        GetUserSettings()

        'Setup is initialized, allow Tab_SelectedIndexChanged
        _initialized = True

        ' Selecting the tab after _initialized is set lets the selection handler run normally.
        UltraTabControl1.Tabs.Item("Classes").Selected = True


        Cursor = Cursors.Default
        Enabled = False
        Timer1.Start()
    End Sub
    ''' <summary>
    ''' Gives a header label a 5000 x 20 gradient bitmap so that even very wide labels are fully
    ''' covered. Only labels without an image get one, and exceptions are swallowed.
    ''' </summary>
    Private Sub RefreshLabel(ByVal label As System.Windows.Forms.Label)
        Try
            'Check if form is not initialized before the _brushGradient

            If _brushGradient Is Nothing Then
                Exit Sub
            End If

            If label.Image Is Nothing Then
                Dim imageLabel As New Bitmap(5000, 20, Drawing.Imaging.PixelFormat.Format32bppPArgb)
                Dim g As Graphics = Graphics.FromImage(imageLabel)
                g.FillRectangle(_brushGradient, New Rectangle(0, 0, 5000, 20))
                g.Dispose()
                label.Image = imageLabel
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks a gradient color pair from labelSystemColor's back color: three exact RGB triples
    ''' select olive, silver or standard, and anything else uses the blue pair, which equals the
    ''' standard one. Example: a back color of 192, 192, 192 selects the silver pair.
    ''' </summary>
    Private Sub frmMain2_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim oldColor As Color = _colorBackGround1

        If labelSystemColor.BackColor.R = 139 And labelSystemColor.BackColor.G = 161 And labelSystemColor.BackColor.B = 105 Then
            'Olive - Regenerate Gradient (important for classic window style XP)
            _colorBackGround1 = ColorTranslator.FromOle(RGB(165, 183, 123))
            ' RGB builds an OLE color value, which FromOle turns back into a Color.
            _colorBackGround2 = ColorTranslator.FromOle(RGB(101, 124, 68))
        ElseIf labelSystemColor.BackColor.R = 192 And labelSystemColor.BackColor.G = 192 And labelSystemColor.BackColor.B = 192 Then
            'Silver - Regenerate Gradient (important for classic window style XP)
            _colorBackGround1 = ColorTranslator.FromOle(RGB(166, 166, 190))
            _colorBackGround2 = ColorTranslator.FromOle(RGB(114, 113, 147))
        ElseIf labelSystemColor.BackColor.R = 10 And labelSystemColor.BackColor.G = 36 And labelSystemColor.BackColor.B = 106 Then
            'Standard - Regenerate Gradient (important for classic window style XP)
            _colorBackGround1 = ColorTranslator.FromOle(RGB(14, 28, 93))
            _colorBackGround2 = ColorTranslator.FromOle(RGB(106, 118, 160))
        Else
            'Blue - Regenerate Gradient
            _colorBackGround1 = ColorTranslator.FromOle(RGB(14, 28, 93))
            _colorBackGround2 = ColorTranslator.FromOle(RGB(106, 118, 160))
        End If

        'Set new Gradient Color

        If Not oldColor.Equals(_colorBackGround1) Or _brushGradient Is Nothing Then
            ' Rebuilt only when the first color changed or no brush exists yet; the vertical
            ' gradient runs from y 0 to 22, a little taller than the 20-pixel label bitmaps.
            _brushGradient = New LinearGradientBrush(New Point(0, 0), New Point(0, 22), _colorBackGround1, _colorBackGround2)

            'Refresh background gradient
            RefreshLabel(lblClasses)
            RefreshLabel(lblDocClasses)
            RefreshLabel(lblFields)
            RefreshLabel(lblFolderFields)
            RefreshLabel(lblDC)
            RefreshLabel(lblFolderStructure)
            RefreshLabel(lblFolderClasses)
        End If
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        InternalShowHelp()
    End Sub
    ''' <summary>
    ''' Maps the selected tab's key to a help context ID; an unknown key leaves topic 0.
    ''' </summary>
    Private Sub InternalShowHelp()
        Dim topic As Integer = 0

        Select Case UltraTabControl1.SelectedTab.Key
            Case "Classes"
                topic = CONTEXT_ID_STEP_CLASSES
            Case "Fields"
                topic = CONTEXT_ID_STEP_FIELDS
            Case "Folder"
                topic = CONTEXT_ID_STEP_FOLDER
            Case "Folder Fields"
                topic = CONTEXT_ID_STEP_FOLDER_FIELDS
            Case "Synchronize"
                topic = CONTEXT_ID_STEP_SYNCHRONIZE
        End Select


        _help.Show(topic)
    End Sub

    Private Sub btnCreateNewFolder_Click(sender As Object, e As EventArgs) Handles btnCreateNewFolder.Click
        'Create new folder by using the folder name dialog
        Dim input As String = InputDialog.InputBox(My.Resources.frmMain2_lng.Enter_folder_class_name_, MailroomServerSetup.OemSyncTool.MsgBoxTitle, "")

        'Create folder class without parent
        If (Not (input Is Nothing)) AndAlso (input.Length <> 0) Then
            ' -1 as the parent index creates a folder class with no parent.
            If CreateFolderClass(input, -1, True) Then
                UpdateTools(eSteps.esFolder)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Row 0 is excluded by the &gt; 0 test; the selected row's text and its index are passed to
    ''' CreateFolderClass.
    ''' </summary>
    Private Sub btnNewFolderAndAssign_Click(sender As Object, e As EventArgs) Handles btnNewFolderAndAssign.Click

        'Create a new folder class and assign it immediatly to the current parent
        If Tree_FCStructure.ListIndex > 0 Then
            Dim input As String = Tree_FCStructure.CellText(Tree_FCStructure.ListIndex)

            'Create folder class
            If CreateFolderClass(input, Tree_FCStructure.ListIndex, False) Then
                UpdateTools(eSteps.esFolder)
            End If
        End If

    End Sub

End Class
