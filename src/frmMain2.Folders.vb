Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports Kofax.Capture.AdminModule.CscTreeNode
Imports Kofax.Capture.BatchDef
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Cascade.Project
Imports Kofax.Shared
Imports lng = SyncTool.My.Resources.frmMain2_lng

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region "Enums"

    Friend Enum ACObjectType
        ACBatchClass
        ACDocClass
        ACFolderClass
        ACFormType
        ACIndexField
    End Enum

    Friend Enum FieldType ' needed only once, either Cascade or Capture
        eftField   ' normal field
        eftTable   ' table
        eftColumn  ' column of a table
    End Enum

    Friend Enum eSteps
        esClasses
        esFields
        esFolder
        esFolderFields
        esSynch

    End Enum
#End Region ' Enums


#Region " Folder Class stuff "


    ''' <summary>
    ''' Creates a folder class mapping, or with assignedFolderLevel assigns it to that level.
    ''' folderName is ByRef and comes back as the name actually used. For a user-defined name, a
    ''' name longer than 32 characters or one already taken is rejected with a message and False.
    ''' Otherwise the name is silently made unique. The mappings are keyed by the lower-cased name,
    ''' so every lookup must lower-case too.
    ''' </summary>
    Private Function CreateFolderClass(ByRef folderName As String, Optional ByVal assignedFolderLevel As Integer = -1, Optional bUserDefined As Boolean = False) As Boolean
        ' By default new Folder class is created.
        ' Otherwise assign existing Folder class to desired folder level if it is not like that already.

        If assignedFolderLevel > 0 AndAlso Len(Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(assignedFolderLevel)) > 0 Then
            ' Preassigned class has to be unassigned first.
            Dim unassignedACFolderClass As String = Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(assignedFolderLevel)
            ' The mapping still points at this level, so it is reset to -1 before the level is
            ' cleared. Otherwise the old class would still claim a level it no longer holds.
            Me.BatchMappingSetup.BatchMapping.FolderMappings(unassignedACFolderClass.ToLower).AssignedFolderLevel = -1
            Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(assignedFolderLevel) = ""
        End If

        If bUserDefined Then
            ' Check user-defined name length (only for synchronization list).
            If Len(folderName) > 32 Then
                MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                Return False
            End If

            ' A changed result means the name is already taken; the user gets a message instead of
            ' a renamed class.
            Dim uniqueName As String = Me.BatchMappingSetup.GetNextUniqueFolderName(folderName)
            If uniqueName <> folderName Then
                MessageBox.Show(String.Format(lng.MsgInfo_FoldernameAlreadyExists, folderName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            folderName = uniqueName
        Else
            ' Automatic names never fail; a clash just yields a numbered variant.
            folderName = Me.BatchMappingSetup.GetNextUniqueFolderName(folderName)
        End If

        ' Creates ACFolderMapping object and add it to mapping object.
        Dim oFolderMapping As New ACFolderMapping(folderName)
        oFolderMapping.AssignedFolderLevel = assignedFolderLevel 'Save the level
        ' The key is lower-case while the mapping keeps the original casing.
        Me.BatchMappingSetup.BatchMapping.FolderMappings.Add(folderName.ToLower, oFolderMapping)

        Dim oFolderClassData As New FolderClassData(Me.BatchMappingSetup, False, folderName)
        Me.BatchMappingSetup.AddFolderClassData(oFolderClassData)

        ' The structure tree's row index equals the folder level, so the level addresses both the
        ' mapping array and the tree row.
        If assignedFolderLevel > -1 Then
            Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(assignedFolderLevel) = folderName
            Me.Tree_FCStructure.CellText(assignedFolderLevel, 1) = folderName
            Me.Tree_FCStructure.CellPicture(assignedFolderLevel, 1) = Me.picNewFolderClass.Image
        Else
            ' If folder class created on button click, replace potential "no class" message in list if exists
            For i As Integer = 1 To Me.Tree_FCStructure.ListCount - 1
                ' Once at least one class exists, the "no folder classes" placeholder is replaced,
                ' because the combo will now offer real classes.
                If Me.Tree_FCStructure.CellText(i, 1) = lng.__No_Folder_Classes_available__ Then
                    Me.Tree_FCStructure.CellText(i, 1) = lng.__none__
                End If
            Next
        End If

        Me.BatchMappingSetup.SyncNeeded = True
        Return True
    End Function

    ''' <summary>
    ''' Reassigns the Capture folder class of one folder level (row = level). A class holds at most
    ''' one level, so taking it for this row frees its former row.
    ''' </summary>
    Private Sub Tree_FCStructure_AfterEdit(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_AfterEditEvent) Handles Tree_FCStructure.AfterEdit
        Dim strNew As String = e.newString.Trim
        ' Writing back the trimmed text makes the grid show what was validated.
        e.newString = strNew 'Set the new string value

        'Set edit flags
        _doPostEdit = False

        Dim nRow As Integer = e.index
        Dim currentValue As String = Me.Tree_FCStructure.CellText(e.index, 1)
        ' Re-selecting the current class changes nothing, so no mapping or sync flag is touched.
        If currentValue = strNew Then Exit Sub ' no change

        'Return error because user pressed OK without changing name.
        If Len(strNew) = 0 Then
            e.cancel = True
            Exit Sub
        End If

        ' Handle case of user trying to create new folder class by selecting the "no class available message"
        If strNew = lng.__No_Folder_Classes_available__ Then
            ' Choosing the placeholder only updates the display and changes no mapping.
            Me.Tree_FCStructure.CellPicture(e.index, 1) = Nothing
            Me.Tree_FCStructure.CellText(e.index, 1) = strNew
            Exit Sub
        End If

        'Check user-defined name length (Capture folder class name).
        If Len(strNew) > 32 Then
            MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            e.cancel = True
            Exit Sub
        End If

        Dim oACFolderMapping As ACFolderMapping

        ' Get mapping object of previously assigned Folder Class.
        If Len(currentValue) > 0 AndAlso currentValue <> lng.__none__ Then
            ' The previous class is released before the new one is taken, so it ends up unassigned
            ' even if the new choice is "none".
            oACFolderMapping = Me.BatchMappingSetup.BatchMapping.FolderMappings.Item(currentValue.ToLower)
            ' Unassign Capture Folder Class from Cascade Folder Class
            oACFolderMapping.AssignedFolderLevel = -1
        End If

        If strNew = lng.__none__ Then
            Me.BatchMappingSetup.SyncNeeded = True
            Me.Tree_FCStructure.CellPicture(e.index, 1) = Nothing
            Me.Tree_FCStructure.CellText(e.index, 1) = strNew

            'Unassign (new) Capture Folder class from Cascade Folder Class
            Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(nRow) = ""
            Exit Sub
        End If

        ' Assign Capture Folder class to Cascade Folder class.
        Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(nRow) = strNew

        ' Get mapping object for selected (new) Folder Class.
        oACFolderMapping = Me.BatchMappingSetup.BatchMapping.FolderMappings.Item(strNew.ToLower)

        ' Now assign Capture Folder Class to Cascade Folder Class. If this class was already assigned, 
        ' retain level of previously assigned folder level in order to remove its assigned tree node.
        If oACFolderMapping.AssignedFolderLevel > -1 Then
            ' Taking a class already used at another level clears that level's array entry and
            ' resets its row to "none".
            Dim level As Integer = oACFolderMapping.AssignedFolderLevel
            Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(level) = ""
            Me.Tree_FCStructure.CellPicture(level, 1) = Nothing
            Me.Tree_FCStructure.CellText(level, 1) = lng.__none__
        End If
        oACFolderMapping.AssignedFolderLevel = nRow
        Me.BatchMappingSetup.BatchMapping.AssignedACFolderClass(nRow) = strNew

        Dim oFolderClassData As FolderClassData = Me.BatchMappingSetup.GetFolderClassData(strNew.ToLower)
        If oFolderClassData.ExistsInCapture Then
            Me.Tree_FCStructure.CellPicture(e.index, 1) = Me.picFolderClass.Image
        Else
            Me.Tree_FCStructure.CellPicture(e.index, 1) = Me.picNewFolderClass.Image
        End If
        Me.Tree_FCStructure.CellText(e.index, 1) = strNew
        Me.BatchMappingSetup.SyncNeeded = True
        ' Marks this as a real assignment for the following PostEdit.
        _doPostEdit = True
        e.cancel = False
    End Sub

    Private Sub Tree_FCStructure_ItemClick(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickEvent) Handles Tree_FCStructure.ItemClick
        If e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsLeftButton And e.colNum = 1 Then
            ' Row 0 is never editable, and only column 1 opens the class combo.
            If e.index > 0 Then
                StartEdit_Tree_FolderClassStructure(e.index, e.colNum)
            End If
        End If
    End Sub

    Private Sub Tree_FCStructure_ItemClickAgain(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickAgainEvent) Handles Tree_FCStructure.ItemClickAgain
        If e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsLeftButton And e.colNum = 1 Then
            If e.index > 0 Then
                StartEdit_Tree_FolderClassStructure(e.index, e.colNum)
            End If
        End If

    End Sub

    Private Sub StartEdit_Tree_FolderClassStructure(ByVal nIndex As Integer, ByVal nColNum As Integer)
        ' The combo is one delimited string. For classes A and B it reads none + d + A + d + B,
        ' where d is the delimiter passed to StartCombo.
        Dim cssDelim As Char = ACBatchMapping.CSSDelimiter212

        Dim comboItemList As String = System.String.Empty
        Dim oFolderClassData As FolderClassData

        ' With no classes the first entry is the placeholder instead of "none".
        If Me.BatchMappingSetup.GetFolderClassDataCount = 0 Then
            comboItemList = lng.__No_Folder_Classes_available__
        Else
            comboItemList = comboItemList & lng.__none__
        End If

        For i As Integer = 0 To Me.BatchMappingSetup.GetFolderClassDataCount - 1
            oFolderClassData = Me.BatchMappingSetup.GetFolderClassData(i)
            comboItemList = comboItemList & cssDelim
            comboItemList = comboItemList & oFolderClassData.Name
        Next

        Me.Tree_FCStructure.StartCombo(nIndex, CShort(nColNum), comboItemList, cssDelim)
    End Sub

    Private Sub btnAllNewFolderAndAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllNewFolderAndAssign.Click
        'Assign all

        Dim nIndexToAssign As Integer
        Dim sFCToAssign As String

        ' Row 0 is skipped. Rows whose column 0 name already matches the assigned class are left
        ' alone. CreateFolderClass frees any other class on that level, and its result is ignored
        ' because automatic names never fail.
        For nIndexToAssign = 1 To Me.Tree_FCStructure.ListCount - 1
            sFCToAssign = Me.Tree_FCStructure.CellText(nIndexToAssign, 0)
            If sFCToAssign <> Me.Tree_FCStructure.CellText(nIndexToAssign, 1) Then
                Me.CreateFolderClass(sFCToAssign, nIndexToAssign)
            End If
        Next

        ' Update tools so toolbar states can be set.
        Me.UpdateTools(eSteps.esFolder)
    End Sub

    Private Sub Tree_FCStructure_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tree_FCStructure.SelectionChanged
        If Me.Tree_FCStructure.ListIndex <= 0 Then
            Me.btnNewFolderAndAssign.Enabled = False
        Else
            Me.btnNewFolderAndAssign.Enabled = True
        End If
        ' Runs after the first check, so a tree holding only row 0 disables all three buttons
        ' whatever the selection.
        If Me.Tree_FCStructure.ListCount <= 1 Then
            Me.btnNewFolderAndAssign.Enabled = False
            Me.btnCreateNewFolder.Enabled = False
            Me.btnAllNewFolderAndAssign.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Walks ChildFolder from the root: level 0 gives the root, level 2 the grandchild. A level
    ''' deeper than the chain returns Nothing.
    ''' </summary>
    Private Function GetFolderByLevel(ByVal level As Integer) As CscFolderDef
        Dim oFolderDef As CscFolderDef = Me.BatchMappingSetup.Project.RootFolder
        Dim i As Integer = 0
        While i < level And Not oFolderDef Is Nothing
            oFolderDef = oFolderDef.ChildFolder
            i += 1
        End While
        Return oFolderDef
    End Function

#End Region '  Folder Class stuff

#Region " Folder Fields stuff "

    Private Sub Tree_FC_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tree_FC.SelectionChanged
        ' fill Folder Fields Tree.
        Me.Fill_Tree_FolderFields()
    End Sub

    Private Sub Tree_FolderFields_ItemClickAgain(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickAgainEvent) Handles Tree_FolderFields.ItemClickAgain
        ' Call startedit function.
        If e.index >= 0 AndAlso e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsLeftButton And e.colNum = 1 Then
            ' Rows whose folder has no class mapping cannot be edited.
            If Not Me.Tree_FolderFields.CellText(e.index, 1) = lng.__Folder_not_mapped__ Then
                Me.StartEdit_Tree_FolderFields(e.index, 1)
            End If
        End If

    End Sub

    Private Sub Tree_FolderFields_PostEdit(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_PostEditEvent) Handles Tree_FolderFields.PostEdit
        ' Folder field assigned.
        Dim nRow As Integer = Tree_FolderFields.ListIndex

        If Me._doPostEdit Then
            ' Get mapping and assigned AC Field.
            Dim oACFolderFieldMapping As ACFolderFieldMapping
            Dim assignedFieldName As String = Me.Tree_FolderFields.CellText(nRow, 1)

            ' Row 0 of Tree_FC is the batch-field level. Other rows name a folder class in column
            ' 1. Names are lower-cased for the lookups.
            If Me.Tree_FC.ListIndex = 0 Then
                oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.BatchFieldMappings(assignedFieldName.ToLower)
            Else
                Dim sFolderClassName As String = Me.Tree_FC.CellText(Me.Tree_FC.ListIndex, 1)
                oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.GetFolderMappingByFolderClassName(sFolderClassName.ToLower).FieldMappings(assignedFieldName.ToLower)
            End If

            ' If no mapping matches the chosen name, the cell keeps its previous icon.
            If Not oACFolderFieldMapping Is Nothing Then
                If oACFolderFieldMapping.ExistsInAC Then
                    Me.Tree_FolderFields.CellPicture(nRow, 1) = Me.picIndexField.Image
                Else
                    Me.Tree_FolderFields.CellPicture(nRow, 1) = Me.picIndexFieldNew.Image
                End If
            End If
        End If
    End Sub

    Private Sub btnNewFolderField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFolderField.Click
        ' Create new fields and assign to chosen Cascade field.
        Dim newFieldName As String = InputDialog.InputBox(lng.Enter_index_field_name_, MailroomServerSetup.OemSyncTool.MsgBoxTitle, "")
        ' An empty input, including a cancelled dialog, creates nothing.
        If Len(newFieldName) = 0 Then
            Exit Sub
        End If

        If Me.Tree_FC.ListIndex = 0 Then
            ' Working on Batch fields level.
            If Me.CreateBatchField(newFieldName, "", True) Then
                Me.UpdateTools(eSteps.esFolderFields)
            End If
        Else
            ' Working on Folder fields level.
            If Me.CreateFolderIndexField(newFieldName, "", True) Then
                Me.UpdateTools(eSteps.esFolderFields)
            End If
        End If
    End Sub

    Private Sub btnFieldToFolderField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldToFolderField.Click
        ' Create new fields and assign to chosen mapped Cascade field.
        Dim nRow As Integer = Tree_FolderFields.ListIndex
        ' Column 0 holds the Cascade field name. The Capture name is created from it and comes
        ' back through the ByRef argument.
        Dim sNewXFolderFieldName As String = Tree_FolderFields.CellText(Tree_FolderFields.ListIndex, 0)

        Dim oACFolderFieldMapping As ACFolderFieldMapping
        Dim newFieldName As String = ""
        If Me.Tree_FC.ListIndex = 0 Then
            ' Working on Batch fields level.
            Me.CreateBatchField(newFieldName, sNewXFolderFieldName, False)
            ' The mapping is looked up by the Cascade field name, not by the returned Capture
            ' name.
            oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.BatchFieldMapping(sNewXFolderFieldName)
        Else
            ' Working on Folder fields level.
            Me.CreateFolderIndexField(newFieldName, sNewXFolderFieldName, False)
            Dim sFolderClassName As String = Tree_FC.CellText(Tree_FC.ListIndex, 1)
            oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.GetFolderMappingByFolderClassName(sFolderClassName.ToLower).FieldMapping(sNewXFolderFieldName)
        End If

        oACFolderFieldMapping.Verify = CBool(Me.Tree_FolderFields.ItemDataTag(nRow))
        Me.UpdateFolderFieldInTree(nRow, oACFolderFieldMapping)

        Me.UpdateTools(eSteps.esFolderFields)
    End Sub

    Private Sub UpdateFolderFieldInTree(ByVal nRow As Integer, ByVal oFolderFieldMapping As ACFolderFieldMapping)
        Me.Tree_FolderFields.CellText(nRow, 1) = oFolderFieldMapping.ACFolderFieldName
        If oFolderFieldMapping.ExistsInAC Then
            Me.SetCellPictureIDispatch(Me.Tree_FolderFields, 1, nRow, Me.IconIndexField)
        Else
            Me.SetCellPictureIDispatch(Me.Tree_FolderFields, 1, nRow, Me.IconIndexFieldNew)
        End If

        'Update Field Display option
        If Not oFolderFieldMapping.UseAsDisplayField Then
            SetCellPictureIDispatch(Me.Tree_FolderFields, 2, nRow, Me.IconUnchecked)
        Else
            SetCellPictureIDispatch(Me.Tree_FolderFields, 2, nRow, Me.IconChecked)
        End If
    End Sub

    Private Sub btnAllFieldsToFolderFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllFieldsToFolderFields.Click
        ' Assign all.
        Dim i As Integer
        Dim sNewXFolderFieldName As String
        Dim oACFolderFieldMapping As ACFolderFieldMapping
        ' Reused for every row. Each non-user-defined create call overwrites it before returning,
        ' so no name carries over between rows.
        Dim newFieldName As String = ""

        For i = 0 To Tree_FolderFields.ListCount - 1

            sNewXFolderFieldName = Tree_FolderFields.CellText(i, 0)
            'Create new fields and assign to chosen Cascade field.
            If Me.Tree_FC.ListIndex = 0 Then
                ' Working on Batch fields level.
                Me.CreateBatchField(newFieldName, sNewXFolderFieldName, False)
                oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.BatchFieldMapping(sNewXFolderFieldName)
            Else
                ' Working on Folder fields level.
                Me.CreateFolderIndexField(newFieldName, sNewXFolderFieldName, False)
                Dim sFolderClassName As String = Me.Tree_FC.CellText(Tree_FC.ListIndex, 1)
                oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.GetFolderMappingByFolderClassName(sFolderClassName.ToLower).FieldMapping(sNewXFolderFieldName)
            End If

            'update verify flag based on property page checkbox
            oACFolderFieldMapping.Verify = CBool(Me.Tree_FolderFields.ItemDataTag(i))
            Me.UpdateFolderFieldInTree(i, oACFolderFieldMapping)
        Next

        Me.UpdateTools(eSteps.esFolderFields)
    End Sub

    ''' <summary>
    ''' Assigns a Capture index field of the class selected in Tree_FC to a Cascade field.
    ''' acFieldName returns the name used. A user-defined name over 32 characters or already present
    ''' in the class is rejected with a message and False. Automatic names are made unique.
    ''' </summary>
    Private Function CreateFolderIndexField(ByRef acFieldName As String, Optional ByVal sXFolderFieldName As String = "", Optional bUserDefined As Boolean = False) As Boolean
        ' function creates Folder Index field and assigns it to Cascade field.
        ' acFieldName as ByRef parameter.

        Dim folderClass As String = Me.Tree_FC.CellText(Me.Tree_FC.ListIndex, 1)
        Dim oFolderClassData As FolderClassData = Me.BatchMappingSetup.GetFolderClassData(folderClass.ToLower)
        Dim oACFolderFieldMapping As ACFolderFieldMapping = oFolderClassData.GetFolderFieldMapping(sXFolderFieldName)

        ' An existing mapping is reused unchanged when the name is automatic. A user-defined name
        ' replaces it, so the old assignment is dropped first.
        If Not oACFolderFieldMapping Is Nothing Then
            ' Already exists!
            If Not bUserDefined Then
                acFieldName = sXFolderFieldName
                Return True
            End If

            ' User wants to assign other name for this field. Unassign previous field first.
            oFolderClassData.UnAssignField(oACFolderFieldMapping.ACFolderFieldName)
        End If

        If bUserDefined Then
            If Len(acFieldName) > 32 Then
                MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                Return False
            End If

            Dim uniqueName As String = Me.GetNextUniqueFolderFieldName(acFieldName, oFolderClassData)
            If uniqueName <> acFieldName Then
                MessageBox.Show(String.Format(lng.MsgInfo_FieldnameAlreadyExists, acFieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            acFieldName = uniqueName
        Else
            oACFolderFieldMapping = oFolderClassData.FolderMapping.FieldMappings(sXFolderFieldName.ToLower)
            ' An existing Capture field with no Cascade field yet is claimed under the same name,
            ' so no duplicate field is created.
            If (Not oACFolderFieldMapping Is Nothing) AndAlso (Len(oACFolderFieldMapping.XFolderFieldName) = 0) Then
                ' This Folder Field is not assigned to XField, try to perform implicit assignment.
                acFieldName = sXFolderFieldName
                oFolderClassData.AssignField(sXFolderFieldName, acFieldName)
                Me.BatchMappingSetup.SyncNeeded = True
                Return True
            End If

            acFieldName = Me.GetNextUniqueFolderFieldName(sXFolderFieldName, oFolderClassData)
        End If

        'Add new folder index field to mapping object. Index field will be created and mapped to Cascade field later on.
        oFolderClassData.AssignField(sXFolderFieldName, acFieldName)

        ' If there was an empty "no index fields" message in list replace it with field label
        For i As Integer = 0 To Me.Tree_FolderFields.ListCount - 1
            If Me.Tree_FolderFields.CellText(i, 1) = lng.__No_Index_Fields_available__ Then
                Me.Tree_FolderFields.CellText(i, 1) = lng.__none__
            End If
        Next
        Me.BatchMappingSetup.SyncNeeded = True
        Return True
    End Function

    ''' <summary>
    ''' Same rules as CreateFolderIndexField, applied to batch fields. A mapping is reused only if
    ''' it is already tied to this exact Cascade field name.
    ''' </summary>
    Private Function CreateBatchField(ByRef fieldName As String, Optional ByVal sXFolderFieldName As String = "", Optional bUserDefined As Boolean = False) As Boolean
        ' function creates Batch Field and assigns it to Cascade field.
        ' fieldName as ByRef parameter.

        Dim oACFolderFieldMapping As ACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.BatchFieldMapping(sXFolderFieldName)
        If Not oACFolderFieldMapping Is Nothing Then
            ' Already exists!
            If (Not bUserDefined) AndAlso (oACFolderFieldMapping.XFolderFieldName = sXFolderFieldName) Then
                fieldName = sXFolderFieldName
                Return True
            End If

            ' User wants to assign other name for this field. Unassign previous field first.
            Me.BatchMappingSetup.BatchMapping.UnAssignField(oACFolderFieldMapping.XFolderFieldName)
        End If

        If bUserDefined Then
            If Len(fieldName) > 32 Then
                MessageBox.Show(lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                Return False
            End If

            Dim uniqueName As String = Me.BatchMappingSetup.GetNextUniqueBatchFieldName(fieldName, Me.BatchMappingSetup)
            If uniqueName <> fieldName Then
                MessageBox.Show(String.Format(lng.MsgInfo_FieldnameAlreadyExists, fieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            fieldName = uniqueName
        Else
            ' Batch field mappings are keyed by lower-cased name, so this finds an existing batch
            ' field whose name equals the Cascade field name.
            If Me.BatchMappingSetup.BatchMapping.BatchFieldMappings.ContainsKey(sXFolderFieldName.ToLower) Then
                oACFolderFieldMapping = Me.BatchMappingSetup.BatchMapping.BatchFieldMappings.Item(sXFolderFieldName.ToLower)
            End If

            If (Not oACFolderFieldMapping Is Nothing) AndAlso (Len(oACFolderFieldMapping.XFolderFieldName) = 0) Then
                ' This Folder Field is not assigned to XField, try to perform implicit assignment.
                fieldName = sXFolderFieldName
                Me.BatchMappingSetup.BatchMapping.AssignField(sXFolderFieldName, fieldName)
                Me.BatchMappingSetup.SyncNeeded = True
                Return True
            End If

            fieldName = Me.BatchMappingSetup.GetNextUniqueBatchFieldName(sXFolderFieldName, Me.BatchMappingSetup)
        End If
        'Add new batch field to mapping object. Batch field will be created and mapped to Cascade field later on.
        oACFolderFieldMapping = New ACFolderFieldMapping(fieldName, False)
        oACFolderFieldMapping.XFolderFieldName = sXFolderFieldName

        Me.BatchMappingSetup.BatchMapping.AddBatchFieldMapping(oACFolderFieldMapping)
        ' If there was an empty "no index fields" message in list replace it with field label
        For i As Integer = 0 To Me.Tree_FolderFields.ListCount - 1
            If Me.Tree_FolderFields.CellText(i, 1) = lng.__No_Index_Fields_available__ Then
                Me.Tree_FolderFields.CellText(i, 1) = lng.__none__
            End If
        Next
        Me.BatchMappingSetup.SyncNeeded = True
        Return True
    End Function

    ''' <summary>
    ''' Names are cut to 32 characters and trimmed. On a clash the counter runs 1, 2, 3… until
    ''' GetObjectNameWithMaxLength32 yields a name not in the class. Uniqueness is checked only
    ''' within the given folder class.
    ''' </summary>
    Private Function GetNextUniqueFolderFieldName(ByVal fieldName As String, ByVal oFolderClassData As FolderClassData) As String
        ' Get unique folder field name. We'll increment the number until it is unique.

        Dim counter As Integer = 1

        'Truncate the name to 32 characters
        If Len(fieldName) > 32 Then
            fieldName = fieldName.Substring(0, 32).Trim
        End If

        If Me.FolderFieldExistsOverall(fieldName, oFolderClassData) Then
            Dim uniqueName As String = BatchMappingSetup.GetObjectNameWithMaxLength32(fieldName, counter)
            While Me.FolderFieldExistsOverall(uniqueName, oFolderClassData)
                counter += 1
                uniqueName = BatchMappingSetup.GetObjectNameWithMaxLength32(fieldName, counter)
            End While
            Return uniqueName
        End If

        Return fieldName
    End Function

    Private Function FolderFieldExistsOverall(ByVal fieldName As String, ByVal oFolderClassData As FolderClassData) As Boolean
        ' Return true if a field with given name (name passed by Parameter) already
        ' exists in current folder class.

        Return oFolderClassData.FolderMapping.FieldMappings.ContainsKey(fieldName.ToLower)
    End Function

#End Region

#Region "SyncACObjects"

    Private Sub _batchMappingSetup_CreateCaptureObjectsDocumentClass(ByVal index As Integer) Handles _batchMappingSetup.CreateCaptureObjectsDocumentClass
        Me.prgSynch.Value = index
    End Sub

    ''' <summary>
    ''' Index events set an absolute position within the phase whose Start event last set Maximum,
    ''' so each phase's Start event must come first.
    ''' </summary>
    Private Sub _batchMappingSetup_CreateCaptureObjectsFolderClass(ByVal index As Integer) Handles _batchMappingSetup.CreateCaptureObjectsFolderClass
        Me.prgSynch.Value = index
    End Sub

    Private Sub _batchMappingSetup_CreateCaptureObjectsIncrementProgress() Handles _batchMappingSetup.CreateCaptureObjectsIncrementProgress
        Me.prgSynch.Value += 1
    End Sub

    Private Sub _batchMappingSetup_CreateCaptureObjectsStartBatchFields(ByVal nCount As Integer) Handles _batchMappingSetup.CreateCaptureObjectsStartBatchFields
        ' Each phase restarts the bar at 0 with its own Maximum. With 5 folder classes, index 3
        ' shows 3 of 5.
        Me.prgSynch.Value = 0
        Me.prgSynch.Maximum = nCount
        Me.lblSynchStat.Text = lng.Batch_Fields____
    End Sub

    Private Sub _batchMappingSetup_CreateCaptureObjectsStartDocumentClasses(ByVal nDocClassCount As Integer) Handles _batchMappingSetup.CreateCaptureObjectsStartDocumentClasses
        Me.prgSynch.Value = 0
        Me.prgSynch.Maximum = nDocClassCount
        Me.lblSynchStat.Text = lng.Document_classes____
    End Sub

    Private Sub _batchMappingSetup_CreateCaptureObjectsStartFolderClasses(ByVal nCount As Integer) Handles _batchMappingSetup.CreateCaptureObjectsStartFolderClasses
        Me.prgSynch.Value = 0
        Me.prgSynch.Maximum = nCount
        Me.lblSynchStat.Text = lng.Folder_classes____
    End Sub

    Private Sub _batchMappingSetup_CreateCaptureObjectsStartFormTypes(ByVal count As Integer) Handles _batchMappingSetup.CreateCaptureObjectsStartFormTypes
        Me.prgSynch.Value = 0
        Me.prgSynch.Maximum = count
        Me.lblSynchStat.Text = lng.Form_types_and_index_fields____
    End Sub

    Private Sub _batchMappingSetup_LoadingDocumentClasses(ByVal docClassName As String, ByVal index As Integer, ByVal docClassCount As Integer) Handles _batchMappingSetup.LoadingDocumentClasses
        _frmProgress.UpdateStatus(String.Format(lng.Loading_document_class, docClassName), index, docClassCount)
    End Sub

#End Region

    Private Sub Tree_Classes_ToolTipCell(sender As Object, e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ToolTipCellEvent) Handles Tree_Classes.ToolTipCell
        Select Case e.column
            Case 0 'Classification tree
                Dim classTag As String = Me.Tree_Classes.ItemDataString(e.itemIndex)
                ' Only column 0 rows tagged "invalid" get a tooltip; every other cell gets empty
                ' text.
                If classTag = "invalid" Then
                    e.text = lng.invalid_classification_Result
                Else
                    e.text = ""
                End If
            Case Else
                e.text = ""
        End Select
    End Sub
    ''' <summary>
    ''' Set icons for treegrid, here in this class to avoid resource loss!
    ''' </summary>
    Private Sub SetCellPictureIDispatch(tree As Kofax.Memphis.TreeGrid.AxMpsTreeGrid, nColumn As Integer, index As Integer, oIcon As Object)
        ' A column index outside the grid is ignored.
        If nColumn < tree.Columns Then
            If oIcon Is Nothing Then
                tree.CellPictureIDispatch(index, nColumn) = Nothing
            Else
                tree.CellPictureIDispatch(index, nColumn) = oIcon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set icons for treegrid, here in this class to avoid resource loss!
    ''' </summary>
    Private Sub SetItemPictureIDispatch(tree As Kofax.Memphis.TreeGrid.AxMpsTreeGrid, index As Integer, oIcon As Object)
        If oIcon Is Nothing Then
            tree.ItemPictureIDispatch(index) = Nothing
        Else
            tree.ItemPictureIDispatch(index) = oIcon
        End If
    End Sub

End Class
