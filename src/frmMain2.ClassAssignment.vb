' Keeps the mapping between extraction classes, shown in Tree_Classes, and capture form types,
' shown in Tree_DocClasses, where document classes sit at level 0 with their form types at level 1
' below them. Assigning runs from a chosen form type through every selected Tree_Classes row: the
' mapping is recorded in BatchMappingSetup, then the row's second column, icons and colour are
' updated, and the row's dependents are included if the user agrees. Unassigning follows the same
' walk but removes mappings and resets rows. UpdateAllData rebuilds Tree_DocClasses from
' BatchMappingSetup and marks the classes that already have a mapping. Every change sets
' BatchMappingSetup.SyncNeeded, and the file also builds unique names, saves window geometry to
' the registry, sets up the grids and localizes the tabs and menus.
Imports Infragistics.Win.UltraWinToolbars
Imports Kofax.Memphis.TreeGrid
Imports Kofax.Transformation.Shared.Registry
Imports Kofax.Shared
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Capture.Backend
Imports Kofax.OEM

Imports Kofax.Capture.BatchDef
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Transformation.Shared

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the name unchanged when it is free. Otherwise it asks
    ''' BatchMappingSetup.GetObjectNameWithMaxLength32 for numbered variants, starting at 1 and
    ''' counting up, until a candidate clashes neither with a form type in the shared admin
    ''' application nor with an exact entry in Tree_DocClasses.
    ''' </summary>
    Private Function GetNextValidFormTypeName(ByVal formTypeName As String) As String

        Dim idx As Integer = 1

        ' For a 40-character name, the first 32 characters are kept and trailing spaces are then
        ' trimmed, so the result can be shorter than 32.
        If formTypeName.Length > 32 Then
            formTypeName = formTypeName.Substring(0, 32).Trim
        End If

        ' Tree_DocClasses holds document class names as well as form type names, so this check
        ' also stops a new form type from taking a name that a listed document class already uses.
        If FormTypeExistsOverall(formTypeName) = True _
        Or Tree_DocClasses.FindStringExact(0, 0, formTypeName) > -1 Then
            Dim result As String = BatchMappingSetup.GetObjectNameWithMaxLength32(formTypeName, idx)
            ' The loop ends only when a free candidate is found, and each pass moves idx up by
            ' one.
            While FormTypeExistsOverall(result) = True _
            Or Tree_DocClasses.FindStringExact(0, 0, result) > -1

                idx += 1

                result = BatchMappingSetup.GetObjectNameWithMaxLength32(formTypeName, idx)
            End While

            Return result
        Else

            Return formTypeName
        End If
    End Function

    ''' <summary>
    ''' Scans every form type of every document class in the shared admin application. ToLower is
    ''' applied to both sides, so "Invoice" and "INVOICE" count as the same name.
    ''' </summary>
    Private Function FormTypeExistsOverall(ByVal formTypeName As String) As Boolean

        Dim docClasses As IDocumentClasses = MailroomServerSetup.SharedAdminApplication.DocumentClasses
        ' These collections are indexed from 1 to Count. An empty collection skips its loop, so
        ' with no classes the result is False.
        For i As Integer = 1 To docClasses.Count
            Dim formTypes As IFormTypes = docClasses(i).FormTypes
            For j As Integer = 1 To formTypes.Count
                If formTypes(j).Name.ToLower = formTypeName.ToLower Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Unlike GetNextValidFormTypeName, this always returns a numbered name built from the
    ''' localized base text, even when idx 1 is already free. A candidate is rejected if
    ''' DocClassExistsOverall reports it or if it appears in Tree_DocClasses.
    ''' </summary>
    Private Function GetUniqueDocClassName() As String

        Dim documentClass As String = My.Resources.frmMain2_lng.DocumentClass

        Dim idx As Integer = 1

        Dim result As String = BatchMappingSetup.GetObjectNameWithMaxLength32(documentClass, idx)

        While DocClassExistsOverall(result) = True _
        Or Tree_DocClasses.FindStringExact(0, 0, result) > -1

            idx += 1

            result = BatchMappingSetup.GetObjectNameWithMaxLength32(documentClass, idx)
        End While

        Return result

    End Function

    ''' <summary>
    ''' Only the current row (ListIndex) is expanded, and only when it has dependents; otherwise
    ''' nothing changes.
    ''' </summary>
    Private Sub ExpandAllSubClasses()
        If (Tree_Classes.DependentCount(Tree_Classes.ListIndex, 1) = 0) Then
            Exit Sub
        End If

        Tree_Classes.Expand(Tree_Classes.ListIndex, True, True)

    End Sub
    ''' <summary>
    ''' Row 0 is never processed. A selection made up of only row 0 counts as empty, and the loop
    ''' below starts at row 1.
    ''' </summary>
    Private Sub UnassignDocumentClasses()
        ' first check if any of the "dependent" nodes are selected.

        If Tree_Classes.SelCount = 0 Or _
           (Tree_Classes.SelCount = 1 And Tree_Classes.Selected(0)) Then
            MessageBox.Show(My.Resources.frmMain2_lng.No_classes_selected_, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            Exit Sub
        End If

        ' We will not use the SelCount property in this for-loop
        ' If we unassign formtypes, we could remove a lot of selections
        ' but they are still counting. This could lead to an infinite loop.

        For i As Integer = 1 To Tree_Classes.ListCount - 1

            If Tree_Classes.Selected(i) = False Then
                Continue For 'next one
            End If

            ' The row itself is always unassigned. Its dependents are only cleared if the user
            ' answers Yes, and then RecursiveUnassignFormType handles the whole range from
            ' FirstDependent to LastDependent.
            UnassignFormType(i)
            ' 1. check for dependents.
            If Tree_Classes.DependentCount(i, 1) > 0 Then
                ' -> Question to the user.
                If MessageBox.Show(String.Format(My.Resources.frmMain2_lng.Class_has_subclasses, Tree_Classes.CellText(i, 0)), MailroomServerSetup.OemSyncTool.MsgBoxTitle, _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                DialogResult.Yes Then ' -- Should we unassign them?
                    ' yes, unassign
                    ' no just do nothing ....
                    RecursiveUnassignFormType(i)

                End If

            Else

                ' For a collapsed row, i is moved forward by the span LastDependent -
                ' FirstDependent so the rows hidden under it are passed over. Changing i inside a
                ' For loop is allowed in Visual Basic, and Next still adds 1 after the jump.
                If Tree_Classes.ItemExpand(i) = False Then
                    i += Tree_Classes.LastDependent(i) - Tree_Classes.FirstDependent(i)
                End If

            End If

        Next i

        ' UnassignFormType already sets SyncNeeded for each row, so setting it again here only
        ' matters when no row in the loop was selected. UpdateTools then refreshes the tool state
        ' for the classes step.
        BatchMappingSetup.SyncNeeded = True

        UpdateTools(eSteps.esClasses)
    End Sub

    ''' <summary>
    ''' Column 0 holds the class name and column 1 the assigned form type. The mapping is removed
    ''' only if a DocClassData owns that form type; for an empty or unknown name, dc is Nothing and
    ''' only the row's display is reset.
    ''' </summary>
    Private Sub UnassignFormType(ByVal index As Integer)

        Dim formTypeName As String = Tree_Classes.CellText(index, 1)
        Dim className As String = Tree_Classes.CellText(index, 0)

        Dim dc As DocClassData = BatchMappingSetup.GetDocClassDataByFormTypeName(formTypeName)
        If dc IsNot Nothing Then
            dc.RemoveClassFromMapping(formTypeName, className)
        End If

        Tree_Classes.CellText(index, 1) = ""

        Tree_Classes.CellPicture(index, 1) = Nothing

        ' A row marked "invalid" in ItemDataString keeps its invalid icon after unassignment, so
        ' the mark survives the reset.
        If Tree_Classes.ItemDataString(index) = "invalid" Then
            Tree_Classes.ItemPicture(index) = picInvalid.Image
        Else
            Tree_Classes.ItemPicture(index) = picNo.Image
        End If

        ' White is the unassigned colour; AssignClassToFormType paints assigned rows RGB(255, 255,
        ' 128). The grid takes the colour as a UInt32, which is why Convert.ToUInt32 is used.
        Tree_Classes.CellBackColor(index, 0) = Convert.ToUInt32(RGB(255, 255, 255))
        Tree_Classes.CellBackColor(index, 1) = Convert.ToUInt32(RGB(255, 255, 255))

        BatchMappingSetup.SyncNeeded = True

    End Sub

    ''' <summary>
    ''' Returns a row index in Tree_DocClasses, or -1 if either bound is -1 or the dialog returns an
    ''' empty string. The candidate names in rows first through last are joined with semicolons, so
    ''' rows "A" and "B" are passed as "A;B".
    ''' </summary>
    Private Function GetDesiredFormTypeIndex(ByVal first As Integer, ByVal last As Integer) As Integer
        Dim fts As String = ""

        If first = -1 Or last = -1 Then
            Return -1
        End If

        For i As Integer = first To last
            fts += Tree_DocClasses.CellText(i, 0) & ";"
        Next

        ' Drops the semicolon left after the last name.
        fts = fts.Remove(fts.Length - 1, 1)

        Dim frm As New frmSelectFormType
        Dim ft As String = frm.Start(fts, _help)

        If Len(ft) = 0 Then
            Return -1
        End If

        ' Turns the chosen name back into a row index. If no row matches exactly,
        ' FindStringExact's own result is returned as it is.
        Return Tree_DocClasses.FindStringExact(0, 0, ft)

    End Function
    ''' <summary>
    ''' When the current Tree_DocClasses row is a document class (level 0), a target form type must
    ''' be chosen first. With exactly one dependent it is taken without asking; otherwise the user
    ''' picks one, and a negative index cancels the action. A deeper row is already a form type, so
    ''' the call without an index uses ListIndex.
    ''' </summary>
    Private Sub AssignClassesToDocClass()
        If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 0 Then
            If Tree_DocClasses.DependentCount(Tree_DocClasses.ListIndex, 1) = 1 Then
                ' There is only one formtype, don't ask.
                AssignClassesToFormType(Tree_DocClasses.FirstDependent(Tree_DocClasses.ListIndex))
            Else
                Dim i As Integer = GetDesiredFormTypeIndex(Tree_DocClasses.FirstDependent(Tree_DocClasses.ListIndex), Tree_DocClasses.LastDependent(Tree_DocClasses.ListIndex))
                If i >= 0 Then
                    AssignClassesToFormType(i)
                End If
            End If
        Else
            AssignClassesToFormType()

        End If

    End Sub

    ''' <summary>
    ''' With the default of -1, the target is the current Tree_DocClasses row; otherwise it is the
    ''' row at specificIndex. The target name is read once, before the loop, and then applied to
    ''' every selected class row.
    ''' </summary>
    Private Sub AssignClassesToFormType(Optional ByVal specificIndex As Integer = -1)

        Dim formTypeName As String

        ' first check if any of the "dependent" nodes are selected.

        If specificIndex = -1 Then
            ' formTypeName is the target form type for every selected class.
            formTypeName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)
        Else
            formTypeName = Tree_DocClasses.CellText(specificIndex, 0)

        End If

        If Tree_Classes.SelCount = 0 Or _
        (Tree_Classes.SelCount = 1 And Tree_Classes.Selected(0)) Then
            MessageBox.Show(My.Resources.frmMain2_lng.No_classes_selected_, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
            Exit Sub
        End If

        ' We will not use the SelCount property in this for-loop
        ' If we unassign formtypes, we could remove a lot of selections
        ' but they are still counting. This could lead to an infinite loop.

        For i As Integer = 1 To Tree_Classes.ListCount - 1

            If Tree_Classes.Selected(i) = False Then
                Continue For 'next one
            End If

            ' The selected row is always assigned. Its dependents get the same form type only if
            ' the user answers Yes; the skip over collapsed rows below follows the same rule as in
            ' UnassignDocumentClasses.
            AssignClassToFormType(i, formTypeName)

            ' 1. check for dependents.
            If Tree_Classes.DependentCount(i, 1) > 0 Then

                ' -> Question to the user.
                If MessageBox.Show(String.Format(My.Resources.frmMain2_lng.Class_has_subclasses__Assign_FT_, Tree_Classes.CellText(i, 0)), MailroomServerSetup.OemSyncTool.MsgBoxTitle, _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                DialogResult.Yes Then

                    RecursiveAssignFormType(i, formTypeName)

                End If

            Else

                If Tree_Classes.ItemExpand(i) = False Then
                    i += Tree_Classes.LastDependent(i) - Tree_Classes.FirstDependent(i)
                End If

            End If

        Next

        BatchMappingSetup.SyncNeeded = True

        UpdateTools(eSteps.esClasses)
    End Sub

    ''' <summary>
    ''' This method never calls itself. It assigns each row in the range from FirstDependent to
    ''' LastDependent of the given row, and does nothing if that row has no dependents.
    ''' </summary>
    Private Sub RecursiveAssignFormType(ByVal index As Integer, ByVal formTypeName As String)
        Dim dependents As Integer = Tree_Classes.DependentCount(index, 1)
        If dependents = 0 Then
            Exit Sub
        End If

        Dim start As Integer = Tree_Classes.FirstDependent(index)
        Dim max As Integer = Tree_Classes.LastDependent(index)

        For i As Integer = start To max
            AssignClassToFormType(i, formTypeName)
        Next


    End Sub

    ''' <summary>
    ''' Works like RecursiveAssignFormType but calls UnassignFormType for each row in the dependent
    ''' range, without recursion.
    ''' </summary>
    Private Sub RecursiveUnassignFormType(ByVal index As Integer)
        Dim dependents As Integer = Tree_Classes.DependentCount(index, 1)
        If dependents = 0 Then
            Exit Sub
        End If

        Dim start As Integer = Tree_Classes.FirstDependent(index)
        Dim max As Integer = Tree_Classes.LastDependent(index)

        For i As Integer = start To max
            UnassignFormType(i)
        Next


    End Sub

    ''' <summary>
    ''' Column 1 is passed to AddResultMappingForClass before it is overwritten below, so the
    ''' mapping call receives the form type the class had before. Swapping these steps would pass
    ''' the new name twice.
    ''' </summary>
    Private Sub AssignClassToFormType(ByVal index As Integer, ByVal formTypeName As String)


        BatchMappingSetup.AddResultMappingForClass(formTypeName, Tree_Classes.CellText(index, 0), Tree_Classes.CellText(index, 1))

        Tree_Classes.CellText(index, 1) = formTypeName
        Tree_Classes.ItemPicture(index) = picYes.Image
        Tree_Classes.CellPicture(index, 1) = picFormType.Image

        Tree_Classes.CellBackColor(index, 0) = Convert.ToUInt32(RGB(255, 255, 128))
        Tree_Classes.CellBackColor(index, 1) = Convert.ToUInt32(RGB(255, 255, 128))

        ' Refits column 1 to the new form type name.
        Tree_Classes.MakeColumnOptimal(1)

    End Sub

    ''' <summary>
    ''' Reads the stored position, size and state with a default of "-1". Position is applied only
    ''' when both X and Y are above 0, and size only when both height and width are above 0. If
    ''' IsWindowVisible reports False, the form is moved to (0, 0).
    ''' </summary>
    Private Sub GetUserSettings()
        Dim x As Integer = CType(RegistryAccessor.Instance.GetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "XPos", "-1"), Integer)
        Dim y As Integer = CType(RegistryAccessor.Instance.GetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "YPos", "-1"), Integer)

        Dim h As Integer = CType(RegistryAccessor.Instance.GetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "Height", "-1"), Integer)
        Dim w As Integer = CType(RegistryAccessor.Instance.GetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "Width", "-1"), Integer)

        If x > 0 And y > 0 Then
            Dim p As New Point
            p.X = x
            p.Y = y
            Me.Location = p
        End If

        If IsWindowVisible(Me) = False Then
            Me.Location = New Point(0, 0)
        End If

        If h > 0 And w > 0 Then
            Dim s As New Size
            s.Height = h
            s.Width = w
            Me.Size = s
        End If

        ' The default "0" maps to FormWindowState.Normal. Any other stored number is cast straight
        ' to FormWindowState.
        Me.WindowState = CType(CType(RegistryAccessor.Instance.GetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "WindowState", "0"), Integer), FormWindowState)

    End Sub
    ''' <summary>
    ''' Nothing is written while the form is minimized. This keeps the last non-minimized geometry,
    ''' written as decimal strings, for GetUserSettings to read back.
    ''' </summary>
    Private Sub SetUserSettings()

        If Me.WindowState <> FormWindowState.Minimized Then
            RegistryAccessor.Instance.SetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "XPos", CStr(Me.Location.X))
            RegistryAccessor.Instance.SetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "YPos", CStr(Me.Location.Y))

            RegistryAccessor.Instance.SetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "Height", CStr(Me.Size.Height))
            RegistryAccessor.Instance.SetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "Width", CStr(Me.Size.Width))

            RegistryAccessor.Instance.SetValue("SOFTWARE\Kofax\Transformation\4.0\Synchronization", "WindowState", CStr(CType(WindowState, Integer)))
        End If
    End Sub

    ''' <summary>
    ''' Tree_DocClasses is cleared and rebuilt: each document class is added at the default level,
    ''' followed by its form types at level 1. Tree_Classes is not cleared, so only rows whose class
    ''' name exactly matches a mapping's ExtractionClass are marked assigned, and mappings with no
    ''' matching row are skipped.
    ''' </summary>
    Private Sub UpdateAllData()

        Dim itemIndex As Integer
        Dim dc As DocClassData
        Dim ft As FormTypeData
        Tree_DocClasses.Clear()


        For objIndex As Integer = 0 To BatchMappingSetup.GetDocClassDataCount - 1
            dc = BatchMappingSetup.GetDocClassData(objIndex)

            itemIndex = Tree_DocClasses.AddItem(dc.Name)
            Tree_DocClasses.ItemPicture(itemIndex) = picDocClass.Image

            For fIndex As Integer = 0 To dc.GetFormTypeDataCount - 1
                ft = dc.GetFormTypeData(fIndex)

                itemIndex = Tree_DocClasses.AddItem(ft.Name)
                Tree_DocClasses.ItemLevel(itemIndex) = 1
                Tree_DocClasses.ItemPicture(itemIndex) = picFormType.Image

                Dim mappings As SortedList(Of String, ACResultMapping) = ft.ResultMappings
                For indexClasses As Integer = 0 To mappings.Count - 1

                    Dim classIndex As Integer = Tree_Classes.FindStringExact(0, 0, mappings.Values(indexClasses).ExtractionClass)
                    If classIndex > -1 Then
                        Tree_Classes.ItemPicture(classIndex) = picYes.Image
                        Tree_Classes.CellText(classIndex, 1) = ft.Name
                        Tree_Classes.CellPicture(classIndex, 1) = picFormType.Image

                    End If
                Next

            Next

        Next
        ' The horizontal extents come from the fitted column widths plus fixed margins, so the
        ' trees can scroll across their full content.
        Tree_DocClasses.MakeColumnOptimal(0)
        Tree_DocClasses.HorizontalExtent = Tree_DocClasses.ColumnWidth(0) + 50
        Tree_Classes.MakeColumnOptimal(1)
        Tree_Classes.HorizontalExtent = Tree_Classes.ColumnWidth(0) + Tree_Classes.ColumnWidth(1) + 200

        ' The first document class is selected and its handler run once here, and again after
        ' CheckFolderMappingConsistency. The second call passes Nothing as the sender, so
        ' Tree_DocClasses_SelectionChanged must accept a Nothing sender and Nothing event
        ' arguments.
        If Tree_DocClasses.ListCount > 0 Then
            Tree_DocClasses.Selected(0) = True
            Tree_DocClasses.ListIndex = 0
            Tree_DocClasses_SelectionChanged(Tree_DocClasses, Nothing)
        End If


        ' The progress status is updated before the folder mapping check starts.
        _frmProgress.UpdateMainStatus(My.Resources.frmMain2_lng.Loading_Folder_Classes___)
        BatchMappingSetup.CheckFolderMappingConsistency()

        If Tree_DocClasses.ListCount > 0 Then
            Tree_DocClasses.ListIndex = 0
            Tree_DocClasses.Selected(0) = True
            Tree_DocClasses_SelectionChanged(Nothing, Nothing)
        End If

        ' Row 1 is selected rather than row 0, in line with the assign and unassign loops, which
        ' start at row 1. The CaretChange handler is called directly with an event object for that
        ' row.
        If Tree_Classes.ListCount > 1 Then
            Tree_Classes.ListIndex = 1
            Tree_Classes.Selected(1) = True
            Tree_Classes_CaretChange(Tree_Classes, New _IMpsTreeGridEvents_CaretChangeEvent(1))
        End If

    End Sub


    ''' <summary>
    ''' Of the grids set up in this file, Tree_Classes is the only one with multi-select, which the
    ''' assign and unassign loops rely on. Column 1's header includes the capture application title.
    ''' </summary>
    Private Sub Init_Tree_Classes()
        With Tree_Classes
            .Clear()
            .Columns = 2
            .ColumnText(0) = My.Resources.frmMain2_lng.Project
            .ColumnText(1) = String.Format(My.Resources.frmMain2_lng.Capture_Formtype, MailroomServerSetup.CaptureAppTitle)
            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .RowHeaderBackColor = Color.White
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
            .MultiSelect = MultiSelectConstants.memphisMultiSelect
        End With
    End Sub

    ''' <summary>
    ''' A single column holds both document class and form type names. UpdateAllData,
    ''' FindStringExact and CellText(i, 0) all work on this column.
    ''' </summary>
    Private Sub Init_Tree_DocClasses()
        With Tree_DocClasses
            .Clear()
            .Columns = 1
            .ColumnText(0) = My.Resources.frmMain2_lng.Document_Class
            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With
    End Sub

    ''' <summary>
    ''' Tree_FCStructure and Tree_FC use the same settings and headers.
    ''' </summary>
    Private Sub Init_Tree_FCStructure()
        With Tree_FCStructure
            .Clear()
            .Columns = 2
            .ColumnText(0) = My.Resources.frmMain2_lng.Project_Folder_Classes
            .ColumnText(1) = String.Format(My.Resources.frmMain2_lng.Column_AssignedFolderClasses, MailroomServerSetup.CaptureAppTitle)
            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With
    End Sub

    ''' <summary>
    ''' Uses the same settings as Tree_FCStructure.
    ''' </summary>
    Private Sub Init_Tree_FC()
        With Tree_FC
            .Clear()
            .Columns = 2
            .ColumnText(0) = My.Resources.frmMain2_lng.Project_Folder_Classes
            .ColumnText(1) = String.Format(My.Resources.frmMain2_lng.Column_AssignedFolderClasses, MailroomServerSetup.CaptureAppTitle)
            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With
    End Sub

    ''' <summary>
    ''' The second column is headed with the display-field caption.
    ''' </summary>
    Private Sub Init_Tree_DC()
        With Tree_DC
            .Clear()
            .Columns = 2
            .ColumnText(0) = My.Resources.frmMain2_lng.Document_Classes
            .ColumnText(1) = My.Resources.frmMain2_lng.DisplayFields
            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With
    End Sub


    ''' <summary>
    ''' Tree_Fields and Tree_FolderFields share the same three-column layout.
    ''' </summary>
    Private Sub Init_Tree_Fields()
        ' Careful, some events fire while initializing.

        With Tree_Fields
            .Clear()
            .Columns = 3
            .ColumnText(0) = My.Resources.frmMain2_lng.Extraction_Field
            .ColumnText(1) = My.Resources.frmMain2_lng.Index_Field
            .ColumnText(2) = My.Resources.frmMain2_lng.UseAsDisplayField

            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With


    End Sub

    ''' <summary>
    ''' Uses the same settings as Tree_Fields.
    ''' </summary>
    Private Sub Init_Tree_FolderFields()
        ' Careful, some events fire while initializing.

        With Tree_FolderFields
            .Clear()
            .Columns = 3
            .ColumnText(0) = My.Resources.frmMain2_lng.Extraction_Field
            .ColumnText(1) = My.Resources.frmMain2_lng.Index_Field
            .ColumnText(2) = My.Resources.frmMain2_lng.UseAsDisplayField

            .RowHeaderAppearance = RowHeaderAppearanceConstants.memphisRowHeaderAppearanceTree
            .LeftItemClickOnly = False
            .OpenEnded = True
            .TreeLineStyle = TreeLineStyleConstants.memphisTreeLineStyleSolid
            .ItemStyle = ItemStyleConstants.memphisCheckDependentsItemStyle
            .Enabled = True
            .AutoRespond = True
            .NoFocusStyle = NoFocusStyleConstants.memphisNoFocusStyleDotted
            .ButtonStyle = ButtonStyleConstants.memphisButtonStyleOutlook
        End With


    End Sub

    ''' <summary>
    ''' The timer is stopped first so this runs only once. With no project loaded, the project is
    ''' loaded. Otherwise, if the batch class flag "TM.ProjectImported" is true, the user sees a
    ''' notice; a No answer writes False back so the notice is not shown again, while Yes leaves the
    ''' flag set. Any exception while reading or writing the flag is swallowed.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Me.Enabled = True
        If Not BatchMappingSetup.ProjectIsLoaded Then
            InternalLoadProject()
        Else
            Try
                If BoolConverter.Convert(BatchMappingSetup.AscentBatchClass.CustomStorageString("TM.ProjectImported")) Then
                    If MessageBox.Show(String.Format(My.Resources.frmMain2_lng.Info_BatchClassImported, MailroomServerSetup.OemSyncTool.ProductNameProjectBuilder, BatchMappingSetup.Project.FileName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                        BatchMappingSetup.AscentBatchClass.CustomStorageString("TM.ProjectImported") = BoolConverter.ConvertBack(False)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The tab keys looked up here must match the keys of the tabs in UltraTabControl1.
    ''' </summary>
    Private Sub LocalizeTabs()
        UltraTabControl1.Tabs("Classes").Text = My.Resources.frmMain2_lng.TAB_Classes
        UltraTabControl1.Tabs("Fields").Text = My.Resources.frmMain2_lng.TAB_Fields
        UltraTabControl1.Tabs("Folder").Text = My.Resources.frmMain2_lng.TAB_Folder
        UltraTabControl1.Tabs("Folder Fields").Text = My.Resources.frmMain2_lng.TAB_FolderFields
        UltraTabControl1.Tabs("Synchronize").Text = My.Resources.frmMain2_lng.TAB_Synchronize

    End Sub

    ''' <summary>
    ''' Each key passed to utmMain.Tools.Item must match a tool defined in the toolbar manager.
    ''' AddDocumentClass gets a localized tooltip as well as a caption.
    ''' </summary>
    Private Sub LocalizeMenus()
        ' Localize Menu Bar
        utmMain.Tools.Item("File").SharedProps.Caption = My.Resources.frmMain2_lng.MenuFile
        utmMain.Tools.Item("LoadProject").SharedProps.Caption = My.Resources.frmMain2_lng.MenuLoadProject
        utmMain.Tools.Item("Properties").SharedProps.Caption = My.Resources.frmMain2_lng.MenuProperties
        utmMain.Tools.Item("Exit").SharedProps.Caption = My.Resources.frmMain2_lng.MenuExit

        utmMain.Tools.Item("Edit").SharedProps.Caption = My.Resources.frmMain2_lng.MenuEdit
        utmMain.Tools.Item("AddFormType").SharedProps.Caption = My.Resources.frmMain2_lng.MenuAddFormType
        utmMain.Tools.Item("AddDocumentClass").SharedProps.Caption = My.Resources.frmMain2_lng.MenuAddDocumentClass
        utmMain.Tools.Item("AddDocumentClass").SharedProps.ToolTipText = My.Resources.frmMain2_lng.ToolTipAddDocumentClass

        utmMain.Tools.Item("Delete").SharedProps.Caption = My.Resources.frmMain2_lng.MenuDelete
        utmMain.Tools.Item("Rename").SharedProps.Caption = My.Resources.frmMain2_lng.MenuRename
        utmMain.Tools.Item("UnassignFormType").SharedProps.Caption = My.Resources.frmMain2_lng.MenuUnassignFormType
        utmMain.Tools.Item("AssignSelectedClasses").SharedProps.Caption = My.Resources.frmMain2_lng.MenuAssignSelectedClasses

        utmMain.Tools.Item("ExpandAll").SharedProps.Caption = My.Resources.frmMain2_lng.MenuExpandAll

        utmMain.Tools.Item("Help").SharedProps.Caption = My.Resources.frmMain2_lng.MenuHelp
        utmMain.Tools.Item("Index").SharedProps.Caption = My.Resources.frmMain2_lng.MenuIndex
        utmMain.Tools.Item("About").SharedProps.Caption = My.Resources.frmMain2_lng.MenuAbout

        ' Set Accelerator Keys

        DefineAcceleratorKeys(utmMain, "SOFTWARE\Kofax\Transformation\4.0\Languages")


    End Sub
End Class
