' Drives the step-by-step mapping wizard on the main form: Classes, Fields, optional Folder and
' Folder Fields, then Synchronize. The Next and Previous buttons select a tab, and the tab
' control's changing and changed events restyle the step labels and call the matching ShowPanel
' routine with False, which refills that step's tree and then runs UpdateTools to set buttons and
' toolbar items. The Folder steps are skipped whenever the loaded project has foldering disabled.
' Form types are added both to the doc class tree and to BatchMappingSetup so the two stay in
' step.
Imports Infragistics.Win.UltraWinTabControl

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts the new form type as the last child of its doc class row, then records it in the doc
    ''' class data. GetNextValidFormTypeName may replace the requested name, so the adjusted name is
    ''' used for both the tree row and the data object.
    ''' </summary>
    Private Sub CreateFormType(formTypeName As String, docClassName As String)
        Dim nIndex As Integer
        Dim newFormType As FormTypeData

        formTypeName = GetNextValidFormTypeName(formTypeName)

        ' Skipping past the class row's dependents puts the new row after any existing form types.
        ' For example, a class at row 3 with 2 form types gives 3 + 2 = 5, and the insert lands at
        ' row 6.
        nIndex = Tree_DocClasses.FindStringExact(0, 0, docClassName)
        nIndex = nIndex + Tree_DocClasses.DependentCount(nIndex, 0)

        nIndex = Tree_DocClasses.InsertItem(nIndex + 1, formTypeName)
        Tree_DocClasses.ItemPicture(nIndex) = picNewFormType.Image
        ' Level 1 is how UpdateTools later tells a form type row apart from a doc class row.
        Tree_DocClasses.ItemLevel(nIndex) = 1

        newFormType = New FormTypeData(BatchMappingSetup, False, formTypeName, docClassName)

        BatchMappingSetup.GetDocClassData(docClassName).AddFormTypeData(newFormType)

        Tree_DocClasses.MakeColumnOptimal(0)
    End Sub

    ''' <summary>
    ''' Tab index 0 is never touched, so the first tab stays reachable while the later tabs follow
    ''' bEnable.
    ''' </summary>
    Private Sub AllowTabNavigation(bEnable As Boolean)
        'disable tab navigation:
        UltraTabControl1.Tabs(1).Enabled = bEnable
        UltraTabControl1.Tabs(2).Enabled = bEnable
        UltraTabControl1.Tabs(3).Enabled = bEnable
        UltraTabControl1.Tabs(4).Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Sets the Previous and Next buttons, the step buttons and the toolbar items for the given
    ''' step. The editing tools are first switched off for every step, and only the Classes step
    ''' turns any of them back on.
    ''' </summary>
    Private Sub UpdateTools(eCurrentStep As eSteps)
        Dim bEnable As Boolean

        utmMain.Tools("Properties").SharedProps.Enabled = BatchMappingSetup.Project IsNot Nothing

        utmMain.Tools("Delete").SharedProps.Enabled = False
        utmMain.Tools("Rename").SharedProps.Enabled = False
        utmMain.Tools("AssignSelectedClasses").SharedProps.Enabled = False
        utmMain.Tools("UnassignFormType").SharedProps.Enabled = False
        utmMain.Tools("AddDocumentClass").SharedProps.Enabled = False
        utmMain.Tools("AddFormType").SharedProps.Enabled = False
        utmMain.Tools("LoadProject").SharedProps.Enabled = False

        Select Case eCurrentStep
            Case eSteps.esClasses
                btnPrevious.Enabled = False
                ' Leaving the Classes step needs a loaded project and at least one doc class row.
                ' The same condition locks or unlocks the other tabs.
                btnNext.Enabled = BatchMappingSetup.ProjectIsLoaded And Tree_DocClasses.ListCount > 0
                AllowTabNavigation(btnNext.Enabled)

                utmMain.Tools("LoadProject").SharedProps.Enabled = True

                ' Assigning classes and adding form types need more than one row in Tree_Classes
                ' and at least one doc class row.
                bEnable = (Tree_Classes.ListCount > 1) And (Tree_DocClasses.ListCount > 0)

                utmMain.Tools("AssignSelectedClasses").SharedProps.Enabled = bEnable
                btnAssignClasses.Enabled = bEnable

                utmMain.Tools("AddFormType").SharedProps.Enabled = bEnable
                btnCreateFormType.Enabled = bEnable

                ' Unassign is offered only when the selected class row has text in column 1, which
                ' holds its assigned form type.
                utmMain.Tools("UnassignFormType").SharedProps.Enabled = (Len(Tree_Classes.CellText(Tree_Classes.ListIndex, 1)) > 0)

                utmMain.Tools("AddDocumentClass").SharedProps.Enabled = Tree_Classes.ListCount > 1

                ' Delete and Rename are enabled only for a selected item whose data does not exist
                ' in Capture, so items already in Capture cannot be deleted or renamed here.
                If Tree_DocClasses.ListIndex = -1 Then
                    utmMain.Tools("Delete").SharedProps.Enabled = False
                    utmMain.Tools("Rename").SharedProps.Enabled = False
                Else
                    If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then 'form type
                        Dim classData As DocClassData
                        Dim formTypeName As String
                        Dim docClassName As String

                        formTypeName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)

                        ' The form type row's parent gives the doc class name that is used to find
                        ' the form type's data.
                        docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(Tree_DocClasses.ListIndex), 0)
                        classData = BatchMappingSetup.GetDocClassData(docClassName)

                        If classData Is Nothing Then
                            bEnable = False
                        Else
                            bEnable = classData.GetFormTypeData(formTypeName).ExistsInCapture
                        End If
                    Else
                        Dim classData As DocClassData

                        classData = BatchMappingSetup.GetDocClassData(Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0))

                        ' A doc class with no data object counts as not in Capture, so Delete and
                        ' Rename stay enabled for it.
                        bEnable = classData IsNot Nothing AndAlso classData.ExistsInCapture
                    End If

                    utmMain.Tools("Delete").SharedProps.Enabled = Not bEnable
                    utmMain.Tools("Rename").SharedProps.Enabled = Not bEnable
                End If

            Case eSteps.esFields
                ' Fill_Tree_DC tags doc class rows with ItemData 1. Any value other than 1
                ' or 2 leaves the field buttons as they were.
                If Tree_DC.ItemData(Tree_DC.ListIndex) = ACObjectType.ACFolderClass Then
                    btnNewIndexField.Enabled = False
                    btnAllFieldsToIndexFields.Enabled = False
                    btnFieldToIndexField.Enabled = False
                    btnAllFieldsToIndexFieldsAllClasses.Enabled = False

                ElseIf Tree_DC.ItemData(Tree_DC.ListIndex) = ACObjectType.ACDocClass Then
                    If Tree_Fields.ListCount = 0 Then
                        btnAllFieldsToIndexFields.Enabled = False
                        btnFieldToIndexField.Enabled = False
                        btnNewIndexField.Enabled = False
                        btnAllFieldsToIndexFieldsAllClasses.Enabled = False
                    Else
                        btnAllFieldsToIndexFields.Enabled = True
                        btnAllFieldsToIndexFieldsAllClasses.Enabled = True
                        btnFieldToIndexField.Enabled = True
                        ' A new index field needs at least one doc class in the setup data, even
                        ' when fields are listed.
                        If BatchMappingSetup.GetDocClassDataCount() = 0 Then
                            btnNewIndexField.Enabled = False
                        Else
                            btnNewIndexField.Enabled = True
                        End If
                    End If
                End If
                btnPrevious.Enabled = True
                btnNext.Enabled = True

            Case eSteps.esFolder
                btnPrevious.Enabled = True
                btnNext.Enabled = True
            Case eSteps.esFolderFields
                btnPrevious.Enabled = True
                btnNext.Enabled = True
            ' Synchronize is the last step, so Next is disabled. btnNext_Click would otherwise
            ' close the form from this tab.
            Case eSteps.esSynch
                btnPrevious.Enabled = True
                btnNext.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' With bSetTab True, selecting the tab raises ActiveTabChanged, which calls back here with
    ''' False to fill the tree. UpdateTools therefore runs twice on that path, which is harmless
    ''' because it only sets Enabled flags.
    ''' </summary>
    Private Sub ShowPanelFields(bSetTab As Boolean)

        If bSetTab Then
            UltraTabControl1.Tabs("Fields").Selected = True
        Else
            Fill_Tree_DC()
        End If

        UpdateTools(eSteps.esFields)

    End Sub

    ''' <summary>
    ''' Same pattern as ShowPanelFields: the Folder tree is filled only on the False pass from the
    ''' tab event.
    ''' </summary>
    Private Sub ShowPanelFolder(bSetTab As Boolean)

        If bSetTab Then
            UltraTabControl1.Tabs("Folder").Selected = True
        Else
            Fill_Tree_FCStructure()
        End If

        UpdateTools(eSteps.esFolder)

    End Sub

    ''' <summary>
    ''' Same pattern as the other panels, filling the Folder Fields tree from the folder chain.
    ''' </summary>
    Private Sub ShowPanelFolderFields(bSetTab As Boolean)

        If bSetTab Then
            UltraTabControl1.Tabs("Folder Fields").Selected = True
        Else
            Fill_Tree_FC()
        End If

        UpdateTools(eSteps.esFolderFields)

    End Sub

    ''' <summary>
    ''' The Synchronize step has no tree to fill, so only the tab and the tools are updated.
    ''' </summary>
    Private Sub ShowPanelSynch(bSetTab As Boolean)

        If bSetTab Then
            UltraTabControl1.Tabs("Synchronize").Selected = True
        End If

        UpdateTools(eSteps.esSynch)

    End Sub

    Private Sub ShowPanelClasses(bSetTab As Boolean)

        ' UpdateTools runs before the tab is selected here, unlike the other panels. The changed
        ' event then runs it again for the Classes step.
        UpdateTools(eSteps.esClasses)

        If bSetTab Then UltraTabControl1.Tabs("Classes").Selected = True

    End Sub

    ''' <summary>
    ''' Moves forward one step based on the currently selected tab key. The keys must match the tab
    ''' keys used in the tab control events.
    ''' </summary>
    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Select Case UltraTabControl1.SelectedTab.Key
            Case "Classes"
                ' This repeats the check in ActiveTabChanging so the message appears before any
                ' tab change is attempted.
                If Tree_DocClasses.ListCount = 0 Then
                    MessageBox.Show(My.Resources.frmMain2_lng.You_need_a_doc_class_to_move_to_the_next_step_, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                    Exit Sub
                End If
                ShowPanelFields(True)
            Case "Fields"
                ' When foldering is disabled, Fields leads straight to Synchronize.
                If BatchMappingSetup.Project.FolderingEnabled Then
                    ShowPanelFolder(True)
                Else
                    ShowPanelSynch(True)
                End If
            Case "Folder"
                ShowPanelFolderFields(True)
            Case "Folder Fields"
                ShowPanelSynch(True)
            Case "Synchronize"
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors btnNext_Click in reverse. On the Classes tab there is nowhere to go back to, so
    ''' nothing happens.
    ''' </summary>
    Private Sub btnPrevious_Click(sender As System.Object, e As System.EventArgs) Handles btnPrevious.Click
        Select Case UltraTabControl1.SelectedTab.Key
            Case "Classes"
            Case "Fields"
                ShowPanelClasses(True)
            Case "Folder"
                ShowPanelFields(True)
            Case "Folder Fields"
                ShowPanelFolder(True)
            Case "Synchronize"
                ' Going back from Synchronize must skip the Folder steps when foldering is
                ' disabled, matching the forward path.
                If BatchMappingSetup.Project.FolderingEnabled Then
                    ShowPanelFolderFields(True)
                Else
                    ShowPanelFields(True)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs after the switch, so ActiveTab is the new tab. Its step label is set to bold black and
    ''' its panel is refilled. Nothing happens until _initialized is set, which keeps this out of
    ''' form setup.
    ''' </summary>
    Private Sub UltraTabControl1_ActiveTabChanged(sender As Object, e As ActiveTabChangedEventArgs) Handles UltraTabControl1.ActiveTabChanged
        If _initialized Then
            Select Case UltraTabControl1.ActiveTab.Key
                Case "Classes"
                    ShowPanelClasses(False)
                    lblStep1.Font = New Font(lblStep1.Font, FontStyle.Bold)
                    lblStep1.ForeColor = Color.Black
                Case "Fields"
                    ShowPanelFields(False)
                    lblStep2.Font = New Font(lblStep2.Font, FontStyle.Bold)
                    lblStep2.ForeColor = Color.Black
                Case "Folder"
                    ShowPanelFolder(False)
                    lblStep3.Font = New Font(lblStep3.Font, FontStyle.Bold)
                    lblStep3.ForeColor = Color.Black
                Case "Folder Fields"
                    ShowPanelFolderFields(False)
                    lblStep4.Font = New Font(lblStep4.Font, FontStyle.Bold)
                    lblStep4.ForeColor = Color.Black
                Case "Synchronize"
                    ShowPanelSynch(False)
                    ' The Synchronize step uses a different label depending on foldering, because
                    ' it is step 5 with folders and step 3a without them.
                    If BatchMappingSetup.Project.FolderingEnabled Then
                        lblStep5.Font = New Font(lblStep5.Font, FontStyle.Bold)
                        lblStep5.ForeColor = Color.Black
                    Else
                        lblStep3a.Font = New Font(lblStep3a.Font, FontStyle.Bold)
                        lblStep3a.ForeColor = Color.Black
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs before the switch, so ActiveTab is still the tab being left. That tab's label returns
    ''' to regular weight and the _controlDarkDark colour.
    ''' </summary>
    Private Sub UltraTabControl1_ActiveTabChanging(sender As Object, e As ActiveTabChangingEventArgs) Handles UltraTabControl1.ActiveTabChanging
        If _initialized Then
            Select Case UltraTabControl1.ActiveTab.Key
                Case "Classes"
                    ' Leaving Classes with no doc class is cancelled whatever the target tab is,
                    ' so clicking a tab directly is blocked as well as the Next button.
                    If Tree_DocClasses.ListCount = 0 Then
                        MessageBox.Show(My.Resources.frmMain2_lng.You_need_a_doc_class_to_move_to_the_next_step_, MailroomServerSetup.OemSyncTool.MsgBoxTitle)
                        e.Cancel = True : Exit Sub
                    Else
                        lblStep1.Font = New Font(lblStep1.Font, FontStyle.Regular)
                        lblStep1.ForeColor = _controlDarkDark
                    End If
                Case "Fields"
                    lblStep2.Font = New Font(lblStep2.Font, FontStyle.Regular)
                    lblStep2.ForeColor = _controlDarkDark
                Case "Folder"
                    lblStep3.Font = New Font(lblStep3.Font, FontStyle.Regular)
                    lblStep3.ForeColor = _controlDarkDark
                Case "Folder Fields"
                    lblStep4.Font = New Font(lblStep4.Font, FontStyle.Regular)
                    lblStep4.ForeColor = _controlDarkDark
                Case "Synchronize"
                    If BatchMappingSetup.Project.FolderingEnabled Then
                        lblStep5.Font = New Font(lblStep5.Font, FontStyle.Regular)
                        lblStep5.ForeColor = _controlDarkDark
                    Else
                        lblStep3a.Font = New Font(lblStep3a.Font, FontStyle.Regular)
                        lblStep3a.ForeColor = _controlDarkDark
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Lists one row per folder level by following the ChildFolder chain from the project's root
    ''' folder. The level number is both the tree indent and the key used to look up the assigned
    ''' folder class.
    ''' </summary>
    Private Sub Fill_Tree_FC()
        Dim i As Integer
        Dim level As Integer
        Dim CurFolder As Kofax.Cascade.Project.CscFolderDef
        Dim folderData As FolderClassData
        Dim fcName As String
        Dim nIndex As Integer
        Dim sngWidth As Single

        level = 0

        CurFolder = BatchMappingSetup.Project.RootFolder
        Tree_FC.Clear()


        Do Until CurFolder Is Nothing
            nIndex = Tree_FC.AddItem(CurFolder.Name)
            Tree_FC.ItemLevel(nIndex) = level
            Tree_FC.ItemPicture(nIndex) = picFolderClass.Image

            ' Level 0 is the root folder, which is shown against the batch class instead of a
            ' folder class.
            If level = 0 Then
                Tree_FC.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__Batch_Class__
                Tree_FC.CellPicture(nIndex, 1) = picBatch.Image
            Else
                fcName = BatchMappingSetup.BatchMapping.AssignedACFolderClass(level)

                folderData = BatchMappingSetup.GetFolderClassData(fcName)
                ' If no folder class data exists at all, the row says none are available. If data
                ' exists but none matches this level's assignment, the row shows the none text.
                If folderData Is Nothing Then
                    If BatchMappingSetup.GetFolderClassDataCount() = 0 Then
                        Tree_FC.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__No_Folder_Classes_available__
                    Else
                        Tree_FC.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__none__
                    End If
                Else
                    Tree_FC.CellText(nIndex, 1) = fcName
                    If folderData.ExistsInCapture Then
                        Tree_FC.CellPicture(nIndex, 1) = picFolderClass.Image
                    Else
                        Tree_FC.CellPicture(nIndex, 1) = picNewFolderClass.Image
                    End If
                End If

            End If

            CurFolder = CurFolder.ChildFolder
            level += 1
        Loop

        Tree_FC.ListIndex = 0
        ' Setting ListIndex by code does not go through the user selection path, so the handler is
        ' called directly to refresh the dependent controls for row 0.
        Tree_FC_SelectionChanged(Nothing, New EventArgs)

        sngWidth = 0
        For i = 0 To Tree_FC.Columns - 1
            sngWidth = sngWidth + Tree_FC.ColumnWidth(i)
        Next

        ' The scroll extent is the sum of the column widths plus 400 of padding. For example,
        ' widths of 1500 and 2000 give 3900.
        Tree_FC.HorizontalExtent = sngWidth + 400
    End Sub

    ''' <summary>
    ''' Builds the same folder-level rows as Fill_Tree_FC for the Folder step's tree. Here both
    ''' columns are resized to fit their content before the scroll extent is worked out.
    ''' </summary>
    Private Sub Fill_Tree_FCStructure()
        Dim i As Int16
        Dim level As Integer
        Dim CurFolder As Kofax.Cascade.Project.CscFolderDef
        Dim folderData As FolderClassData
        Dim fcName As String
        Dim nIndex As Integer
        Dim sngWidth As Single

        level = 0

        CurFolder = BatchMappingSetup.Project.RootFolder
        Tree_FCStructure.Clear()

        Do Until CurFolder Is Nothing
            nIndex = Tree_FCStructure.AddItem(CurFolder.Name)
            Tree_FCStructure.ItemLevel(nIndex) = level
            Tree_FCStructure.ItemPicture(nIndex) = picFolderClass.Image

            If level = 0 Then
                Tree_FCStructure.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__Batch_Class__
                Tree_FCStructure.CellPicture(nIndex, 1) = picBatch.Image
            Else
                fcName = BatchMappingSetup.BatchMapping.AssignedACFolderClass(level)

                folderData = BatchMappingSetup.GetFolderClassData(fcName)
                If folderData Is Nothing Then
                    If BatchMappingSetup.GetFolderClassDataCount() = 0 Then
                        Tree_FCStructure.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__No_Folder_Classes_available__
                    Else
                        Tree_FCStructure.CellText(nIndex, 1) = My.Resources.frmMain2_lng.__none__
                    End If
                Else
                    Tree_FCStructure.CellText(nIndex, 1) = fcName
                    If folderData.ExistsInCapture Then
                        Tree_FCStructure.CellPicture(nIndex, 1) = picFolderClass.Image
                    Else
                        Tree_FCStructure.CellPicture(nIndex, 1) = picNewFolderClass.Image
                    End If
                End If

            End If

            CurFolder = CurFolder.ChildFolder
            level += 1
        Loop

        Tree_FCStructure.ListIndex = 0
        Tree_FCStructure_SelectionChanged(Nothing, New EventArgs)

        sngWidth = 0
        Tree_FCStructure.MakeColumnOptimal(0)
        Tree_FCStructure.MakeColumnOptimal(1)

        For i = 0 To Tree_FCStructure.Columns - 1
            sngWidth = sngWidth + Tree_FCStructure.ColumnWidth(i)
        Next

        ' The padding here is 200, compared with 400 in Fill_Tree_FC.
        Tree_FCStructure.HorizontalExtent = sngWidth + 200
    End Sub

    ''' <summary>
    ''' Lists every doc class from the setup data in index order, with its display field in column
    ''' 1. Its icon shows whether the class already exists in Capture.
    ''' </summary>
    Private Sub Fill_Tree_DC()
        Dim i As Integer
        Dim classData As DocClassData
        Dim nIndex As Integer
        Dim sngWidth As Single

        Tree_DC.Clear()

        For i = 0 To BatchMappingSetup.GetDocClassDataCount() - 1
            classData = BatchMappingSetup.GetDocClassData(i)

            nIndex = Tree_DC.AddItem(classData.Name)
            Tree_DC.CellText(nIndex, 1) = classData.DisplayFieldText

            If classData.ExistsInCapture Then
                Tree_DC.ItemPicture(nIndex) = picDocClass.Image
            Else
                Tree_DC.ItemPicture(nIndex) = picNewDocClass.Image
            End If

            ' UpdateTools reads this ItemData value to choose how the field buttons are enabled on
            ' the Fields step.
            Tree_DC.ItemData(nIndex) = ACObjectType.ACDocClass
        Next i

        ' When a row is selected, it is reselected and the caret change handler is called
        ' directly, so the field list follows the current doc class.
        If Tree_DC.ListIndex > -1 Then
            Tree_DC.MakeColumnOptimal(0)
            Tree_DC.Selected(Tree_DC.ListIndex) = True
            Tree_DC_CaretChange(Tree_DC, New Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_CaretChangeEvent(Tree_DC.ListIndex))
        End If

        sngWidth = 0
        For i = 0 To Tree_DC.Columns - 1
            sngWidth = sngWidth + Tree_DC.ColumnWidth(i)
        Next

        Tree_DC.HorizontalExtent = sngWidth + 200
    End Sub

End Class
