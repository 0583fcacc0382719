' Handles editing of two mapping grids on the main form. Tree_FolderFields maps the names in its
' column 0 to batch fields when row 0 of Tree_FC is selected, or otherwise to the fields of the
' folder class assigned to that Tree_FC row. Tree_Fields does the same for the document class
' selected in Tree_DC, with field, table and column rows. A column-1 click builds a
' delimiter-joined candidate list and opens a combo. The AfterEdit handlers then clear duplicate
' rows, unassign the old mapping, assign the new one and set pictures. Column-2 clicks toggle
' UseAsDisplayField, and _doPostEdit is reset at edit start and set True only by a completed
' assignment.
#Region "Imports"

Imports ArraysEtc

Imports Kofax.Memphis
Imports Kofax.CaptureSS.DatabaseAppServer
Imports Infragistics.Win.UltraWinTree

Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Mailroom.Common
Imports Kofax.Cascade.Project
Imports DBQueue = Kofax.Capture.Mailroom.Common.DBQueue
Imports lng = SyncTool.My.Resources.frmMain2_lng


#End Region

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form


#Region "Tree_FolderFields Events"

    ''' <summary>
    ''' Commits a combo choice in column 1 of the folder-fields grid. The target is chosen by
    ''' Tree_FC: row 0 edits BatchMappingSetup.BatchMapping directly, and any other row edits the
    ''' FolderClassData of the folder class assigned at that index. "none" unassigns and exits
    ''' early. Any other real name clears duplicates, releases the old name, assigns the new one,
    ''' and falls through to the common tail that marks the edit as committed.
    ''' </summary>
    Private Sub Tree_FolderFields_AfterEdit(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_AfterEditEvent) Handles Tree_FolderFields.AfterEdit

        ' The trimmed text is written back into the event, so the grid stores the same value that
        ' is compared and assigned below. For example, " Amount " is stored and mapped as
        ' "Amount".
        Dim newString As String = e.newString.Trim
        e.newString = newString

        ' This is cleared before any early exit, so every path except the common tail at the end
        ' leaves _doPostEdit False.
        _doPostEdit = False
        ' This is read before any cell write in this handler, so it holds the value shown before
        ' the edit and can be passed to UnAssignField.
        Dim OldCellText As String = Tree_FolderFields.CellText(e.index, 1)

        ' If the text is unchanged, nothing is touched: no mapping call, no SyncNeeded, and
        ' e.cancel keeps its incoming value.
        If OldCellText <> newString Then
            If newString IsNot Nothing Then
                If newString <> "" Then

                    ' The placeholder appears as the only list entry when no fields exist, because
                    ' the list builders put it first. Picking it just shows the text and never
                    ' touches a mapping.
                    If newString = lng.__No_Index_Fields_available__ Then
                        Tree_FolderFields.CellPicture(e.index, 1) = Nothing
                        Tree_FolderFields.CellText(e.index, 1) = newString
                        Exit Sub
                    End If

                    ' Names longer than 32 characters are rejected. A 32-character name passes,
                    ' but a 33-character name shows the message and cancels the edit, so the old
                    ' cell text stays.
                    If newString.Length > 32 Then
                        System.Windows.Forms.MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                        e.cancel = True
                        Exit Sub
                    End If

                    If Tree_FC.ListIndex = 0 Then
                        'Search in BatchFields

                        If newString = lng.__none__ Then
                            ' "none" releases the previously chosen batch field and greys the
                            ' display-field checkbox. SyncNeeded is set here because the exit
                            ' skips the common tail, which also means _doPostEdit stays False.
                            BatchMappingSetup.SyncNeeded = True
                            BatchMappingSetup.BatchMapping.UnAssignField(OldCellText)
                            Tree_FolderFields.CellPicture(e.index, 1) = Nothing
                            Tree_FolderFields.CellText(e.index, 1) = newString

                            Tree_FolderFields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                            Exit Sub

                        Else

                            ' Keeps a batch field in at most one row: any other row showing the
                            ' same name is reset to "none" with its checkbox greyed. This branch
                            ' changes only those rows' cells.
                            For i As Integer = 0 To Tree_FolderFields.ListCount - 1

                                If Tree_FolderFields.CellText(i, 1) = newString And e.index <> i Then
                                    'Set the fields in other Column to none, to avoid 2(or more) Batchfields 
                                    'are connected to the same file and table
                                    Tree_FolderFields.CellText(i, 1) = lng.__none__
                                    Tree_FolderFields.CellPicture(i, 1) = Nothing
                                    Tree_FolderFields.CellPicture(i, 2) = picUncheckedDeactivated.Image

                                End If
                            Next

                            ' Placeholders never had a mapping, so only a real previous name is
                            ' unassigned. The greyed checkbox is replaced by the unchecked one
                            ' once the new assignment succeeds.
                            If OldCellText <> lng.__No_Index_Fields_available__ _
                            And OldCellText <> lng.__none__ Then
                                BatchMappingSetup.BatchMapping.UnAssignField(OldCellText)

                                Tree_FolderFields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                            End If

                            Tree_FolderFields.CellText(e.index, 1) = newString

                            ' The project folder field name comes from column 0 of the selected row
                            ' (ListIndex), not from e.index. This relies on the edited row being
                            ' the selected one.
                            Dim sExtractionFieldName As String = _
                                Tree_FolderFields.CellText(Tree_FolderFields.ListIndex, 0)

                            ' The mapping is created under the column-0 name, and the
                            ' BatchFieldMapping lookup just below uses that same key to reach it.
                            BatchMappingSetup.BatchMapping.AssignField(sExtractionFieldName, newString)

                            ' A fresh assignment starts as not a display field. Verify is copied
                            ' from the row's ItemDataTag converted to Boolean, and the enabled
                            ' unchecked picture matches UseAsDisplayField = False.
                            With BatchMappingSetup.BatchMapping.BatchFieldMapping(sExtractionFieldName)
                                .UseAsDisplayField = False
                                .Verify = CType(Tree_FolderFields.ItemDataTag(e.index), Boolean)
                                Tree_FolderFields.CellPicture(e.index, 2) = picUnchecked.Image
                            End With

                        End If

                    Else

                        ' For rows other than 0, the Tree_FC index is translated to an assigned
                        ' folder class name. An empty name means nothing is assigned, and the
                        ' handler leaves at the Else below without changes.
                        Dim sFolderClass As String = BatchMappingSetup.BatchMapping.AssignedACFolderClass(Tree_FC.ListIndex)

                        If Len(sFolderClass) > 0 Then

                            ' Folder class data is looked up by the lower-cased name, as in every
                            ' GetFolderClassData call in this file.
                            Dim oFolderClassData As FolderClassData = _
                                BatchMappingSetup.GetFolderClassData(sFolderClass.ToLower)

                            ' Same "none" handling as the batch branch, but here the name is
                            ' unassigned from this folder class's data.
                            If newString = lng.__none__ Then
                                BatchMappingSetup.SyncNeeded = True
                                oFolderClassData.UnAssignField(OldCellText)
                                Tree_FolderFields.CellPicture(e.index, 1) = Nothing
                                Tree_FolderFields.CellText(e.index, 1) = newString

                                Tree_FolderFields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                                Exit Sub
                            Else

                                ' Unlike the batch branch, each duplicate row also triggers
                                ' UnAssignField(newString) on the folder class data, so the chosen
                                ' field is released before it is assigned to the edited row below.
                                For i As Integer = 0 To Tree_FolderFields.ListCount - 1

                                    If Tree_FolderFields.CellText(i, 1) = newString And e.index <> i Then
                                        'Set the fields in other Column to none, to avoid 2(or more) Batchfields 
                                        'are connected to the same file and table
                                        Tree_FolderFields.CellText(i, 1) = lng.__none__
                                        Tree_FolderFields.CellPicture(i, 1) = Nothing
                                        Tree_FolderFields.CellPicture(i, 2) = picUncheckedDeactivated.Image
                                        oFolderClassData.UnAssignField(newString)
                                    End If
                                Next

                                If OldCellText <> lng.__No_Index_Fields_available__ _
                                And OldCellText <> lng.__none__ Then
                                    oFolderClassData.UnAssignField(OldCellText)

                                    Tree_FolderFields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                                End If

                                Tree_FolderFields.CellText(e.index, 1) = newString

                                Dim sExtractionFieldName As String = _
                                    Tree_FolderFields.CellText(Tree_FolderFields.ListIndex, 0)

                                ' AssignField returns the new mapping. The With block sets its
                                ' Verify flag from the row tag and clears the display-field flag
                                ' on that returned object.
                                With oFolderClassData.AssignField(sExtractionFieldName, newString)
                                    .Verify = CType(Tree_FolderFields.ItemDataTag(e.index), Boolean)
                                    .UseAsDisplayField = False
                                    Tree_FolderFields.CellPicture(e.index, 2) = picUnchecked.Image
                                End With

                            End If
                        Else
                            ' No folder class is assigned to this Tree_FC row, so the handler
                            ' returns without setting SyncNeeded or _doPostEdit.
                            Exit Sub
                        End If

                    End If

                    ' This common tail is reached only after a real name was assigned in either
                    ' branch. It is the one place this handler sets _doPostEdit True.
                    BatchMappingSetup.SyncNeeded = True
                    _doPostEdit = True
                    e.cancel = False

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Column 1 opens the field combo unless the row shows the "Folder not mapped" text. A left
    ''' click on the text cell of column 2 toggles UseAsDisplayField for the mapping named in column
    ''' 1 and swaps the checkbox picture to match.
    ''' </summary>
    Private Sub Tree_FolderFields_ItemClick(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_ItemClickEvent) Handles Tree_FolderFields.ItemClick
        If e.index >= 0 Then
            Select Case e.colNum
                Case 1
                    If Tree_FolderFields.CellText(e.index, 1) <> lng.__Folder_not_mapped__ Then _
                    StartEdit_Tree_FolderFields(e.index, 1)
                Case 2
                    If e.areaType = TreeGrid.AreaTypeConstants.mpsTxtCell _
                    And e.button = TreeGrid.ButtonConstants.mpsButtonLeft _
                    And e.colNum = 2 Then
                        If Tree_FC.ListIndex = 0 Then
                            Dim sFieldname As String
                            With BatchMappingSetup.BatchMapping
                                sFieldname = Tree_FolderFields.CellText(e.index, 1)

                                ' Batch field mappings are keyed by the lower-cased field name
                                ' shown in column 1. If the lookup yields Nothing, the click is
                                ' ignored.
                                Dim oFieldMapping As ACFolderFieldMapping = _
                                .BatchFieldMappings.Item(sFieldname.ToLower)

                                If Not (oFieldMapping Is Nothing) Then
                                    If oFieldMapping.UseAsDisplayField Then
                                        oFieldMapping.UseAsDisplayField = False
                                        Tree_FolderFields.CellPicture(e.index, 2) = picUnchecked.Image
                                    Else
                                        oFieldMapping.UseAsDisplayField = True
                                        Tree_FolderFields.CellPicture(e.index, 2) = picChecked.Image
                                    End If
                                Else
                                    Exit Sub
                                End If
                            End With
                        Else
                            Dim sFolderClassName As String
                            Dim sFieldname As String
                            With BatchMappingSetup.BatchMapping
                                ' This path takes the folder class name from column 1 of the
                                ' selected Tree_FC row, whereas the edit paths call
                                ' AssignedACFolderClass with the row index.
                                sFolderClassName = Tree_FC.CellText(Tree_FC.ListIndex, 1)

                                Dim oFolderClassData As FolderClassData = _
                                BatchMappingSetup.GetFolderClassData(sFolderClassName.ToLower)

                                sFieldname = Tree_FolderFields.CellText(e.index, 1)

                                ' The null-conditional operator makes oFieldMapping Nothing when
                                ' no folder class data is found, and the next line then ignores
                                ' the click.
                                Dim oFieldMapping As ACFolderFieldMapping = _
                                oFolderClassData?.FolderMapping.FieldMappings(sFieldname.ToLower)

                                If oFieldMapping Is Nothing Then Exit Sub
                                If oFieldMapping.UseAsDisplayField Then
                                    oFieldMapping.UseAsDisplayField = False
                                    Tree_FolderFields.CellPicture(e.index, 2) = picUnchecked.Image
                                Else
                                    oFieldMapping.UseAsDisplayField = True
                                    Tree_FolderFields.CellPicture(e.index, 2) = picChecked.Image
                                End If

                            End With
                        End If
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Builds the candidate list for the current Tree_FC selection and opens a combo on the given
    ''' cell. CSSDelimiter212 is used both to join the list and to tell StartCombo how to split it.
    ''' If no folder class is assigned, sList stays empty and StartCombo receives an empty list.
    ''' </summary>
    Private Sub StartEdit_Tree_FolderFields(ByVal nIndex As Integer, ByVal nColNum As Integer)
        Dim sList As String = ""

        If Tree_FC.ListIndex = 0 Then
            sList = GetBatchFieldsString(CType(ACBatchMapping.CSSDelimiter212, String))

        Else
            Dim sFolderClassName As String = BatchMappingSetup.BatchMapping.AssignedACFolderClass(Tree_FC.ListIndex)
            If Len(sFolderClassName) > 0 Then
                Dim oFolderClassData As FolderClassData = _
                BatchMappingSetup.GetFolderClassData(sFolderClassName.ToLower)

                sList = GetFolderFieldsString(oFolderClassData, CType(ACBatchMapping.CSSDelimiter212, String))
            End If
        End If

        ' A new edit starts with _doPostEdit False, so only a completed AfterEdit can set it
        ' again.
        _doPostEdit = False

        Tree_FolderFields.StartCombo(nIndex, CShort(nColNum), sList, CType(ACBatchMapping.CSSDelimiter212, String))

    End Sub

#End Region

#Region "BatchMapping Helper"

    ''' <summary>
    ''' The first entry is the placeholder: the "no index fields" text when there are no batch
    ''' fields, otherwise "none". Each batch field's ACFolderFieldName is then appended after a
    ''' separator. For example, fields A and B give "none", sep, "A", sep, "B". With zero fields the
    ''' loop does not run and the list is the placeholder alone.
    ''' </summary>
    Private Function GetBatchFieldsString(ByVal sSeparator As String) As String
        Dim sFields As String

        If BatchMappingSetup.BatchMapping.GetBatchFieldCount = 0 Then
            sFields = lng.__No_Index_Fields_available__
        Else
            sFields = lng.__none__
        End If

        For i As Integer = 0 To BatchMappingSetup.BatchMapping.GetBatchFieldCount - 1
            sFields += sSeparator
            With BatchMappingSetup.BatchMapping.BatchFieldMapping(i)
                sFields += .ACFolderFieldName
            End With
        Next

        Return sFields

    End Function


    ''' <summary>
    ''' Same layout as GetBatchFieldsString, taken from the folder class's FieldMappings in their
    ''' Values index order. oFolderClassData is dereferenced immediately, so it must not be Nothing.
    ''' </summary>
    Private Function GetFolderFieldsString(ByVal oFolderClassData As FolderClassData, ByVal sSeparator As String) As String


        Dim sFields As String

        If oFolderClassData.FolderMapping.FieldMappings.Count = 0 Then
            sFields = lng.__No_Index_Fields_available__
        Else
            sFields = lng.__none__
        End If

        For i As Integer = 0 To oFolderClassData.FolderMapping.FieldMappings.Count - 1
            sFields += sSeparator
            With oFolderClassData.FolderMapping.FieldMappings.Values(i)
                sFields += .ACFolderFieldName
            End With
        Next

        Return sFields
    End Function

#End Region

#Region "Tree_Fields and Tree_DC Events"

    ''' <summary>
    ''' A left click on the text cell of column 2 in a field row toggles its display-field flag. It
    ''' then refreshes the display text of the selected Tree_DC row and sets SyncNeeded. Column-1
    ''' left clicks fail the first condition and open the combo through the ElseIf. Table and column
    ''' rows ignore the column-2 click.
    ''' </summary>
    Private Sub Tree_Fields_ItemClick(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_ItemClickEvent) Handles Tree_Fields.ItemClick
        If e.index >= 0 Then
            If e.areaType = TreeGrid.AreaTypeConstants.mpsTxtCell _
            And e.button = TreeGrid.ButtonConstants.mpsButtonLeft _
            And e.colNum = 2 Then
                If Tree_Fields.ItemData(e.index) = FieldType.eftField Then
                    ' The document class is always the one in column 0 of the selected Tree_DC
                    ' row, not the row that was clicked.
                    Dim sDocClassName As String = Tree_DC.CellText(Tree_DC.ListIndex, 0)

                    Dim oDocClassMapping As ACDocClassFieldMapping = _
                    BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(sDocClassName)

                    Dim sFieldname As String = Tree_Fields.CellText(e.index, 1)

                    Dim oFieldMapping As ACFieldMapping = _
                    oDocClassMapping.FieldMappings(sFieldname.ToLower)

                    ' Len of a Nothing string is 0 in VB, so a mapping without an XDocFieldName is
                    ' left untouched, the same as a missing mapping.
                    If oFieldMapping IsNot Nothing AndAlso Len(oFieldMapping.XDocFieldName) <> 0 Then
                        If oFieldMapping.UseAsDisplayField Then
                            oFieldMapping.UseAsDisplayField = False
                            Tree_Fields.CellPicture(e.index, 2) = picUnchecked.Image
                        Else
                            oFieldMapping.UseAsDisplayField = True
                            Tree_Fields.CellPicture(e.index, 2) = picChecked.Image
                        End If

                        ' Passing -1 makes InsertDisplayFieldText use the selected Tree_DC row,
                        ' which is the class just changed.
                        InsertDisplayFieldText(-1)
                        BatchMappingSetup.SyncNeeded = True
                        Exit Sub
                    End If
                End If
            ElseIf e.button = TreeGrid.ButtonConstants.mpsButtonLeft And e.colNum = 1 Then
                StartEdit_Tree_Fields(e.index, e.colNum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the caret moves to a new document class row, the label is updated from column 0 of that
    ''' row. Tree_Fields is then refilled, and the tool state is updated for the fields step.
    ''' </summary>
    Private Sub Tree_DC_CaretChange(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_CaretChangeEvent) Handles Tree_DC.CaretChange
        lblFields.Text = String.Format(lng.Index_Fields_of_Document_Class, Tree_DC.CellText(e.index, 0))
        Fill_Tree_Fields()
        UpdateTools(eSteps.esFields)
    End Sub

    ''' <summary>
    ''' The row's ItemData type chooses the list. Column rows list the columns of the table shown in
    ''' their parent row, field rows list non-table fields, and table rows list table fields. An
    ''' empty list opens no combo, for example on a column row whose parent shows "none" or no
    ''' table.
    ''' </summary>
    Private Sub StartEdit_Tree_Fields(ByVal nIndex As Integer, ByVal nColNum As Integer)
        Dim eFieldType As FieldType = CType(Tree_Fields.ItemData(nIndex), FieldType)
        Dim sList As String = ""

        Select Case eFieldType
            Case FieldType.eftColumn
                Dim sTableName As String = Tree_Fields.CellText(Tree_Fields.ParentItem(nIndex), 1)
                If sTableName <> lng.__none__ _
                AndAlso sTableName <> lng.__No_Table_Fields_available__ _
                AndAlso sTableName <> "" Then
                    sList = GetTableColumnString(sTableName, CType(ACBatchMapping.CSSDelimiter212, String))
                End If
            Case FieldType.eftField
                sList = GetFieldsString(CType(ACBatchMapping.CSSDelimiter212, String))
            Case FieldType.eftTable
                sList = GetTableString(CType(ACBatchMapping.CSSDelimiter212, String))
        End Select

        If Len(sList) > 0 Then
            Tree_Fields.StartCombo(nIndex, CShort(nColNum), sList, CType(ACBatchMapping.CSSDelimiter212, String))
        End If
    End Sub

    ''' <summary>
    ''' A second click on column 1 reopens the combo, which allows re-editing without selecting
    ''' another row first.
    ''' </summary>
    Private Sub Tree_Fields_ItemClickAgain(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_ItemClickAgainEvent) Handles Tree_Fields.ItemClickAgain
        If e.button = TreeGrid.ButtonConstants.mpsButtonLeft And e.colNum = 1 Then
            StartEdit_Tree_Fields(e.index, e.colNum)
        End If
    End Sub

    ''' <summary>
    ''' The list starts with "none", followed by a separator and the ACColName of each column of the
    ''' named table's mapping. For example, columns X and Y give "none", sep, "X", sep, "Y". The
    ''' table mapping is found by the lower-cased table name in the selected document class.
    ''' </summary>
    Private Function GetTableColumnString(ByVal sTablename As String, ByVal sSeparator As String) As String
        Dim sDocClassName As String = Tree_DC.CellText(Tree_DC.ListIndex, 0)

        Dim oDocClassMapping As ACDocClassFieldMapping = _
        BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(sDocClassName)

        Dim sColumns As String = lng.__none__

        Dim oTableMapping As ACTableMapping = _
        oDocClassMapping.FieldMappings(sTablename.ToLower).GetTableMapping()

        For i As Integer = 0 To oTableMapping.GetColumnCount() - 1
            sColumns += sSeparator
            sColumns += oTableMapping.GetColumn(i).ACColName
        Next

        ' Remove(0, 1) drops exactly one character, so this strip removes a leading separator only
        ' when the separator is one character long.
        If sColumns.StartsWith(sSeparator) Then
            sColumns = sColumns.Remove(0, 1)
        End If

        Return sColumns
    End Function

    ''' <summary>
    ''' The list starts with the "no table fields" placeholder followed by a separator when the
    ''' class has no table fields, otherwise with "none". The ACFieldName of each table-type mapping
    ''' is then appended after a separator.
    ''' </summary>
    Private Function GetTableString(ByVal sSeparator As String) As String
        Dim sDocClassName As String = Tree_DC.CellText(Tree_DC.ListIndex, 0)

        Dim oDocClassMapping As ACDocClassFieldMapping = _
        BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(sDocClassName)

        Dim sTables As String = ""

        If oDocClassMapping.GetTableFieldCount() = 0 Then
            sTables = lng.__No_Table_Fields_available__ & sSeparator
        Else
            sTables += lng.__none__
        End If

        For i As Integer = 0 To oDocClassMapping.FieldMappings.Count - 1
            Dim oFieldMapping As ACFieldMapping = oDocClassMapping.FieldMappings.Values(i)
            If oFieldMapping.IsTable Then
                sTables += sSeparator
                sTables += oFieldMapping.ACFieldName
            End If
        Next

        If sTables.StartsWith(sSeparator) Then
            sTables = sTables.Remove(0, 1)
        End If

        Return sTables
    End Function

    ''' <summary>
    ''' The placeholder is chosen by the total count of mappings, which includes tables, but only
    ''' non-table mappings are appended. So a class with only table fields yields "none" alone.
    ''' </summary>
    Private Function GetFieldsString(ByVal sSeparator As String) As String
        Dim sDocClassName As String = Tree_DC.CellText(Tree_DC.ListIndex, 0)

        Dim oDocClassMapping As ACDocClassFieldMapping = _
        BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(sDocClassName)

        Dim sFields As String

        If oDocClassMapping.FieldMappings.Count = 0 Then
            sFields = lng.__No_Index_Fields_available__
        Else
            sFields = lng.__none__
        End If

        For i As Integer = 0 To oDocClassMapping.FieldMappings.Count - 1
            If Not oDocClassMapping.FieldMappings.Values(i).IsTable Then
                sFields += sSeparator
                sFields += oDocClassMapping.FieldMappings.Values(i).ACFieldName
            End If
        Next

        Return sFields
    End Function

    ''' <summary>
    ''' Commits a combo choice in column 1 of Tree_Fields for the selected document class, branching
    ''' on the row's type. "none" unassigns the field, the table (and resets its column rows) or the
    ''' column, then exits early. A real name clears duplicate rows of the same type, releases the
    ''' old value, assigns the new one, and ends in the tail that sets SyncNeeded and _doPostEdit.
    ''' </summary>
    Private Sub Tree_Fields_AfterEdit(ByVal sender As Object, ByVal e As TreeGrid._IMpsTreeGridEvents_AfterEditEvent) Handles Tree_Fields.AfterEdit

        _doPostEdit = False
        ' This is read before any write in this handler, so it holds the value the row showed
        ' before the edit.
        Dim OldCellText As String = Tree_Fields.CellText(e.index, 1)
        Dim newString As String = e.newString.Trim
        e.newString = newString

        If OldCellText <> newString Then
            Dim sDocClassName As String = Tree_DC.CellText(Tree_DC.ListIndex, 0)
            Dim eFieldType As FieldType = CType(Tree_Fields.ItemData(e.index), FieldType)

            If newString IsNot Nothing AndAlso newString <> "" Then

                If newString = lng.__No_Index_Fields_available__ Then
                    Tree_Fields.CellPicture(e.index, 1) = Nothing
                    Tree_Fields.CellText(e.index, 1) = newString
                    Exit Sub
                End If

                ' The table placeholder comes first in GetTableString's list when no table fields
                ' exist. Like the index placeholder, it is only displayed and never mapped.
                If newString = lng.__No_Table_Fields_available__ Then
                    Tree_Fields.CellPicture(e.index, 1) = Nothing
                    Tree_Fields.CellText(e.index, 1) = newString
                    Exit Sub
                End If

                Dim oDocClassData As DocClassData
                Dim oTableMapping As ACTableMapping
                Dim sTableName As String
                Dim nParentIndex As Integer
                Dim sExtractionFieldName As String

                If newString = lng.__none__ Then
                    BatchMappingSetup.SyncNeeded = True
                    oDocClassData = BatchMappingSetup.GetDocClassData(sDocClassName)

                    If eFieldType = FieldType.eftField Then
                        oDocClassData.UnAssignField(OldCellText)
                        Tree_Fields.CellPicture(e.index, 1) = Nothing
                        Tree_Fields.CellText(e.index, 1) = newString
                        Tree_Fields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                        Exit Sub
                    End If

                    If eFieldType = FieldType.eftTable Then
                        Tree_Fields.CellPicture(e.index, 1) = Nothing
                        Tree_Fields.CellText(e.index, 1) = newString
                        oDocClassData.UnAssignTable(OldCellText)

                        'Reset the columns of this table
                        For i As Integer = 0 To Tree_Fields.ListCount - 1
                            If Tree_Fields.ItemData(i) = FieldType.eftColumn _
                            And Tree_Fields.ItemLevel(i) = 1 _
                            And Tree_Fields.ParentItem(i) = e.index Then
                                Tree_Fields.CellText(i, 1) = lng.__none__
                                Tree_Fields.CellPicture(i, 1) = Nothing
                            End If
                        Next
                        Exit Sub
                    End If

                    If eFieldType = FieldType.eftColumn Then
                        Tree_Fields.CellPicture(e.index, 1) = Nothing
                        Tree_Fields.CellText(e.index, 1) = newString
                        ' A column is unassigned from the table chosen in its parent row, and that
                        ' table mapping is found by the lower-cased table name.
                        nParentIndex = Tree_Fields.ParentItem(e.index)
                        sTableName = Tree_Fields.CellText(nParentIndex, 1)
                        oTableMapping = oDocClassData.FieldMapping.FieldMappings(sTableName.ToLower).GetTableMapping()
                        oTableMapping.UnAssignColumn(OldCellText)
                        Exit Sub
                    End If

                Else

                    If newString.Length > 32 Then
                        System.Windows.Forms.MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                        e.cancel = True
                        Exit Sub
                    End If

                    oDocClassData = BatchMappingSetup.GetDocClassData(sDocClassName)

                    Select Case eFieldType
                        Case FieldType.eftField
                            ' Uniqueness is enforced only among field rows. Each other field row
                            ' showing the same name is reset to "none", and the name is unassigned
                            ' from the class data.
                            For i As Integer = 0 To Tree_Fields.ListCount - 1
                                If Tree_Fields.ItemData(i) = FieldType.eftField _
                                AndAlso (Tree_Fields.CellText(i, 1) = newString And e.index <> i) Then
                                    'Set the fields in other rows to none, to avoid 2(or more) fields
                                    'are connected to the same field
                                    Tree_Fields.CellText(i, 1) = lng.__none__
                                    Tree_Fields.CellPicture(i, 1) = Nothing
                                    Tree_Fields.CellPicture(i, 2) = picUncheckedDeactivated.Image
                                    oDocClassData.UnAssignField(newString)
                                End If
                            Next

                            If OldCellText <> lng.__No_Index_Fields_available__ _
                            And OldCellText <> lng.__none__ Then
                                oDocClassData.UnAssignField(OldCellText)
                                ' After unassigning, the old mapping is looked up again by its
                                ' lower-cased name to clear its display flag. The entry must
                                ' therefore still exist in FieldMappings.
                                oDocClassData.FieldMapping.FieldMappings(OldCellText.ToLower).UseAsDisplayField = False
                                Tree_Fields.CellPicture(e.index, 2) = picUncheckedDeactivated.Image
                            End If

                            Tree_Fields.CellText(e.index, 1) = newString

                            sExtractionFieldName = Tree_Fields.CellText(Tree_Fields.ListIndex, 0)

                            With oDocClassData.AssignField(sExtractionFieldName, newString)
                                .Verify = CType(Tree_Fields.ItemDataTag(e.index), Boolean)
                                .UseAsDisplayField = False
                                Tree_Fields.CellPicture(e.index, 2) = picUnchecked.Image
                            End With

                            ' Display-field flags were cleared above, so the display text of the
                            ' selected Tree_DC row is rebuilt.
                            InsertDisplayFieldText(-1)

                        Case FieldType.eftTable
                            For i As Integer = 0 To Tree_Fields.ListCount - 1
                                ' Only the first other table row holding the same name is reset,
                                ' together with its column rows, and then the loop stops.
                                If Tree_Fields.ItemData(i) = FieldType.eftTable _
                                AndAlso (Tree_Fields.CellText(i, 1) = newString And e.index <> i) Then
                                    'Set the table in the other row and its columns to none
                                    Tree_Fields.CellText(i, 1) = lng.__none__
                                    Tree_Fields.CellPicture(i, 1) = Nothing

                                    ' Child rows directly follow their table row. For example, a
                                    ' table at row 4 with DependentCount 3 resets rows 5 to 7.
                                    For j As Integer = i + 1 To Tree_Fields.DependentCount(i, 0) + i
                                        Tree_Fields.CellText(j, 1) = lng.__none__
                                        Tree_Fields.CellPicture(j, 1) = Nothing
                                    Next

                                    oDocClassData.UnAssignTable(newString)
                                    Exit For
                                End If
                            Next

                            If OldCellText <> lng.__No_Table_Fields_available__ _
                            And OldCellText <> lng.__none__ Then
                                oDocClassData.UnAssignTable(OldCellText)
                            End If

                            sExtractionFieldName = Tree_Fields.CellText(Tree_Fields.ListIndex, 0)

                            Dim oTableFieldMapping As ACFieldMapping = _
                            oDocClassData.AssignTable(sExtractionFieldName, newString)

                            Tree_Fields.CellText(e.index, 1) = newString

                            ' The picture shows whether the assigned table mapping reports
                            ' ExistsInAC.
                            If oTableFieldMapping.ExistsInAC Then
                                Tree_Fields.CellPicture(e.index, 1) = picTableIndexField.Image
                            Else
                                Tree_Fields.CellPicture(e.index, 1) = picTableDefNew.Image
                            End If

                            oTableMapping = oTableFieldMapping.GetTableMapping()
                            If oTableMapping IsNot Nothing Then
                                ' The row's ItemDataString is stored as the table model name.
                                ' Column edits under this table need that name to be non-empty and
                                ' present in the project's TableModels.
                                oTableMapping.TableModelName = Tree_Fields.ItemDataString(e.index)
                            End If

                        Case FieldType.eftColumn
                            nParentIndex = Tree_Fields.ParentItem(e.index)
                            Dim oTableField As ACFieldMapping

                            ' Duplicates are cleared only among column rows under the same parent
                            ' table, so the same column name can still appear under a different
                            ' table.
                            For i As Integer = 0 To Tree_Fields.ListCount - 1
                                If Tree_Fields.ItemData(i) = FieldType.eftColumn _
                                And Tree_Fields.ItemLevel(i) = 1 _
                                And Tree_Fields.ParentItem(i) = nParentIndex _
                                AndAlso (Tree_Fields.CellText(i, 1) = newString And e.index <> i) Then
                                    'Set the other column of the same table to none
                                    Tree_Fields.CellText(i, 1) = lng.__none__
                                    Tree_Fields.CellPicture(i, 1) = Nothing
                                End If
                            Next

                            sTableName = Tree_Fields.CellText(nParentIndex, 1)
                            oTableField = oDocClassData.FieldMapping.FieldMappings(sTableName.ToLower)

                            ' A column is assigned only when the parent table's mapping names a
                            ' table model that exists in the project. Otherwise, the code writes
                            ' neither the cell nor the mapping but still reaches the tail that
                            ' sets SyncNeeded and _doPostEdit.
                            If oTableField.GetTableMapping() IsNot Nothing _
                            AndAlso Len(oTableField.GetTableMapping().TableModelName) > 0 _
                            AndAlso BatchMappingSetup.Project.TableModels.ItemExists(oTableField.GetTableMapping().TableModelName) Then

                                If OldCellText <> lng.__No_Table_Fields_available__ _
                                And OldCellText <> lng.__none__ _
                                And OldCellText <> "" Then
                                    oTableField.GetTableMapping().UnAssignColumn(OldCellText)
                                End If

                                Tree_Fields.CellText(e.index, 1) = newString
                                Tree_Fields.CellPicture(e.index, 1) = picTableColumnIndexField.Image

                                Dim nColumn As Integer
                                Dim oTableModel As CscTableModel = _
                                BatchMappingSetup.Project.TableModels(oTableField.GetTableMapping().TableModelName)

                                Dim oModelColumn As CscModelColumn
                                ' Each model column whose global column name equals column 0 of
                                ' the edited row is assigned the chosen name by its
                                ' GlobalColumnID. If nothing matches, no column is assigned.
                                For nColumn = 0 To oTableModel.ModelColumns.Count - 1
                                    oModelColumn = oTableModel.ModelColumns.ItemByIndex(nColumn)
                                    If BatchMappingSetup.GetGlobalColName(oModelColumn.GlobalColumnID) = Tree_Fields.CellText(e.index, 0) Then
                                        oTableField.GetTableMapping().AssignColumn(oModelColumn.GlobalColumnID, newString)
                                    End If
                                Next
                            End If
                    End Select

                    BatchMappingSetup.SyncNeeded = True
                    _doPostEdit = True
                    e.cancel = False

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the display-field text into column 1 of a Tree_DC row, and -1 selects the current
    ''' row. ItemData decides whether document class or folder class data is read. The folder class
    ''' name is lower-cased for the lookup, and any other row type gets an empty string.
    ''' </summary>
    Private Sub InsertDisplayFieldText(Optional ByVal nIndex As Integer = -1)
        If nIndex = -1 Then
            nIndex = Tree_DC.ListIndex
        End If

        Dim sDisplayText As String = ""
        Dim sClassName As String

        If Tree_DC.ItemData(nIndex) = ACObjectType.ACDocClass Then
            sClassName = Tree_DC.CellText(nIndex, 0)
            sDisplayText = BatchMappingSetup.GetDocClassData(sClassName).DisplayFieldText
        ElseIf Tree_DC.ItemData(nIndex) = ACObjectType.ACFolderClass Then
            sClassName = Tree_DC.CellText(nIndex, 0)
            sDisplayText = BatchMappingSetup.GetFolderClassData(sClassName.ToLower).DisplayFieldText
        End If

        Tree_DC.CellText(nIndex, 1) = sDisplayText
    End Sub

#End Region

End Class
