' Builds and edits the classes step of the form: the classification project's classes are shown in
' Tree_Classes and the batch class's document classes and form types in Tree_DocClasses, and the
' user creates, renames and assigns them. ShowProject fills Tree_Classes from
' BatchMappingSetup.Project, with row 0 as the project root and each class followed by its
' subclasses one level deeper. Selections in Tree_Classes drive the creation of DocClassData and
' form types in BatchMappingSetup. Column 1 of Tree_Classes holds a form type name, which the
' highlighting, unassign and rename code all read. SyncProjectWithBatchClass copies verification
' settings into field mappings, and SyncProject pushes the mapping out to the batch class.
Imports Kofax.CaptureSS.Administration
Imports Kofax.DocumentClassifier.SharedResources
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Cascade.Project
Imports Kofax.Mailroom.Common
Imports Kofax.Capture.Mailroom.Common

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region "Internal Methods"

    ''' <summary>
    ''' Walks every doc class, form type and result mapping in BatchMappingSetup, and then every
    ''' folder class, looking up the matching project class or folder. It sets Verify on each mapped
    ''' field whose verification mode is neither none nor unknown. It only ever sets Verify to True,
    ''' so a mapping already marked stays marked even if its field's mode is none.
    ''' </summary>
    Private Sub SyncProjectWithBatchClass()

        Dim itemClassName As String
        Dim prj As CscProject
        Dim cls As CscClass
        Dim fld As CscFieldDef
        Dim fldName As String
        Dim fieldMapping As ACFieldMapping
        Dim docData As DocClassData
        Dim formData As FormTypeData
        Dim rm As ACResultMapping

        prj = BatchMappingSetup.Project

        ' iterate over DocClasses
        For i = 0 To BatchMappingSetup.GetDocClassDataCount() - 1
            docData = BatchMappingSetup.GetDocClassData(i)
            ' iterate over formTypes
            For j = 0 To docData.GetFormTypeDataCount() - 1
                formData = docData.GetFormTypeData(j)
                ' iterate over resultMappings items
                For Each rmKvp As KeyValuePair(Of String, ACResultMapping) In formData.ResultMappings
                    rm = rmKvp.Value
                    itemClassName = rm.ExtractionClass
                    ' The class is looked up by the result mapping's extraction class name; a name
                    ' with no class in the project gives Nothing, and that mapping is skipped.
                    cls = prj.ClassByName(itemClassName)
                    If cls IsNot Nothing Then

                        ' iterate over all fields in the class
                        For k = 0 To cls.Fields.Count - 1
                            fld = cls.Fields.Item(k)
                            fldName = fld.Name
                            ' A field with no mapping under its name gives Nothing and is left
                            ' alone, so only fields that appear both in the class and in the
                            ' result mapping are touched.
                            fieldMapping = rm.FieldMapping(fldName)
                            If fieldMapping IsNot Nothing Then
                                ' For example, a field with mode csVrMethodNone leaves its
                                ' mapping's Verify as it was, while any other known mode sets it
                                ' to True.
                                If fld.VerificationMode <> CscVerificationMode.csVrMethodNone AndAlso _
                                        fld.VerificationMode <> CscVerificationMode.csVrMethodUnknown Then
                                    fieldMapping.Verify = True
                                End If
                            End If
                        Next ' class fields
                    End If
                Next ' ResultMapping items
            Next ' formTypes
        Next 'DocClasses

        'iterate over Folders

        For i = 0 To BatchMappingSetup.GetFolderClassDataCount() - 1
            Dim folderData As FolderClassData = BatchMappingSetup.GetFolderClassData(i)
            If folderData.FolderMapping IsNot Nothing Then
                ' The project folder is found by the mapping's assigned folder level, not by name;
                ' if there is no folder at that level, the folder class is skipped.
                Dim targetFolderCls = prj.FolderByLevel(folderData.FolderMapping.AssignedFolderLevel)
                If targetFolderCls IsNot Nothing Then
                    For Each folderField As CscFolderFieldDef In targetFolderCls.FolderFields
                        fldName = folderField.Name
                        Dim fldMapping = folderData.FolderMapping.FieldMapping(fldName)
                        If fldMapping IsNot Nothing Then
                            If folderField.VerificationMode <> CscVerificationMode.csVrMethodNone AndAlso _
                                            folderField.VerificationMode <> CscVerificationMode.csVrMethodUnknown Then
                                fldMapping.Verify = True
                            End If
                        End If
                    Next
                End If
            End If
        Next

    End Sub

#End Region 'Internal Methods

#Region "Private Methods"

    ''' Show project
    Private Sub ShowProject()

        'init
        Tree_Classes.Clear()
        ' The tree is cleared before this check, so with no project Tree_Classes stays empty and
        ' only the tab selection below runs.
        If BatchMappingSetup.Project IsNot Nothing Then

            'init
            _classCount = 0

            '.. message
            _frmProgress.UpdateMainStatus(My.Resources.frmMain2_lng.Loading_Classification_Project____)

            '.. add project
            Dim itemIndex As Integer = Tree_Classes.AddItem(My.Resources.frmMain2_lng.Project)
            Tree_Classes.ItemPicture(itemIndex) = picProj.Image

            '.. add sub classes 
            InsertSubClasses(BatchMappingSetup.Project.BaseClasses, 1)

            Tree_Classes.ColumnMinWidth(0) = Tree_Classes.ColumnMinWidth(0)
            ' The scroll extent is both column widths plus a 200 margin; for example, widths of
            ' 150 and 100 give 450.
            Tree_Classes.HorizontalExtent = Tree_Classes.ColumnWidth(0) + Tree_Classes.ColumnWidth(1) + 200

            'update buttons
            UpdateTools(eSteps.esClasses)
            ' The folder tabs and step labels follow FolderingEnabled. lblStep3a is its opposite,
            ' shown only when foldering is off.
            Dim bFoldEnabled As Boolean = Me.BatchMappingSetup.Project.FolderingEnabled
            Me.UltraTabControl1.Tabs("Folder").Visible = bFoldEnabled
            Me.UltraTabControl1.Tabs("Folder Fields").Visible = bFoldEnabled
            Me.lblStep3.Visible = bFoldEnabled
            Me.lblStep4.Visible = bFoldEnabled
            Me.lblStep5.Visible = bFoldEnabled
            Me.lblStep3a.Visible = Not bFoldEnabled

            ' Fix module CaptureSync don't detected OL status in project when is enabled
            If BatchMappingSetup.BatchMapping.CSS_AllowOnlineLearning Then
                If (BatchMappingSetup.Project.OLEnabled) Then
                    BatchMappingSetup.BatchMapping.CSS_AllowOnlineLearning = False
                Else
                    ' ask user
                    If MessageBox.Show(String.Format(My.Resources.frmMain2_lng.CSS_AllowOnlineLearning_OLEnabled, MailroomServerSetup.OemSyncTool.ProductNameProjectBuilder), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Else
                        BatchMappingSetup.BatchMapping.CSS_AllowOnlineLearning = False
                    End If
                End If
            End If

        End If

        ' The Classes tab is selected whether or not a project was loaded.
        UltraTabControl1.Tabs("Classes").Selected = True

    End Sub

    ''' Insert sub classes
    Private Sub InsertSubClasses(ByVal subClasses As Kofax.Cascade.Project.CscClasses, ByVal level As Integer)

        'init
        Dim cls As Kofax.Cascade.Project.CscClass
        ' Adds the classes depth first: each class row is followed directly by the rows of its
        ' subclasses, one level deeper. The recursion stops at a class whose SubClasses count is
        ' 0, because the loop from 1 to 0 does not run.
        Dim itemIndex As Integer

        '.. iterate classes
        For i As Integer = 1 To subClasses.Count

            '.. get class
            cls = subClasses.ItemByIndex(i)

            '.. update progress
            _frmProgress.UpdateStatus(String.Format(My.Resources.frmMain2_lng.Loading_class, cls.Name), _classCount, BatchMappingSetup.Project.ClassCount)

            '.. insert class
            _classCount += 1
            itemIndex = Tree_Classes.AddItem(cls.Name)
            Tree_Classes.ItemLevel(itemIndex) = level

            ' A class without a valid classification result is tagged with the item data string
            ' "invalid" and given its own picture; every other class gets picNo.
            If Not cls.ValidClassificationResult Then
                Tree_Classes.ItemDataString(itemIndex) = "invalid"
                Tree_Classes.ItemPicture(itemIndex) = picInvalid.Image
            Else
                Tree_Classes.ItemPicture(itemIndex) = picNo.Image
            End If

            '.. insert sub classes (recursive)
            InsertSubClasses(cls.SubClasses, level + 1)

        Next i

    End Sub

    ''' Synchronize project with batch class
    ''' All sync steps are done.
    Private Function SyncProject() As Boolean

        ' The current status text is saved here so that Finally can restore it on every exit path,
        ' including the early False and an exception.
        Dim statusbarText As String = ""
        Try

            Me.Cursor = Cursors.WaitCursor

            statusbarText = UltraStatusBar2.Panels(0).Text
            UltraStatusBar2.Panels(0).Text = String.Format(My.Resources.frmMain2_lng.Synchronizing, MailroomServerSetup.CaptureAppTitle)
            UltraStatusBar2.Panels(0).ToolTipText = ""
            UltraStatusBar2.Panels(1).Visible = False
            prgSynch.Visible = True : Me.Refresh()

            ' A batch class GUID that is not unique is reset before the capture objects are
            ' created and synchronized.
            If BatchMappingSetup.IsBatchClassGuidUnique() = False Then
                BatchMappingSetup.BatchMapping.ResetGuid()
            End If

            ' If CreateAscentObjects fails, Synchronize is not called; the status bar and cursor
            ' are still restored by Finally.
            If Not BatchMappingSetup.CreateAscentObjects Then
                Return False
            End If

            BatchMappingSetup.BatchMapping.Synchronize()


            Return True

        Catch ex As Exception
            ' Every exception is shown and becomes a False result.
            MessageBox.Show(ex.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        Finally

            UltraStatusBar2.Panels(0).Text = statusbarText
            ' After a sync the tooltip shows the restored status text, replacing the empty tooltip
            ' set during the sync.
            UltraStatusBar2.Panels(0).ToolTipText = UltraStatusBar2.Panels(0).Text
            UltraStatusBar2.Panels(1).Visible = True

            Me.Cursor = Cursors.Default

        End Try

    End Function

    ''' Document class treegrid selection has changed
    Private Sub Tree_DocClasses_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tree_DocClasses.SelectionChanged

        'update buttons
        UpdateTools(eSteps.esClasses)
        ' UpdateTools has already run, so with no selection (ListIndex below 0) only the tool
        ' states change and the highlighting stays as it was.
        Dim selIndex As Integer = Tree_DocClasses.ListIndex
        If selIndex < 0 Then
            Return
        End If

        'init
        If Tree_DocClasses.ItemLevel(selIndex) = 1 Then   ' Formtype is selected

            ' For a form type row, the doc class name comes from the parent row, and the form type
            ' is looked up inside that doc class; its name alone then drives the highlighting.
            Dim docClassName As String = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(selIndex), 0)
            Dim formTypeData As FormTypeData = BatchMappingSetup.GetDocClassData(docClassName).GetFormTypeData(Tree_DocClasses.CellText(selIndex, 0))
            HighlightClasses(formTypeData.Name)

        Else ' docclass is selected

            'highlight related classes
            Dim docClassData As DocClassData = BatchMappingSetup.GetDocClassData(Tree_DocClasses.CellText(selIndex, 0))
            ' For a doc class row, every Tree_Classes row assigned to any of its form types is
            ' highlighted.
            HighlightClasses(docClassData)

        End If

    End Sub

    ''' Highlight classes
    Private Sub HighlightClasses(ByVal docClassData As DocClassData)

        Dim formTypeName As String
        ' RGB packs red + green*256 + blue*65536, so this yellow is 255 + 65280 + 8388608 =
        ' 8454143.
        Dim rgbYellow = RGB(255, 255, 128)
        Dim rgbWhite = RGB(255, 255, 255)

        ' Starts at row 1 to skip the project root. Every other row is set either yellow or white,
        ' so the previous highlight is cleared in the same pass.
        For i As Integer = 1 To Tree_Classes.ListCount - 1

            formTypeName = Tree_Classes.CellText(i, 1)
            If docClassData.FormTypeDataExists(formTypeName) Then
                Tree_Classes.CellBackColor(i, 0) = rgbYellow
                Tree_Classes.CellBackColor(i, 1) = rgbYellow
            Else
                Tree_Classes.CellBackColor(i, 0) = rgbWhite
                Tree_Classes.CellBackColor(i, 1) = rgbWhite
            End If

        Next i

    End Sub

    ''' Highlight classes
    Private Sub HighlightClasses(ByVal sFormTypeName As String)

        Dim rgbYellow = RGB(255, 255, 128)
        Dim rgbWhite = RGB(255, 255, 255)

        For i As Integer = 1 To Tree_Classes.ListCount - 1

            ' Only rows whose column 1 equals the given form type name are highlighted; all other
            ' rows turn white.
            If Tree_Classes.CellText(i, 1) = sFormTypeName Then
                Tree_Classes.CellBackColor(i, 0) = rgbYellow
                Tree_Classes.CellBackColor(i, 1) = rgbYellow
            Else
                Tree_Classes.CellBackColor(i, 0) = rgbWhite
                Tree_Classes.CellBackColor(i, 1) = rgbWhite
            End If

        Next i
    End Sub

    ''' Document class treegrid item was clicked
    Private Sub Tree_DocClasses_ItemClick(ByVal sender As System.Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickEvent) Handles Tree_DocClasses.ItemClick

        'pre-cond
        If Not ((e.areaType = Kofax.Memphis.TreeGrid.AreaTypeConstants.mpsAreaItemText Or e.areaType = Kofax.Memphis.TreeGrid.AreaTypeConstants.mpsAreaItemTextCell) And e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsRight) Then
            ' Only a right click on an item's text goes on to the context menu; every other click
            ' is ignored.
            Return
        End If

        'init
        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then   ' Formtype is selected

            Dim formTypeName As String = Tree_DocClasses.CellText(e.index, 0)
            Dim docClassName As String = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(e.index), 0)

            ' Delete and Rename are disabled for an item that ExistsInCapture and enabled
            ' otherwise; both branches then show the same popup.
            If BatchMappingSetup.GetDocClassData(docClassName).GetFormTypeData(formTypeName).ExistsInCapture Then
                utmMain.Tools("Delete").SharedProps.Enabled = False
                utmMain.Tools("Rename").SharedProps.Enabled = False
            Else
                utmMain.Tools("Delete").SharedProps.Enabled = True
                utmMain.Tools("Rename").SharedProps.Enabled = True
            End If

            'show popup menu
            utmMain.ShowPopup("pmACBatchClass")

        Else ' docclass is selected

            If BatchMappingSetup.GetDocClassData(Tree_DocClasses.CellText(e.index, 0)).ExistsInCapture Then
                utmMain.Tools("Delete").SharedProps.Enabled = False
                utmMain.Tools("Rename").SharedProps.Enabled = False
            Else
                utmMain.Tools("Delete").SharedProps.Enabled = True
                utmMain.Tools("Rename").SharedProps.Enabled = True
            End If

            'show popup menu
            utmMain.ShowPopup("pmACBatchClass")

        End If
    End Sub

    ''' Classes treegrid item was clicked
    Private Sub Tree_Classes_ItemClick(ByVal sender As System.Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickEvent) Handles Tree_Classes.ItemClick

        'pre-cond
        If Not ((e.areaType = Kofax.Memphis.TreeGrid.AreaTypeConstants.mpsAreaItemTextCell Or e.areaType = Kofax.Memphis.TreeGrid.AreaTypeConstants.mpsAreaItemText) And e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsRight) Then
            ' Only a right click on item text opens a menu. Row level 0 is the project root and
            ' gets the project menu; every class row gets the class menu.
            Return
        End If

        'show popup menu
        If Tree_Classes.ItemLevel(e.index) = 0 Then
            utmMain.ShowPopup("pmCscProject")
            Return
        End If
        utmMain.ShowPopup("pmCscClass")

    End Sub

    ''' Caret change (row selection change)
    Private Sub Tree_Classes_CaretChange(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_CaretChangeEvent) Handles Tree_Classes.CaretChange

        'root
        If e.index = 0 Then
            ' The project root is not a class, so the assign, create and unassign tools are all
            ' turned off when it is selected.
            utmMain.Tools("AssignSelectedClasses").SharedProps.Enabled = False
            btnAssignClasses.Enabled = False
            btnCreateFormType.Enabled = False
            utmMain.Tools("UnassignFormType").SharedProps.Enabled = False
            btnCreateDocClass.Enabled = False
            Return
        End If

        'other items
        If Tree_DocClasses.ListCount > 0 Then
            utmMain.Tools("AssignSelectedClasses").SharedProps.Enabled = True
            btnAssignClasses.Enabled = True
            btnCreateFormType.Enabled = True
        End If
        ' Unassign is enabled only when column 1 holds a form type name: "FT_Invoice" has length
        ' 10 and gives True, while an empty cell gives 0 and False.
        utmMain.Tools("UnassignFormType").SharedProps.Enabled = CBool(Len(Tree_Classes.CellText(e.index, 1)))

        'update buttons
        btnCreateDocClass.Enabled = True

    End Sub

    ''' Document class treegrid item was clicked again
    Private Sub Tree_DocClasses_ItemClickAgain(ByVal sender As System.Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickAgainEvent) Handles Tree_DocClasses.ItemClickAgain

        'pre-cond
        If Not (e.colNum = 0 And e.button = Kofax.Memphis.TreeGrid.ButtonConstants.mpsLeft) Then
            ' In-place editing starts only on a repeated left click in column 0.
            Return
        End If

        If Tree_DocClasses.ItemLevel(e.index) = 0 Then ' docclass is selected

            ' Doc classes and form types that already ExistsInCapture cannot be renamed here.
            If Not BatchMappingSetup.GetDocClassData(Tree_DocClasses.CellText(e.index, 0)).ExistsInCapture Then
                Tree_DocClasses.StartEdit(e.index, e.colNum)
            End If

        Else

            Dim formTypeName As String = Tree_DocClasses.CellText(e.index, 0)
            Dim docClassName As String = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(e.index), 0)

            If Not BatchMappingSetup.GetDocClassData(docClassName).GetFormTypeData(formTypeName).ExistsInCapture Then
                Tree_DocClasses.StartEdit(e.index, e.colNum)
            End If

        End If

    End Sub

    ''' Document classtreegrid after edit event.
    ''' Actualize document class name to DocClassData and batch Class.
    Private Sub Tree_DocClasses_AfterEdit(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_AfterEditEvent) Handles Tree_DocClasses.AfterEdit

        'init
        Dim newName As String = e.newString.Trim
        ' The trimmed name is written back to the event, so the stored text never keeps leading or
        ' trailing spaces.
        e.newString = newName

        ' An unchanged name ends the edit without any checks; for example, "  Invoice " trims to
        ' "Invoice" and matches a cell that already says "Invoice".
        If Tree_DocClasses.CellText(e.index, e.colNum) = newName Then
            Exit Sub
        End If

        ' A name that is empty after trimming cancels the edit, with a message chosen by the row's
        ' level: 0 for a doc class, 1 for a form type.
        If Len(newName) = 0 Then
            e.cancel = True
            If Tree_DocClasses.ItemLevel(e.index) = 0 Then
                MessageBox.Show(My.Resources.frmMain2_lng.MsgInfo_NoEmptyDocClassNameAllowed, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Resources.frmMain2_lng.MsgInfo_NoEmptyFormTypeNameAllowed, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        End If

        'init
        If Tree_DocClasses.ItemLevel(e.index) = 1 Then   ' Formtype is selected

            '---------------------------------------------------------------------
            'The Form type (DC result) name field size is
            'now restored to 32 because the label is not more connected
            'with the document type (the label is no longer used)
            '---------------------------------------------------------------------
            If (newName.Length > 32) Then
                ' For example, a 33-character form type name is rejected and the edit cancelled.
                MessageBox.Show(My.Resources.frmMain2_lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                e.cancel = True
                Exit Sub
            End If

            Dim formTypeName As String = Tree_DocClasses.CellText(e.index, 0)
            Dim docClassName As String = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(e.index), 0)
            Dim bNewNameOK As Boolean = False

            ' A name for which FormTypeExistsOverall returns True is rejected before the tree
            ' itself is searched.
            If FormTypeExistsOverall(newName) Then
                MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                e.cancel = True
                Exit Sub
            Else

                ' The first exact match in column 0 is rejected if it is a form type row. If it is
                ' a doc class row, one more search starts after it, and a second match that is a
                ' form type is rejected. For example, a doc class named "Invoice" does not block a
                ' form type named "Invoice" when there is no second match.
                If Tree_DocClasses.FindStringExact(0, 0, newName) > -1 Then
                    Dim newFormTypeTreeGridItem As Integer = Tree_DocClasses.FindStringExact(0, 0, newName)
                    If Tree_DocClasses.ItemLevel(newFormTypeTreeGridItem) = 1 Then
                        MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                        e.cancel = True
                        Exit Sub
                    Else
                        newFormTypeTreeGridItem = Tree_DocClasses.FindStringExact(newFormTypeTreeGridItem + 1, 0, newName)
                        If newFormTypeTreeGridItem > -1 Then
                            If Tree_DocClasses.ItemLevel(newFormTypeTreeGridItem) = 1 Then
                                MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                                e.cancel = True
                                Exit Sub
                            End If
                        Else
                            bNewNameOK = True
                        End If
                    End If
                Else
                    bNewNameOK = True
                End If

                If bNewNameOK Then
                    ' The form type is renamed inside its parent doc class's data, which is found
                    ' by the parent row's name.
                    BatchMappingSetup.GetDocClassData(docClassName).RenameFormTypeData(formTypeName, newName)
                End If

                ' Every class row assigned to the old form type name is given the new name, so
                ' column 1 keeps matching the data; the loop skips root row 0.
                For i As Integer = 1 To Tree_Classes.ListCount - 1
                    If Tree_Classes.CellText(i, 1) = formTypeName Then
                        Tree_Classes.CellText(i, 1) = newName
                    End If
                Next

                ' Leaving here keeps the doc class checks below from running for form types.
                Exit Sub

            End If

        End If

        'new Name for docClass
        If newName.Length > 32 Then
            ' Doc class names have the same 32-character limit as form types.
            MessageBox.Show(My.Resources.frmMain2_lng.Name_too_long, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            e.cancel = True
            Exit Sub
        End If

        ' Names already used by a document class of the current batch class are rejected.
        If Not CheckDocClassName(newName) Then
            MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            e.cancel = True
            Exit Sub
        End If

        ' Only the first exact match is checked: it blocks the rename only if it is a doc class
        ' row.
        If Tree_DocClasses.FindStringExact(0, 0, newName) > -1 Then
            Dim newDocClassTreeGridItem As Integer = Tree_DocClasses.FindStringExact(0, 0, newName)
            If Tree_DocClasses.ItemLevel(newDocClassTreeGridItem) = 0 Then
                MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                e.cancel = True
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        'rename docclass


        'get old docClassData
        Dim sOldName As String = Tree_DocClasses.CellText(e.index, e.colNum)

        'create new docClassData
        Dim sameKeyData As DocClassData = BatchMappingSetup.GetDocClassData(newName)
        ' A name that DocClassExistsOverall reports, or one that already has DocClassData, is
        ' rejected. The exception is a change of case only: renaming "invoice" to "Invoice"
        ' compares equal after ToLower, so it is allowed.
        If DocClassExistsOverall(newName) = True OrElse (sameKeyData IsNot Nothing AndAlso newName.ToLower <> sOldName.ToLower) Then
            Me.Cursor = Cursors.Default
            MessageBox.Show(My.Resources.frmMain2_lng.Enter_unique_name, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            e.cancel = True
            Exit Sub
        End If

        ' The name is changed on the existing data, which is then removed under the old name and
        ' added again so it is found by the new one. Its result mappings and field mappings go
        ' with it.
        Dim newDocClassData As DocClassData = BatchMappingSetup.GetDocClassData(sOldName)
        ' The field mapping is kept from before the remove and add. Its entries and ClsResultField
        ' are then copied into whatever FieldMapping the data has after it is added again.
        Dim oldFieldMapping As ACDocClassFieldMapping = newDocClassData.FieldMapping
        newDocClassData.Name = newName
        For Each resultMapping As ACResultMapping In BatchMappingSetup.BatchMapping.ResultMappings.Values
            ' Result mappings are matched by exact old name and moved to the new name.
            If resultMapping.DocumentClassName = sOldName Then resultMapping.DocumentClassName = newName
        Next
        ' The field mapping entry is keyed by the lowercased name; for example, renaming "Invoice"
        ' removes the key "invoice".
        BatchMappingSetup.BatchMapping.FieldMappings.Remove(sOldName.ToLower)

        'remove old DocClass and add the new docClass
        BatchMappingSetup.RemoveDocClassData(sOldName)
        BatchMappingSetup.AddDocClassData(newDocClassData)
        For Each fieldMapping As KeyValuePair(Of String, ACFieldMapping) In oldFieldMapping.FieldMappings
            newDocClassData.FieldMapping.FieldMappings.Add(fieldMapping.Key, fieldMapping.Value)
        Next
        newDocClassData.FieldMapping.ClsResultField = oldFieldMapping.ClsResultField

        Me.Cursor = Cursors.Default

    End Sub

    ''' Document classtreegrid postedit event.
    ''' Uniform first columnwidth.
    Private Sub Tree_DocClasses_PostEdit(ByVal sender As Object, ByVal e As Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_PostEditEvent) Handles Tree_DocClasses.PostEdit

        ' resize the first column to fit
        ' minimum width is column width of column heading

        'init
        Tree_DocClasses.MakeColumnOptimal(0)

    End Sub

    ''' Check document class name.
    ''' Document class name must be uniquely represented in current batch class.
    Private Function CheckDocClassName(ByVal docClassName As String) As Boolean

        'init
        Dim docClasses As IDocumentClasses = BatchMappingSetup.BatchClassDocumentClasses()

        '.. iterate docClasses
        For i As Integer = 1 To docClasses.Count
            ' Compares names exactly against the batch class's document classes, 1-based, and
            ' stops at the first match; an empty collection means every name is unique.
            If docClasses.Item(i).Name = docClassName Then
                Return False
            End If
        Next i

        'name is unique
        Return True

    End Function

    ''' Button create document class was clicked
    ''' For each selected class, a docClass and
    ''' a formtype is generated and the class is assigned.
    ''' If the selected class has subclasses the User is asked
    ''' to create also the equivalent docClasses/formTypes.
    ''' All docClasses are created with subclasses too.
    ''' A new formType is always created in a docClass.
    Private Sub btnCreateDocClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDocClass.Click

        ' Each selected class row (from 1, which skips the root) becomes a doc class with a unique
        ' name and a form type "FT_" plus that name, and the class is assigned to the form type.
        ' For example, row "Invoice" may give doc class "Invoice" and form type "FT_Invoice".
        Dim bDocClassCreated As Boolean = False

        Me.Cursor = Cursors.WaitCursor

        '.. iterate projectClasses
        For i As Integer = 1 To Tree_Classes.ListCount - 1

            If Tree_Classes.Selected(i) Then
                Dim className As String = Tree_Classes.CellText(i, 0)
                className = GetNextValidDocClassName(className)
                '.. create
                CreateDocClass(className)
                '.. create formtype
                Dim formTypeName As String = "FT_" + className
                formTypeName = GetNextValidFormTypeName(formTypeName)
                CreateFormType(formTypeName, className)

                bDocClassCreated = True

                '.. assign class
                AssignClassToFormType(i, formTypeName)

                ' class with subclasses, confirm for create docclass/formtype for each subclass
                If Not (Tree_Classes.DependentCount(i, 1) <= 0) Then

                    Select Case MessageBox.Show(String.Format(My.Resources.frmMain2_lng.Class_has_subclasses__Create_DC___FT_, Tree_Classes.CellText(i, 0)), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case System.Windows.Forms.DialogResult.Yes

                            If Tree_Classes.DependentCount(i, 1) <> 0 Then
                                For j As Integer = Tree_Classes.FirstDependent(i) To Tree_Classes.LastDependent(i)
                                    '.. create
                                    className = Tree_Classes.CellText(j, 0)
                                    className = GetNextValidDocClassName(className)
                                    CreateDocClass(className)
                                    '.. create formtype
                                    formTypeName = "FT_" + Tree_Classes.CellText(j, 0)
                                    formTypeName = GetNextValidFormTypeName(formTypeName)
                                    CreateFormType(formTypeName, className)

                                    '.. assign class
                                    AssignClassToFormType(j, formTypeName)

                                Next j
                                ' The dependent rows are done, so the outer loop goes on after them.
                                i = Tree_Classes.LastDependent(i)

                            End If

                    End Select
                End If
            End If
        Next i

        'try to set focus to new docClass
        If bDocClassCreated Then

            Tree_DocClasses.MakeColumnOptimal(0)

            UpdateTools(eSteps.esClasses)
        End If

        'selected classesClasses
        If Tree_DocClasses.ListCount > 0 Then
            ' The last doc class row is selected, and the selection handler is called directly so
            ' that the highlighting in Tree_Classes is refreshed; it does not read its event
            ' argument, so Nothing is passed.
            Tree_DocClasses.ListIndex = Tree_DocClasses.ListCount - 1
            Tree_DocClasses.Selected(Tree_DocClasses.ListCount - 1) = True
            Tree_DocClasses_SelectionChanged(Tree_DocClasses, Nothing)
        End If


        Me.Cursor = Cursors.Default
    End Sub

    ''' Button assign classes was clicked
    ''' Class to docClass or formType relation is updated.
    Private Sub btnAssignClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignClasses.Click

        ' With a form type selected, the selected classes go to that form type. A doc class with
        ' no form types gets new ones through the create form type handler; any other doc class
        ' receives the classes directly.
        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then
            AssignClassesToFormType(-1)
            Return
        End If

        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 0 And Tree_DocClasses.DependentCount(Tree_DocClasses.ListIndex, 0) = 0 Then

            btnCreateFormType_Click(btnCreateFormType, New EventArgs)

        Else

            AssignClassesToDocClass()

        End If

    End Sub

    ''' Button create form type was clicked.
    ''' The new formtype is created under the currently selected
    ''' DocClass. If a Formtype is selected the formType
    ''' is created under the parent DocClass.
    ''' The selected classes (classesClasses) are assigned 
    ''' to the newly created form type.
    Private Sub btnCreateFormType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateFormType.Click

        'init
        Dim docClassName As String
        ' New form types go under the selected doc class, or under the parent doc class when a
        ' form type row is selected.
        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then
            docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(Tree_DocClasses.ListIndex), 0)
        Else
            docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)
        End If
        Me.Cursor = Cursors.WaitCursor

        'process each class
        Dim bFormTypeCreated As Boolean = False

        For i As Integer = 1 To Tree_Classes.ListCount - 1

            If Tree_Classes.Selected(i) Then
                'click class again
                Dim formTypeName As String = "FT_" + Tree_Classes.CellText(i, 0)
                formTypeName = GetNextValidFormTypeName(formTypeName)
                ' A failure on a selected class's form type shows the message and stops. Form
                ' types already created in earlier passes are kept.
                Try
                    CreateFormType(formTypeName, docClassName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End Try
                bFormTypeCreated = True

                AssignClassToFormType(i, formTypeName)

                If Not (Tree_Classes.DependentCount(i, 1) <= 0) Then

                    Select Case MessageBox.Show(String.Format(My.Resources.frmMain2_lng.Class_has_subclasses__Create_FT_, Tree_Classes.CellText(i, 0)), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case System.Windows.Forms.DialogResult.Yes

                            If Tree_Classes.DependentCount(i, 1) <> 0 Then
                                Dim j As Integer
                                For j = Tree_Classes.FirstDependent(i) To Tree_Classes.LastDependent(i)
                                    'click class again
                                    formTypeName = "FT_" + Tree_Classes.CellText(j, 0)
                                    formTypeName = GetNextValidFormTypeName(formTypeName)
                                    '.. create
                                    CreateFormType(formTypeName, docClassName)
                                    '.. assign class
                                    AssignClassToFormType(j, formTypeName)

                                Next j
                                ' After the inner loop, j is one past LastDependent, so i becomes
                                ' LastDependent and the outer Next continues after the dependents.
                                ' For example, dependents 4 to 6 leave j at 7, i at 6, and the
                                ' next row checked is 7.
                                i = j - 1

                            End If

                    End Select
                End If


            End If
        Next i

        If bFormTypeCreated Then

            Tree_DocClasses.MakeColumnOptimal(0)

            UpdateTools(eSteps.esClasses)
        End If

        'selected classesClasses
        If Tree_DocClasses.ListCount > 0 Then
            Tree_DocClasses.ListIndex = Tree_DocClasses.ListIndex
            Tree_DocClasses.Selected(Tree_DocClasses.ListIndex) = True
            ' The selection handler is called directly so the highlighting reflects the new
            ' assignments.
            Tree_DocClasses_SelectionChanged(Tree_DocClasses, Nothing)
        End If


        Me.Cursor = Cursors.Default
    End Sub

    ''' Create document class
    Private Sub CreateDocClass(ByVal docClassName As String)

        'init
        Dim docClassData As New DocClassData(False, docClassName, BatchMappingSetup)
        ' The new doc class row is added to the tree and its DocClassData to BatchMappingSetup.
        ' SyncNeeded marks that the batch class must be synchronized again.
        Dim index As Integer = Tree_DocClasses.AddItem(docClassName)

        Tree_DocClasses.ItemPicture(index) = picNewDocClass.Image
        BatchMappingSetup.AddDocClassData(docClassData)
        BatchMappingSetup.SyncNeeded = True

    End Sub

    ''' Create unassigned formtype
    Private Sub CreateUnAssignedFormType()

        'init
        Dim docClassName As String
        ' Creates a form type named from the NewFormType resource, under the selected doc class or
        ' under the parent of a selected form type; no class is assigned to it.
        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then
            docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(Tree_DocClasses.ListIndex), 0)
            CreateFormType(My.Resources.frmMain2_lng.NewFormType, docClassName)
        Else
            docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)
            CreateFormType(My.Resources.frmMain2_lng.NewFormType, docClassName)
        End If

        BatchMappingSetup.SyncNeeded = True
        UpdateTools(eSteps.esClasses)

    End Sub

#End Region 'Private Methods

End Class
