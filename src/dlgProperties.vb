' A modal dialog that edits the flags stored on a batch mapping for the server sync tool.
' ShowSyncProperties stores the setup, backend and project-loaded flag, then shows the form. The
' Load handler copies mapping values into the controls and then clears _onInit, so the change
' handlers mark edits only after loading. Most change handlers set _changed and _dirty.
' SaveChanges writes the controls back into the same mapping object, either on OK or when the user
' answers Yes to the closing prompt. The help button and F1 pick a help context from the selected
' tab.
Imports Kofax.Shared
Imports Kofax.Transformation.Shared
Imports Kofax.Capture.Backend.Interfaces
Imports Kofax.Cascade.Project
Imports Kofax.Capture.Mailroom.Common

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class dlgProperties


#Region "Constant"
    ''' <summary>
    ''' Help context IDs are not in tab order: tab 2 uses 14 and tab 3 uses 13, as mapped in
    ''' InternalShowHelp.
    ''' </summary>
    Const CONTEXT_ID_GENERAL_TAB As Integer = 11
    Const CONTEXT_ID_SERVER_TAB As Integer = 12
    Const CONTEXT_ID_VALIDATION_TAB As Integer = 13
    Const CONTEXT_ID_VERIFICATION_TAB As Integer = 15
    Const CONTEXT_ID_DOCUMENT_REVIEW_TAB As Integer = 14
#End Region


#Region "Eigenschaften"
    ''' <summary>
    ''' Set when there are edits not yet written by SaveChanges, and cleared by it; while true,
    ''' closing the form raises the save prompt.
    ''' </summary>
    Private _dirty As Boolean = False
    ''' <summary>
    ''' Set by any edit after loading and never cleared, so it stays true even after a save;
    ''' returned when the dialog ends with OK.
    ''' </summary>
    Private _changed As Boolean = False
    ''' <summary>
    ''' True only if the user chose Yes in the closing prompt; returned when the dialog ends with
    ''' anything but OK.
    ''' </summary>
    Private _saveChanges As Boolean = False
    ''' <summary>
    ''' Stays true while Load fills the controls, so the CheckedChanged events raised by that
    ''' filling do not count as user edits. If no project is loaded, Load exits before clearing it,
    ''' so edits are never flagged.
    ''' </summary>
    Private _onInit As Boolean = True
    ''' <summary>
    ''' Mirrors the radio buttons, because SaveChanges reads these two fields rather than the
    ''' controls.
    ''' </summary>
    Private _firstServerDoesExtraction As Boolean = True
    Private _repeatFolderingInSecondServer As Boolean = False

    Private _backend As ICaptureBackend
    Private _batchMappingSetup As BatchMappingSetup
    Private _projectIsLoaded As Boolean
#End Region

    Public Sub New()
        InitializeComponent()
        Application.EnableVisualStyles()
    End Sub

#Region "Function"
    Public Function ShowSyncProperties(batchMappingSetup As BatchMappingSetup, backend As ICaptureBackend, dialogOwner As IWin32Window) As Boolean
        _projectIsLoaded = batchMappingSetup.ProjectIsLoaded
        _batchMappingSetup = batchMappingSetup
        _backend = backend

        ' For example, if the user ticks a box and the dialog returns OK, the result is _changed,
        ' which is True. If the user closes the window and answers Yes to the prompt, the result
        ' is _saveChanges, which is True. If the user answers No, it is False.
        Return If(ShowDialog(dialogOwner) = DialogResult.OK, _changed, _saveChanges)
    End Function
#End Region


    '--------------------------------------------------------------------------

#Region "Hilfswert"

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        InternalShowHelp()
    End Sub

    Private Sub InternalShowHelp()
        Dim contextID As Integer = 0
        ' Any tab index outside 0 to 4 leaves contextID at 0.
        Select Case TabControl1.SelectedIndex
            Case (0)
                contextID = CONTEXT_ID_GENERAL_TAB
            Case (1)
                contextID = CONTEXT_ID_SERVER_TAB
            Case (2)
                contextID = CONTEXT_ID_DOCUMENT_REVIEW_TAB
            Case (3)
                contextID = CONTEXT_ID_VALIDATION_TAB
            Case (4)
                contextID = CONTEXT_ID_VERIFICATION_TAB
        End Select
        ' HelpPath is passed as a lambda, so the backend configuration is read only when the help
        ' is shown.
        Call New Help(MailroomServerSetup.OemSyncTool.ModuleShortcutName, MailroomServerSetup.OemSyncTool.DefaultRootHostedHelp, Function() _backend.Configuration.HelpPath).Show(contextID)
    End Sub

    Private Sub dlgProperties_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F1 Then
            InternalShowHelp()
        End If

    End Sub


    Private Sub dlgProperties_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clicking OK runs SaveChanges first, which clears _dirty, so no prompt appears then.
        ' Cancel keeps the form open, No closes it without writing, and Yes writes the controls
        ' back before closing.
        If (_dirty) Then
            Dim ReturnCode As DialogResult = MessageBox.Show(My.Resources.dlgProperties_lng.WarningSaveChanges, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNoCancel)
            If ReturnCode = DialogResult.Cancel Then
                e.Cancel = True
            ElseIf ReturnCode = DialogResult.Yes Then
                SaveChanges()
                _saveChanges = True

            End If
        End If

    End Sub

    Private Sub dlgProperties_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtBatchClassName.Text = _batchMappingSetup.AscentBatchClassName
        ' Without a loaded project, every tab is disabled and the method returns early, leaving
        ' the mapping values unread and _onInit true.
        If _projectIsLoaded Then
            Label1.Visible = False
        Else
            chkIndexFields.Checked = False
            TabControl1.Enabled = False
            Exit Sub
        End If
        Dim BatchMapping As ACBatchMapping = _batchMappingSetup.BatchMapping
        txtProjectFile.Text = _batchMappingSetup.Project.FileName
        txtProjectDescription.Text = _batchMappingSetup.Project.Description
        chkCopyProject.Checked = BatchMapping.CSS_CopyProject
        chkIndexFields.Checked = BatchMapping.CSS_CreateFieldXvalues
        chkIndexFields.Enabled = True
        ' The mapping stores the inverse of this option, so the checkbox is negated here and in
        ' SaveChanges.
        chkSendReportingData.Checked = Not (BatchMapping.CSS_SuppressReporting)
        chkExposeUniqueId.Checked = BatchMapping.CSS_ExposeUniqueID
        chkDeleteEmptyBatchOnClose.Checked = BatchMapping.CSS_DeleteEmptyBatchOnClose
        chkImportbarcodes.Checked = BatchMapping.CSS_ImportBarcodesOnClose
        _firstServerDoesExtraction = BatchMapping.CSS_1stServerDoExtraction
        ' When this value actually changes, the rb2ndServerAlways handler sets the other radio
        ' button and enables or disables the repeat-foldering checkbox to match.
        rb2ndServerAlways.Checked = Not (_firstServerDoesExtraction)
        _repeatFolderingInSecondServer = BatchMapping.CSS_2ndServerRepeatAutoFoldering
        cbRepeatFolderingIn2ndServer.Checked = _repeatFolderingInSecondServer
        chkImportPDF.Checked = BatchMapping.CSS_ImportPDF
        chkAllowScripting.Checked = BatchMapping.CSS_AllowScripting
        chkAllowBatchEditing.Checked = BatchMapping.CSS_AllowBatchEditing
        ' Delete, add and copy can be edited only when batch editing is allowed, although their
        ' stored values are still shown.
        chkAllowDelete.Enabled = chkAllowBatchEditing.Checked
        chkAllowDelete.Checked = BatchMapping.CSS_AllowDelete
        chkAllowAdd.Checked = BatchMapping.CSS_AllowAdd
        chkAllowAdd.Enabled = chkAllowBatchEditing.Checked
        chkAllowCopy.Checked = BatchMapping.CSS_AllowCopy
        chkAllowCopy.Enabled = chkAllowBatchEditing.Checked
        ' Auto-foldering is offered only if the project enables foldering; otherwise the box is
        ' forced off, and SaveChanges then stores False.
        If _batchMappingSetup.Project.FolderingEnabled Then
            chkAllowAutoFoldering.Enabled = True
            chkAllowAutoFoldering.Checked = BatchMapping.CSS_AllowAutoFoldering
        Else
            chkAllowAutoFoldering.Checked = False
            chkAllowAutoFoldering.Enabled = False
        End If
        chkAllowAnnotations.Checked = BatchMapping.CSS_AllowAnnotations

        chkDRAllowDelete.Checked = BatchMapping.CSS_DRAllowDelete
        chkDRAllowScripting.Checked = BatchMapping.CSS_DRAllowScripting
        chkDRAllowCopyPaste.Checked = BatchMapping.CSS_DRAllowCopyPaste
        chkDRAllowAnnotations.Checked = BatchMapping.CSS_DRAllowAnnotations
        chkDREnableDocSorting.Checked = BatchMapping.CSS_DREnableDocSorting
        chkVerAllowScripting.Checked = BatchMapping.CSS_VerAllowScripting
        chkVerAllowAnnotations.Checked = BatchMapping.CSS_VerAllowAnnotations
        ' From here on, every change handler guarded by _onInit marks the dialog as changed and
        ' dirty.
        _onInit = False
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SaveChanges()
    End Sub

    ''' <summary>
    ''' Shared handler for three project-level checkboxes; all of them only flag the edit.
    ''' </summary>
    Private Sub chkProject_CheckedChanged(sender As Object, e As EventArgs) Handles chkCopyProject.CheckedChanged, chkIndexFields.CheckedChanged, chkSendReportingData.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkDeleteEmptyBatchOnClose_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeleteEmptyBatchOnClose.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Toggling batch editing resets its three sub-permissions to match: turning it on enables and
    ''' ticks all three, and turning it off clears and disables them. Their own handlers fire as
    ''' well, but they set the same flags.
    ''' </summary>
    Private Sub chkAllowBatchEditing_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowBatchEditing.CheckedChanged
        If (Not (_onInit)) Then
            chkAllowDelete.Enabled = chkAllowBatchEditing.Checked
            chkAllowDelete.Checked = chkAllowDelete.Enabled
            chkAllowAdd.Enabled = chkAllowBatchEditing.Checked
            chkAllowAdd.Checked = chkAllowBatchEditing.Checked
            chkAllowCopy.Enabled = chkAllowBatchEditing.Checked
            chkAllowCopy.Checked = chkAllowBatchEditing.Checked
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkAllowDelete_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowDelete.CheckedChanged, chkAllowScripting.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Together with the handler above, this also runs for chkAllowDelete and chkAllowScripting;
    ''' both set the same two flags.
    ''' </summary>
    Private Sub chkDRAllowDelete_CheckedChanged(sender As Object, e As EventArgs) Handles chkDRAllowDelete.CheckedChanged, chkAllowDelete.CheckedChanged, chkAllowScripting.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


    ''' <summary>
    ''' Writes every control back into the batch mapping held by the setup, in place, and does not
    ''' return a result.
    ''' </summary>
    Private Sub SaveChanges()
        Dim BatchMapping As ACBatchMapping = _batchMappingSetup.BatchMapping
        BatchMapping.CSS_CopyProject = chkCopyProject.Checked
        BatchMapping.CSS_CreateFieldXvalues = chkIndexFields.Checked
        BatchMapping.CSS_SuppressReporting = Not (chkSendReportingData.Checked)
        BatchMapping.CSS_ExposeUniqueID = chkExposeUniqueId.Checked
        BatchMapping.CSS_DeleteEmptyBatchOnClose = chkDeleteEmptyBatchOnClose.Checked
        BatchMapping.CSS_ImportBarcodesOnClose = chkImportbarcodes.Checked
        ' Taken from the fields that the radio and repeat-foldering handlers keep in sync, not
        ' read from the controls.
        BatchMapping.CSS_1stServerDoExtraction = _firstServerDoesExtraction
        BatchMapping.CSS_2ndServerRepeatAutoFoldering = _repeatFolderingInSecondServer
        BatchMapping.CSS_ImportPDF = chkImportPDF.Checked
        BatchMapping.CSS_AllowScripting = chkAllowScripting.Checked
        BatchMapping.CSS_AllowBatchEditing = chkAllowBatchEditing.Checked
        ' With batch editing off, the three sub-permissions are stored as False whatever their
        ' checkboxes show.
        If chkAllowBatchEditing.Checked Then
            BatchMapping.CSS_AllowDelete = chkAllowDelete.Checked
            BatchMapping.CSS_AllowAdd = chkAllowAdd.Checked
            BatchMapping.CSS_AllowCopy = chkAllowCopy.Checked
        Else
            BatchMapping.CSS_AllowDelete = False
            BatchMapping.CSS_AllowAdd = False
            BatchMapping.CSS_AllowCopy = False
        End If
        BatchMapping.CSS_AllowAutoFoldering = chkAllowAutoFoldering.Checked
        BatchMapping.CSS_AllowAnnotations = chkAllowAnnotations.Checked

        BatchMapping.CSS_DRAllowDelete = chkDRAllowDelete.Checked
        BatchMapping.CSS_DRAllowScripting = chkDRAllowScripting.Checked
        BatchMapping.CSS_DRAllowCopyPaste = chkDRAllowCopyPaste.Checked
        BatchMapping.CSS_DRAllowAnnotations = chkDRAllowAnnotations.Checked
        BatchMapping.CSS_DREnableDocSorting = chkDREnableDocSorting.Checked
        BatchMapping.CSS_VerAllowScripting = chkVerAllowScripting.Checked
        BatchMapping.CSS_VerAllowAnnotations = chkVerAllowAnnotations.Checked

        ' Only _dirty is cleared, so a later close does not prompt again, while _changed still
        ' reports that something changed.
        _dirty = False
    End Sub

    Private Sub chkAllowCopy_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowCopy.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Listens to CheckStateChanged rather than CheckedChanged; for a two-state box both are raised
    ''' on each toggle.
    ''' </summary>
    Private Sub chkAllowAdd_CheckStateChanged(sender As Object, e As EventArgs) Handles chkAllowAdd.CheckStateChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


    Private Sub chkAllowAutoFoldering_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowAutoFoldering.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the two radio buttons exclusive, and allows the repeat-foldering option only when the
    ''' first server extracts. It does not flag the edit itself; the rb1stServerDoExtraction handler
    ''' does that when its state changes.
    ''' </summary>
    Private Sub rb2ndServerAlways_CheckedChanged(sender As Object, e As EventArgs) Handles rb2ndServerAlways.CheckedChanged
        If Not (rb2ndServerAlways.Checked) Then
            rb1stServerDoExtraction.Checked = True
            cbRepeatFolderingIn2ndServer.Enabled = True
        Else
            rb1stServerDoExtraction.Checked = False
            cbRepeatFolderingIn2ndServer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The field is updated even during loading, so it always matches the radio button that
    ''' SaveChanges relies on.
    ''' </summary>
    Private Sub rb1stServerDoExtraction_CheckedChanged(sender As Object, e As EventArgs) Handles rb1stServerDoExtraction.CheckedChanged
        If rb1stServerDoExtraction.Checked Then
            _firstServerDoesExtraction = True
        Else
            _firstServerDoesExtraction = False
        End If
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


    Private Sub cbRepeatFolderingIn2ndServer_CheckedChanged(sender As Object, e As EventArgs) Handles cbRepeatFolderingIn2ndServer.CheckedChanged
        ' Copied before the _onInit check, so the field tracks the checkbox during loading as
        ' well.
        _repeatFolderingInSecondServer = cbRepeatFolderingIn2ndServer.Checked
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkImportPDF_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportPDF.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


    Private Sub chkDRAllowScripting_CheckedChanged(sender As Object, e As EventArgs) Handles chkDRAllowScripting.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkDRAllowCopyPaste_CheckedChanged(sender As Object, e As EventArgs) Handles chkDRAllowCopyPaste.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkAllowAnnotations_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowAnnotations.CheckedChanged, chkDRAllowAnnotations.CheckedChanged, chkVerAllowAnnotations.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkVerAllowScripting_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerAllowScripting.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this handles chkExposeUniqueId, which SaveChanges stores as
    ''' CSS_ExposeUniqueID.
    ''' </summary>
    Private Sub chkUse_KC_UniqueID_In_KTM_CheckedChanged(sender As Object, e As EventArgs) Handles chkExposeUniqueId.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub

    Private Sub chkDREnableDocSorting_CheckedChanged(sender As Object, e As EventArgs) Handles chkDREnableDocSorting.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


    ''' <summary>
    ''' Handles chkImportbarcodes, which SaveChanges stores as CSS_ImportBarcodesOnClose.
    ''' </summary>
    Private Sub chkImportEnhancedbarcodes_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportbarcodes.CheckedChanged
        If (Not (_onInit)) Then
            _changed = True
            _dirty = True
        End If
    End Sub


#End Region
End Class
