' Statistics setup dialog for an export connector: it loads the batch class's project, lists the
' project's index fields and edits statistics settings kept as string pairs in the release setup
' data's custom properties. ShowForm stores the setup data and opens the dialog modally. The Load
' handler starts a timer whose single tick resolves the admin application and the project, closing
' with Abort if either is missing. The tick then fills the controls and drops the old new-samples
' keys. The OK handler validates the chosen database and writes every setting back into the same
' dictionary.
Imports Kofax.Capture.AdminModule.InteropServices
Imports AscentRelease
Imports Kofax.Capture.Mailroom.Common.Global
Imports Kofax.Capture.BatchDef
Imports Kofax.Cascade.Project
Imports Kofax.Mailroom.Statistic
Imports Kofax.Shared
Imports Kofax.Mailroom.Common


Partial Public Class frmSetup

    ''' <summary>
    ''' Setup data being edited; it is set only for the duration of ShowForm and read by the load,
    ''' cleanup and OK steps.
    ''' </summary>
    Private m_oSetupData As ReleaseSetupData
    ''' <summary>
    ''' Set by each control change handler and by key removal; cleared after loading, on Cancel and
    ''' after saving.
    ''' </summary>
    Private m_bDirty As Boolean

    ''' <summary>
    ''' Lazily loaded project cached by the Project property; ShowForm clears it so each opening
    ''' loads it again.
    ''' </summary>
    Private m_Project As CscProject = Nothing

    Private Const m_sTitle As String = "Statistics Setup"
    ' Definition of Help Contexts
    Private Const ContextID_TabStatistics As Integer = 21
    Private Const ContextID_TabNewSamples As Integer = 22

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' OK is wired here rather than through Handles, so its click runs the validate-and-save
        ' handler below.
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    Private ReadOnly Property AcApp() As IAdminApplication
        Get
            ' Reports the missing shared admin application on every read that finds it Nothing, so
            ' callers only need to test for Nothing.
            If MailroomServerSetup.SharedAdminApplication Is Nothing Then
                Microsoft.VisualBasic.MsgBox(String.Format(My.Resources.frmSetup_lng.server_module_not_referenced, MailroomServerSetup.OemSyncTool.ProductName), MsgBoxStyle.Critical, m_sTitle)
                Return Nothing
            End If
            Return MailroomServerSetup.SharedAdminApplication
        End Get
    End Property

    Private ReadOnly Property ProjectPath() As String
        Get
            Try
                With AcApp.ActiveBatchClass
                    ' Reads the project location from the active batch class's custom storage. Any
                    ' exception, including the one from a Nothing AcApp, ends in the generic
                    ' cannot-find message.
                    Dim Path As String = .CustomStorageString("TM.ProjectTemp")
                    Path = DecodeCSS(Path)
                    If Not System.IO.File.Exists(Path) Then
                        Microsoft.VisualBasic.MsgBox(String.Format(My.Resources.frmSetup_lng.sync_but_cannot_find_project, Path), MsgBoxStyle.Critical, m_sTitle)
                        Return Nothing
                    End If
                    Return Path
                End With
            Catch ex As Exception
                Microsoft.VisualBasic.MsgBox(My.Resources.frmSetup_lng.cannot_find_project, MsgBoxStyle.Critical, m_sTitle)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property Project() As CscProject
        Get
            Try
                ' Creates and loads the project on the first read only. Later reads return the
                ' cached instance without touching the path again.
                If m_Project Is Nothing Then
                    m_Project = New CscProject
                    'If the Project is EMPTY, do not load it (will avoid annoying messages to load it)
                    Dim sProjectPath As String = ProjectPath
                    If Len(sProjectPath) > 0 Then
                        ' Errors found while loading are displayed to the user. The active
                        ' configuration set from the server configuration is applied before Load,
                        ' so the project loads under that set.
                        m_Project.LoadOptions = CscLoadOptions.cscDisplayErrors
                        '++BUG-1061
                        Dim configSetName As String = (New ACConfig(ServerPath())).ActiveConfigurationSet
                        m_Project.SetActiveConfigurationSet(configSetName)
                        '-- BUG-1061
                        m_Project.Load(sProjectPath)
                        Return m_Project
                    Else
                        Return Nothing
                    End If
                Else
                    Return m_Project
                End If
            Catch ex As Exception
                ' The message reads ProjectPath again, which can show its own message box before
                ' this one.
                Microsoft.VisualBasic.MsgBox(String.Format(My.Resources.frmSetup_lng.cannot_load_project, ProjectPath) + vbCrLf + ex.Message, MsgBoxStyle.Critical, m_sTitle)
                Return Nothing
            End Try
        End Get
    End Property

    Public Function ShowForm(ByVal oSetupData As ReleaseSetupData) As Boolean
        m_oSetupData = oSetupData
        m_bDirty = False
        Dim bOK As Boolean = False
        ' to avoid problems with sharing dlls in the release directory (and their version number conflicts)
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf modMain.CurrentDomain_AssemblyResolve
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf modMain.CurrentDomain_AssemblyResolve
        ' Only an OK result counts as success. Abort from the load step and Cancel both return
        ' False.
        If (Me.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then bOK = True
        ' Drops the references to the setup data and project once the dialog has closed, then
        ' forces a collection so the loaded project can be released.
        m_oSetupData = Nothing
        m_Project = Nothing
        GC.Collect()
        Return bOK
    End Function

    Private Sub frmSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.F1) Then
            e.Handled = True
            InternalShowHelp()
        End If
    End Sub

    Private Sub frmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = MailroomServerSetup.OemSyncTool.ProductName + " Export Connector - " + m_sTitle
        ' The project is loaded from the timer tick rather than here, so that work runs only after
        ' Load has returned and the message loop is running.
        Timer1.Start()
    End Sub

    Private Sub InternalShowHelp()
        Kofax.Shared.modHelp.ShowWebHelp(ContextID_TabStatistics, _
                                         "SynchronizationTool", _
                                        Kofax.Mailroom.Common.modMain.GetWebHelpRegistryPath(MailroomServerSetup.OemSyncTool.RegSection), _
                                         "HelpRootPath", _
                                        MailroomServerSetup.OemSyncTool.MsgBoxTitle)
    End Sub

    Private Sub btnBrowseStatsDBDir_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseStatsDBDir.Click
        If System.IO.Directory.Exists(tbDBFile.Text) Then
            FolderBrowserDialog1.SelectedPath = tbDBFile.Text
        End If

        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK And FolderBrowserDialog1.SelectedPath <> Nothing Then
            tbDBFile.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bDirty = False
    End Sub


    Private Sub tbDBFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDBFile.TextChanged
        m_bDirty = True
    End Sub

    Private Sub rbCfiResult_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCfiResult.CheckedChanged
        ' Keeps rbCfiResult the opposite of rbIfValue and enables the field list only when the
        ' index-field option is chosen.
        If rbIfValue.Checked = True Then
            rbCfiResult.Checked = False
            cbIndexField.Enabled = True
        Else
            rbCfiResult.Checked = True
            cbIndexField.Enabled = False
        End If
        m_bDirty = True
    End Sub

    Private Sub rbIfValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIfValue.CheckedChanged
        If rbCfiResult.Checked = rbIfValue.Checked Then
            rbCfiResult.Checked = Not rbIfValue.Checked
        End If
        m_bDirty = True
    End Sub

    Private Sub cbIndexField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIndexField.SelectedIndexChanged
        m_bDirty = True
    End Sub

    Private Sub nudDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDays.ValueChanged
        m_bDirty = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopped first so the load runs exactly once. The form stays disabled with a wait cursor
        ' while the project loads.
        Timer1.Stop()
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        statusbar.Text = My.Resources.frmSetup_lng.loading_project
        If AcApp Is Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Close()
            Exit Sub
        End If
        If Project Is Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Close()
            Exit Sub
        End If
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        statusbar.Text = My.Resources.frmSetup_lng.project_loaded


        ' The old keys are dropped after loading because loading clears m_bDirty; in the other
        ' order the removal's dirty flag would be lost.
        loadCustPropertiesStats()
        removeCustPropertiesSamples()
    End Sub

    Private Sub tbDBFileNS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bDirty = True
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        InternalShowHelp()
    End Sub
    Private Sub rbAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAccess.CheckedChanged
        ' Shows only the panel of the chosen database type and moves focus to its first input.
        If rbAccess.Checked Then
            pnSQL.Visible = False
            pnAccess.Visible = True
            btnBrowseStatsDBDir.Focus()
        Else
            pnAccess.Visible = False
            pnSQL.Visible = True
            tbSQLConnStr.Focus()
        End If
    End Sub

    Private Sub rbSQL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSQL.CheckedChanged
        If rbSQL.Checked Then
            pnSQL.Visible = True
            pnAccess.Visible = False
            cmBuild.Focus()
        Else
            pnAccess.Visible = True
            pnSQL.Visible = False
            btnBrowseStatsDBDir.Focus()
        End If
    End Sub

    Private Sub cmBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBuild.Click
        Dim dlgSql As New Kofax.Mailroom.Statistic.dlgSqlConStr
        Dim result As Boolean = True

        With dlgSql
            Try
                ' An exception from a bad existing string is ignored, so the builder still opens,
                ' just without that string.
                .ConnectionString = tbSQLConnStr.Text
            Catch ex As Exception
                'BUG-1158
            End Try
            ' The text box changes only when the builder closes with OK.
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                tbSQLConnStr.Text = .ConnectionString
            End If
        End With
        dlgSql.Dispose()

    End Sub
    ' Keys of the statistics settings in the export connector's custom properties.
    Private Const PROP_VALUE_SOURCE As String = "Stats.ValueSource"
    Private Const PROP_INDEX_FIELD As String = "Stats.IndexField"
    Private Const PROP_DAYS As String = "Stats.Days"
    Private Const PROP_DB_TYPE As String = "Stats.DatabaseType"
    Private Const PROP_DB_PATH As String = "Stats.DatabasePath"
    Private Const PROP_CONNECTION As String = "Stats.ConnectionString"
    ' Prefix of the settings the former new-samples page kept.
    Private Const PROP_SAMPLES_PREFIX As String = "NewSamples."

    ''' <summary>
    ''' Fills the index field list with the project's fields and shows the stored statistics
    ''' settings. Missing settings keep the designer's defaults.
    ''' </summary>
    Private Sub loadCustPropertiesStats()
        cbIndexField.Items.Clear()
        ' Merges field names across all classes without duplicates: classes with fields A, B and
        ' B, C give the list A, B, C.
        For i As Integer = 0 To Project.ClassCount - 1
            Dim fields As CscFieldDefs = Project.ClassByIndex(i).Fields
            For j As Integer = 0 To fields.Count - 1
                If Not cbIndexField.Items.Contains(fields.ItemByIndex(j).Name) Then cbIndexField.Items.Add(fields.ItemByIndex(j).Name)
            Next
        Next
        Dim props As Dictionary(Of String, String) = m_oSetupData.CustomProperties
        Dim value As String = Nothing
        ' Each setting is applied only when its key exists. Any value other than "IndexField"
        ' selects the classification result.
        If props.TryGetValue(PROP_VALUE_SOURCE, value) Then rbIfValue.Checked = (value = "IndexField")
        If props.TryGetValue(PROP_INDEX_FIELD, value) Then cbIndexField.SelectedItem = value
        ' Val reads the stored text and the result is clamped to the control's range. With a range
        ' of 1 to 30, "45" shows 30 and "abc" (Val 0) shows 1.
        If props.TryGetValue(PROP_DAYS, value) Then nudDays.Value = Math.Max(nudDays.Minimum, Math.Min(nudDays.Maximum, CDec(Val(value))))
        If props.TryGetValue(PROP_DB_PATH, value) Then tbDBFile.Text = value
        If props.TryGetValue(PROP_CONNECTION, value) Then tbSQLConnStr.Text = value
        If props.TryGetValue(PROP_DB_TYPE, value) Then rbAccess.Checked = (value = "Access")
        ' rbSQL is set as the opposite of rbAccess, so exactly one type is checked even when no
        ' type key is stored.
        rbSQL.Checked = Not rbAccess.Checked
        ' Setting the controls fires their change handlers, so the flag is reset only after all
        ' values are in place.
        m_bDirty = False
    End Sub

    ''' <summary>
    ''' Drops the settings of the former new-samples page, so they are not carried on.
    ''' </summary>
    Private Sub removeCustPropertiesSamples()
        Dim props As Dictionary(Of String, String) = m_oSetupData.CustomProperties
        ' The matching keys are copied to a list first, because removing entries while enumerating
        ' the dictionary itself would throw.
        For Each key As String In props.Keys.Where(Function(k) k.StartsWith(PROP_SAMPLES_PREFIX)).ToList()
            props.Remove(key)
            ' The form is marked dirty only when at least one old key is actually removed.
            m_bDirty = True
        Next
    End Sub

    ''' <summary>
    ''' Checks the chosen database and stores the settings. A missing path or connection string
    ''' keeps the form open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim message As String = Nothing
        ' ElseIf reports only the first problem. Path checks apply only to Access and the
        ' connection string check only to SQL.
        If rbAccess.Checked AndAlso tbDBFile.Text.Trim() = "" Then
            message = My.Resources.frmSetup_lng.EmptyPath
        ElseIf rbAccess.Checked AndAlso Not System.IO.Directory.Exists(tbDBFile.Text) Then
            message = String.Format(My.Resources.frmSetup_lng.DirectoryDoesNotExist, tbDBFile.Text)
        ElseIf rbSQL.Checked AndAlso tbSQLConnStr.Text.Trim() = "" Then
            message = My.Resources.frmSetup_lng.EmptyConnectionString
        End If
        If message IsNot Nothing Then
            Microsoft.VisualBasic.MsgBox(message, MsgBoxStyle.Exclamation, m_sTitle)
            Exit Sub
        End If
        Dim props As Dictionary(Of String, String) = m_oSetupData.CustomProperties
        props(PROP_VALUE_SOURCE) = If(rbIfValue.Checked, "IndexField", "ClassificationResult")
        ' The index field is stored only for the index-field source; otherwise an empty string is
        ' saved.
        props(PROP_INDEX_FIELD) = If(rbIfValue.Checked, CStr(cbIndexField.SelectedItem), "")
        props(PROP_DAYS) = CStr(nudDays.Value)
        props(PROP_DB_TYPE) = If(rbAccess.Checked, "Access", "SQL")
        ' Both the path and the connection string are saved whatever the type, so switching types
        ' later keeps the other value.
        props(PROP_DB_PATH) = tbDBFile.Text
        props(PROP_CONNECTION) = tbSQLConnStr.Text
        m_bDirty = False
        ' Setting DialogResult closes the modal dialog, and ShowForm returns True.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
