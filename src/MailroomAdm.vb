' Extends the capture administration application with two batch-class menu items and handles its
' wizard events: publish checks, cancel, menu clicks, and project export and import. Publishing
' runs in two phases. OnPublish collects warnings, and GetPublishErrors collects errors only on
' every second call, controlled by the m_PublishErrorsGet toggle. The linked transformation
' project is found through custom storage strings on the active batch class ("TM.ProjectTemp",
' "TM.Project", "TM.ProjectCheckSum" and others), which are decoded, checked against the batch
' class's module queue and then copied or re-pointed. The Application property must be assigned
' before ActionEvent runs, because every handler reads m_oApp's ModuleID or ActiveBatchClass, and
' each handler brackets its work with InitializeCulture and UninitializeCulture using the same
' registry key.
Option Explicit On
Imports System.IO
Imports AscentCaptureAdminMod
Imports Kofax.Shared
Imports Kofax.Cascade.Project
Imports Kofax.Mailroom.NewSamples

Public Partial Class MailroomAdm
    Inherits MarshalByRefObject
    Implements AxMailroomAdm


#Region "Private Fields"

    ''' <summary>
    ''' Text of the synchronization menu, used both as the menu's ID and as its caption. It is set
    ''' only when the module ID is "LCI.Mailroom", and ActionEvent matches the event Argument
    ''' against it.
    ''' </summary>
    Private m_MenuName As String
    ''' <summary>
    ''' Localized text of the synchronization-properties menu. Like m_MenuName, it serves as both ID
    ''' and caption and is assigned only for the "LCI.Mailroom" module.
    ''' </summary>
    Private m_MenuProperties As String
    ''' <summary>
    ''' Host application assigned through the Application property. Every ActionEvent branch that
    ''' reads ModuleID or ActiveBatchClass depends on it being set first.
    ''' </summary>
    Private m_oApp As AdminApplication

    ''' <summary>
    ''' Flipped on every GetPublishErrors event, and the checks run only while it is True. Starting
    ''' from False, the first call skips the checks and sets it True, and the second call runs them
    ''' and sets it back to False. OnCancel resets it so the next cycle starts skipped again.
    ''' </summary>
    Private m_PublishErrorsGet As Boolean = False

    ''' <summary>
    ''' File under the database path that holds the last batch-folder sequence number.
    ''' GetNextUniqueBatchFolderName reads this file and rewrites it.
    ''' </summary>
    Private Const BatchIDFile As String = "BatchId.txt"

#End Region 'Private Fields

#Region "Construction / Destruction"

    ''' <summary>
    ''' Calls GetTourmaletQueueName and then activates project licensing through
    ''' CscProjectLicensing, so both run before the host can assign the application or raise any
    ''' event.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Get the name of the Tourmalet queue
        GetTourmaletQueueName()

        Dim licensing As CscProjectLicensing = New CscProjectLicensingClass
        licensing.ActivateLicense("YOUR_LICENSEE_NAME", "endless", "", 0)
    End Sub

#End Region 'Construction / Destruction

#Region "Properties"
    ''' <summary>
    ''' Compares the numeric value of the CaptureVersion enumeration with 2. The result depends on
    ''' that integer value, not on any version text.
    ''' </summary>
    Public Shared ReadOnly Property IsKC8OrHigher As Boolean
        Get
            Return (CInt(Kofax.Capture.BatchDef.AscentInfo.CaptureVersion) >= 2)
        End Get
    End Property

    ''' <summary>
    ''' Assigning the application also registers the menus. Reading it returns the stored object
    ''' unchanged.
    ''' </summary>
    Public Property Application() As Object Implements AxMailroomAdm.Application
        Get
            Return m_oApp
        End Get
        Set(ByVal Value As Object)
            ' A failure to initialize the culture is swallowed, so the menus are still registered
            ' and UninitializeCulture still runs at the end of the setter.
            Try
                Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
            Catch ex As Exception
            End Try

            m_oApp = Value
            ' oACApp holds the same object typed as AdminApplication, and later checks read the
            ' batch class through it. DirectCast throws if Value is not an AdminApplication, after
            ' m_oApp has already been assigned.
            oACApp = DirectCast(Value, AdminApplication)

            If m_oApp.ModuleID = "LCI.Mailroom" Then  ' nur Ascent
                m_MenuName = m_IOEMSyncTool.BatchClassMenu
                ' The same text is passed as both the menu ID and the caption, so the event
                ' Argument matches m_MenuName whichever of the two the host reports.
                m_oApp.AddMenu(m_IOEMSyncTool.BatchClassMenu, m_IOEMSyncTool.BatchClassMenu, "BatchClass", "")

                m_MenuProperties = My.Resources.clsMailroomAdm_lng.MenuExtendedSynchonizationSettings
                m_oApp.AddMenu(m_MenuProperties, m_MenuProperties, "BatchClass", "")
            End If

            Kofax.Shared.Culture.UninitializeCulture()
        End Set
    End Property
#End Region 'Properties

#Region "Methods"

#Region "IOEM_Admin_Base"

    ''' <summary>
    ''' Dispatches host events by number. On Error Resume Next makes any runtime error continue with
    ''' the next statement. A failing check or AddPublishArgs call therefore does not abort the
    ''' event, and UninitializeCulture still runs afterwards.
    ''' </summary>
    Public Sub ActionEvent(ByVal EventNumber As Integer, ByRef Argument As Object, ByRef Cancel As Integer) Implements AxMailroomAdm.ActionEvent
        On Error Resume Next
        Select Case EventNumber

            ' Batch-class-specific warnings are gathered only for the "LCI.Mailroom" module.
            ' AddPublishArgs merges the list into Argument for every module, even when the list is
            ' empty.
            Case WizardEvents.OnPublish
                Dim warnings As List(Of String) = New List(Of String)()
                Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                If m_oApp.ModuleID = "LCI.Mailroom" Then
                    ' our own warning check
                    InternalPublishBatchClassWarnings(warnings)
                End If

                ' add the rest
                AddPublishArgs(warnings, Argument) ' Transformation specific
                Kofax.Shared.Culture.UninitializeCulture()

            Case WizardEvents.GetPublishErrors
                Dim errors As List(Of String) = New List(Of String)()
                ' The checks run only on alternate GetPublishErrors events, so the same batch
                ' class is validated once per pair of calls.
                If m_PublishErrorsGet Then
                    Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    If m_oApp.ModuleID = "LCI.Mailroom" Then
                        ' our own error check
                        InternalPublishBatchClassErrors(errors)

                    Else
                        ' only check that the server module is in the queue
                        Dim errorText As String = String.Empty
                        ' For any other module, the only requirement is that the server module is
                        ' assigned to the queue. CheckModuleExists compares names ignoring case
                        ' and fills errorText when the module is missing.
                        If Not CheckModuleExists(oACApp.ActiveBatchClass, m_IOEMSyncTool.ServerModule, errorText) Then
                            If errorText <> String.Empty Then
                                errors.Add(errorText)
                            End If
                        End If
                    End If

                    ' add the rest
                    AddPublishArgs(errors, Argument)
                    Kofax.Shared.Culture.UninitializeCulture()
                End If
                ' The toggle happens whether or not the checks ran, which produces the alternating
                ' pattern described at the field.
                m_PublishErrorsGet = Not m_PublishErrorsGet

            Case WizardEvents.OnCancel
                ' reset any previously archived publish error
                m_PublishErrorsGet = False
                ' Cancelling the wizard also discards any batch mapping setup built during the
                ' publish checks.
                Call ClearACBatchMappingSetup()

            ' In this branch Argument is compared with the two registered menu texts. Any other
            ' menu text falls through without action.
            Case 15
                Select Case Argument
                    Case m_MenuName
                        Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                        Call InternalShowSync()
                        Kofax.Shared.Culture.UninitializeCulture()

                    Case m_MenuProperties
                        Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                        Call InternalShowProperties()
                        Kofax.Shared.Culture.UninitializeCulture()
                End Select

            ' Argument is late-bound here and must expose batchclass and ExportFolder. A failed
            ' export sets Cancel to -1, and the error text is not passed back to the host.
            Case 1017
                Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                If m_oApp.ModuleID = "LCI.Mailroom" Then
                    Dim newBatchClass As BatchClass = Argument.batchclass
                    Dim ExportFolder As String = Argument.ExportFolder
                    Dim ErrorMessage As String = Nothing

                    Dim bSuccess As Boolean = InternalExportProject(ExportFolder, newBatchClass, ErrorMessage)
                    If bSuccess = False Then Cancel = -1
                End If
                Kofax.Shared.Culture.UninitializeCulture()

            ' Argument must expose batchclass and ImportFolder. A failed import leaves Cancel
            ' unchanged.
            Case 1016
                Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                If m_oApp.ModuleID = "LCI.Mailroom" Then
                    Dim newBatchClass As BatchClass = Argument.batchclass

                    Dim ErrorMessage As String = Nothing
                    Call InternalImportProject(Argument.ImportFolder, newBatchClass, ErrorMessage)
                End If
                Kofax.Shared.Culture.UninitializeCulture()

        End Select
    End Sub
#End Region 'IOEM_Admin_Base

    ''' <summary>
    ''' Builds a fresh mapping setup into the shared BatchMappingSetup field and shows the
    ''' properties dialog. When the dialog returns True, it pushes the edited properties into the
    ''' mapping. Afterwards it disposes the setup, clears the field and forces a collection with
    ''' finalizers, so nothing from this dialog remains for the next menu call.
    ''' </summary>
    Private Sub InternalShowProperties()
        BatchMappingSetup = New ACBatchMappingSetup(oACApp.ActiveBatchClass)
        Dim cu As Cursor

        Dim dlg As New dlgProperties
        cu = Cursor.Current
        ' The previous cursor is saved before switching to the wait cursor and restored at the
        ' end. An exception from the dialog would leave the wait cursor in place.
        Cursor.Current = Cursors.WaitCursor

        If dlg.ShowSyncProperties(BatchMappingSetup, Nothing) Then
            ' written so. copy them to current settings

            ' ditry hack to circumvent custom configuration bug
            BatchMappingSetup.BatchMapping.SynchronizeProperties()
        End If
        dlg.Dispose()

        BatchMappingSetup.Dispose()
        BatchMappingSetup = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Cursor.Current = cu
    End Sub

    ''' <summary>
    ''' Copies an imported project folder into a new, uniquely numbered folder under
    ''' ServerPath\TransformationDB\ImportedProjects and points TM.ProjectTemp at the copied project
    ''' file. It returns without changing anything if TM.ProjectTemp cannot be read or neither
    ''' candidate folder contains files.
    ''' </summary>
    Private Sub InternalImportProject(ByVal sFolder As String, ByVal oBatchClass As BatchClass, ByRef sErrorMessage As String)
        Dim sProjectName As String

        Try
            sProjectName = Kofax.Capture.Mailroom.Common.DecodeCSS(oBatchClass.CustomStorageString("TM.ProjectTemp"))
        Catch ex As Exception
            Exit Sub
        End Try

        ' create a unique batchfolder
        Dim destinationPath As String = Kofax.Capture.BatchDef.AscentInfo.ServerPath & System.IO.Path.DirectorySeparatorChar & "TransformationDB" & System.IO.Path.DirectorySeparatorChar & "ImportedProjects"

        If Not Directory.Exists(destinationPath) Then
            Call Kofax.Shared.FileFunctions.RecursiveCreatePath(destinationPath)
        End If

        Dim projectFileInfo As New FileInfo(sProjectName)

        ' Drops the last four characters of the file name, which assumes a dot plus a
        ' three-character extension. For example, "Proj.abc" becomes "Proj". A name shorter than
        ' four characters makes Substring throw.
        Dim newProjectFolderName As String = projectFileInfo.Name.Substring(0, projectFileInfo.Name.Length - 4)
        newProjectFolderName = destinationPath & System.IO.Path.DirectorySeparatorChar & newProjectFolderName
        Dim projectFileName As String = projectFileInfo.Name

        Dim sequence As Integer = 1

        ' Picks the first unused eight-digit suffix. If "Proj_00000001" and "Proj_00000002" exist,
        ' the loop stops at 3 and the folder becomes "Proj_00000003".
        While Directory.Exists(newProjectFolderName & "_" & Format(sequence, "00000000"))
            sequence += 1
        End While

        newProjectFolderName = newProjectFolderName & "_" & Format(sequence, "00000000")

        ' Check which of the two folder to import from is OK
        Dim oFolder As New DirectoryInfo(sFolder)
        Dim sImportFolder As String
        Dim oOcxFolder As DirectoryInfo
        ' sFolder is preferred if it exists and has files at its top level. Otherwise the sibling
        ' folder MailroomAdmOCX.CtlAdmin under the same parent is tried. Subfolders alone do not
        ' make a folder count as non-empty.
        If oFolder.Exists AndAlso oFolder.GetFiles("*.*").Length > 0 Then
            sImportFolder = sFolder
        Else
            oOcxFolder = New DirectoryInfo(sFolder & "\..\MailroomAdmOCX.CtlAdmin")
            If oOcxFolder.Exists AndAlso oOcxFolder.GetFiles("*.*").Length > 0 Then
                sImportFolder = oOcxFolder.FullName
            Else
                Exit Sub
            End If
        End If

        ' copy all files from one folder to the import folder
        Try
            ' A copy failure returns the exception message and leaves the storage strings pointing
            ' at the old project. Any files copied before the failure stay in the new folder.
            CopyAllRecursive(sImportFolder, newProjectFolderName)

        Catch ex As Exception
            sErrorMessage = ex.Message
            Exit Sub
        End Try
        Dim newProjectName As String = newProjectFolderName & System.IO.Path.DirectorySeparatorChar & projectFileName

        ' The stored path now refers to the same file name inside the numbered copy, and
        ' TM.ProjectImported marks the batch class as holding an imported project.
        oBatchClass.CustomStorageString("TM.ProjectTemp") = Kofax.Capture.Mailroom.Common.EncodeCSS(newProjectName)
        oBatchClass.CustomStorageString("TM.ProjectImported") = "1"
    End Sub

    ''' <summary>
    ''' Exports by copying the whole folder that contains the project file, including subfolders,
    ''' into sFolder. It returns False with a localized message when TM.ProjectTemp cannot be read
    ''' or the file it names does not exist, and False with the exception text when the copy fails.
    ''' </summary>
    Private Function InternalExportProject(ByVal sFolder As String, ByVal oBatchClass As BatchClass, ByRef sErrorMessage As String) As Boolean
        Dim sProjectName As String

        Try
            sProjectName = Kofax.Capture.Mailroom.Common.DecodeCSS(oBatchClass.CustomStorageString("TM.ProjectTemp"))

        Catch ex As Exception
            sErrorMessage = My.Resources.clsMailroomAdm_lng.ErrorProjectFileNotExistingForExport_NotSynchronized
            Return False
        End Try

        If Not File.Exists(sProjectName) Then
            sErrorMessage = String.Format(My.Resources.clsMailroomAdm_lng.ErrorProjectFileNotExistingForExport, sProjectName)
            Return False
        End If

        Dim oFileInfo As New FileInfo(sProjectName)

        Try
            CopyAllRecursive(oFileInfo.DirectoryName, sFolder)
        Catch ex As Exception
            sErrorMessage = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Creates the destination, recurses into every subdirectory first, and then copies the files
    ''' of the current level. Files with the extension ".lck" are skipped by an exact,
    ''' case-sensitive comparison. CopyTo is called without overwrite, so an existing destination
    ''' file throws, and callers catch that exception.
    ''' </summary>
    Private Sub CopyAllRecursive(ByVal sPath As String, ByVal sDestPath As String)

        System.IO.Directory.CreateDirectory(sDestPath)

        Dim oDirInfo As DirectoryInfo
        Dim oDirInfos As DirectoryInfo()
        Dim oSubDirInfo As DirectoryInfo
        Dim oFileInfo As FileInfo
        Dim oFileInfos As FileInfo()

        oDirInfo = New DirectoryInfo(sPath)

        oDirInfos = oDirInfo.GetDirectories()
        If Not oDirInfos Is Nothing Then
            For Each oSubDirInfo In oDirInfos
                CopyAllRecursive(sPath & System.IO.Path.DirectorySeparatorChar & oSubDirInfo.Name, sDestPath & System.IO.Path.DirectorySeparatorChar & oSubDirInfo.Name)
            Next
        End If

        oFileInfos = oDirInfo.GetFiles("*.*")

        If Not oFileInfos Is Nothing Then
            For Each oFileInfo In oFileInfos

                ' In publish flag file is protected
                If oFileInfo.Extension = ".lck" Then
                    Continue For
                End If

                oFileInfo.CopyTo(sDestPath & System.IO.Path.DirectorySeparatorChar & oFileInfo.Name)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns True at the first field whose verification mode is neither Unknown nor None. It
    ''' scans every class's fields first and then the folder fields of each folder level. It returns
    ''' False only when no such field exists.
    ''' </summary>
    Private Function IsVerificationActivated(ByVal oProject As Kofax.Cascade.Project.CscProject) As Boolean

        Dim i As Integer

        Dim j As Integer
        Dim oClass As Kofax.Cascade.Project.CscClass
        For j = 0 To oProject.ClassCount - 1
            oClass = oProject.ClassByIndex(j)

            Dim k As Integer
            Dim oFieldDef As Kofax.Cascade.Project.CscFieldDef
            For k = 0 To oClass.Fields.Count - 1
                oFieldDef = oClass.Fields.ItemByIndex(k)
                If Not oFieldDef.VerificationMode = CscVerificationMode.csVrMethodUnknown And Not oFieldDef.VerificationMode = CscVerificationMode.csVrMethodNone Then
                    Return True
                End If

            Next
        Next

        Dim l As Integer
        Dim oFolder As Kofax.Cascade.Project.CscFolderDef
        ' The upper bound is inclusive, so levels 0 through GetMaxFolderLevel are all examined.
        For l = 0 To oProject.GetMaxFolderLevel
            oFolder = oProject.FolderByLevel(l)
            Dim oField As Kofax.Cascade.Project.CscFolderFieldDef
            For i = 0 To oFolder.FolderFields.Count - 1
                oField = oFolder.FolderFields.ItemByIndex(i)
                If Not oField.VerificationMode = CscVerificationMode.csVrMethodUnknown And Not oField.VerificationMode = CscVerificationMode.csVrMethodNone Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any field of any class has ShowInCorrection set. Folder fields are
    ''' not examined.
    ''' </summary>
    Private Function IsCorrectionActivated(ByVal oProject As Kofax.Cascade.Project.CscProject) As Boolean
        ' Exist at least one field without verification?
        Dim i As Integer
        Dim j As Integer
        Dim oClass As Kofax.Cascade.Project.CscClass
        For i = 0 To oProject.ClassCount - 1
            oClass = oProject.ClassByIndex(i)
            Dim oField As Kofax.Cascade.Project.CscFieldDef
            For j = 0 To oClass.Fields.Count - 1
                oField = oClass.Fields.ItemByIndex(j)
                If oField.ShowInCorrection Then Return True
            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' AssignedQueues is 1-based here. Names must match exactly, including case, unlike
    ''' CheckModuleExists and the queue-order checks, which compare in lower case.
    ''' </summary>
    Private Function IsInModuleQueue(ByVal oACBatchClass As BatchClass, ByVal sModuleName As String) As Boolean
        Dim i As Integer

        For i = 1 To oACBatchClass.AssignedQueues.Count
            If oACBatchClass.AssignedQueues.Item(i).Name = sModuleName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds warnings only when the mapping has a loaded project. Each check pairs a module's
    ''' presence in the queue with the matching project setting and warns on a mismatch in either
    ''' direction. For example, a queue with the correction module but no ShowInCorrection field in
    ''' the project yields WarningNoCorrectionFieldsInProject.
    ''' </summary>
    Private Sub InternalPublishBatchClassWarnings(ByVal warnings As List(Of String))
        Dim oACBatchMapping As ACBatchMappingSetup = GetACBatchMappingSetup(m_oApp.ActiveBatchClass)
        If oACBatchMapping.ProjectIsLoaded Then

            Dim projectHasKBModule As Boolean = IsInModuleQueue(m_oApp.ActiveBatchClass, m_IOEMSyncTool.KBModule)
            ' Online learning enabled without the KB module in the queue gives one warning. The KB
            ' module in the queue with online learning disabled gives the opposite warning.
            If oACBatchMapping.Project.OLEnabled Then

                If Not projectHasKBModule Then
                    warnings.Add( _
                                String.Format( _
                                    My.Resources.clsMailroomAdm_lng.WarningModuleForOnlineLearningNotInQueue, _
                                    m_IOEMSyncTool.ProductNameProjectBuilder, _
                                    m_IOEMSyncTool.KBModule))

                 End If

            Else

                If projectHasKBModule Then
                    ' warn user the project sees OL deactivated in shellproject
                    warnings.Add( _
                    String.Format( _
                        My.Resources.clsMailroomAdm_lng.WarningKBModuleInQueueButOLNotActive, _
                        m_IOEMSyncTool.KBModule, _
                        m_IOEMSyncTool.ProductNameProjectBuilder))
                End If

            End If

            Dim projectHasCorrectionModule As Boolean = IsInModuleQueue(m_oApp.ActiveBatchClass, m_IOEMSyncTool.CorrectionModule)
            If Not projectHasCorrectionModule Then
                If IsCorrectionActivated(oACBatchMapping.Project) Then
                    warnings.Add( _
                        String.Format( _
                            My.Resources.clsMailroomAdm_lng.WarningCorrectionFieldsInProject_NoCorrectionInQueue, _
                            m_IOEMSyncTool.CorrectionModule, _
                            m_IOEMSyncTool.ProductNameProjectBuilder))
                End If
            Else
                If Not IsCorrectionActivated(oACBatchMapping.Project) Then
                    warnings.Add( _
                        String.Format( _
                            My.Resources.clsMailroomAdm_lng.WarningNoCorrectionFieldsInProject, _
                            m_IOEMSyncTool.CorrectionModule, _
                            m_IOEMSyncTool.ProductNameProjectBuilder))
                End If
            End If

            Dim projectHasVerificationModule As Boolean = IsInModuleQueue(m_oApp.ActiveBatchClass, m_IOEMSyncTool.VerificationModule)
            If Not projectHasVerificationModule Then
                If IsVerificationActivated(oACBatchMapping.Project) Then
                    warnings.Add( _
                        String.Format( _
                            My.Resources.clsMailroomAdm_lng.WarningVerificationFieldsInProject_NoVerificationInQueue, _
                            m_IOEMSyncTool.VerificationModule, _
                            m_IOEMSyncTool.ProductNameProjectBuilder))
                End If
            Else
                If Not IsVerificationActivated(oACBatchMapping.Project) Then
                    warnings.Add( _
                        String.Format( _
                            My.Resources.clsMailroomAdm_lng.WarningNoVerificationFieldsInProject, _
                            m_IOEMSyncTool.VerificationModule, _
                            m_IOEMSyncTool.ProductNameProjectBuilder))
                End If
            End If

            ' ConfigSet checking
            Dim currentDBConfigSet As String = New Kofax.Capture.BatchDef.ACConfig(Kofax.Capture.Mailroom.Common.ServerPath).ActiveConfigurationSet
            ' GetConfigSetLogMessage compares the database's active configuration set with the
            ' project's and sets skip. A warning is added only when skip is True and a message was
            ' produced.
            Dim projectConfigSet As String = oACBatchMapping.Project.ActiveConfigurationSet
            Dim skip As Boolean
            Dim logMessage As String = Kofax.Mailroom.Common.ConfigurationSetHelper.GetConfigSetLogMessage(currentDBConfigSet, projectConfigSet, skip)
            If skip AndAlso Not String.IsNullOrEmpty(logMessage) Then
                warnings.Add(logMessage)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs the blocking publish checks for the active batch class. The checks up to the checksum
    ''' comparison stop at the first error. The later checks set bErrorOccured so several errors can
    ''' be reported together. Only when no error occurred is TM.Project written, either with the
    ''' project path itself or with the file name of a copy placed in the publish folder.
    ''' </summary>
    Private Sub InternalPublishBatchClassErrors(ByVal errors As List(Of String))
        Dim oCscProject As CscProject
        Dim oACBatchMapping As ACBatchMappingSetup
        Dim strPubError As String
        Dim strServerPath As String
        Dim bDoUpdateMapping As Boolean
        Dim iProjectCheckSum As Integer
        Dim bIsUpdateCheck As Boolean
        Dim bCopyProjectOnPublish As Boolean
        Dim strErrorText As String = ""
        Dim strProjectName As String
        Dim strPublishedProjectName As String
        Dim strProjectLastSaved As String
        Dim strBatchClassGuid As String
        Dim bErrorOccured As Boolean

        Try
            ' A failure to read either storage string is reported as "no project", even if only
            ' TM.ProjectLastSaved is missing.
            strProjectName = Kofax.Capture.Mailroom.Common.DecodeCSS(m_oApp.ActiveBatchClass.CustomStorageString("TM.ProjectTemp"))
            strProjectLastSaved = m_oApp.ActiveBatchClass.CustomStorageString("TM.ProjectLastSaved")
        Catch ex As Exception
            errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErroNoProject)
            Exit Sub
        End Try

        If File.Exists(strProjectName) = False Then
            errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErrorInvalidProjectFile)
            Exit Sub
        End If

        strBatchClassGuid = ""
        Try
            strBatchClassGuid = m_oApp.ActiveBatchClass.CustomStorageString("TM.GUID")

        Catch
            'no need to report it

        End Try

        ' A missing or empty TM.GUID stops the checks with a version error. A GUID that another
        ' batch class also uses stops them with a duplicate error.
        If Len(strBatchClassGuid) = 0 Then
            'Request for Tourmalet L-8
            errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErrorApplicationVersion)
            Exit Sub
        Else
            If IsBatchClassGuidUnique(m_oApp, strBatchClassGuid) = False Then
                'Duplicate BatchClass GUID
                errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErrorDuplicateBatchClassGuid)
                Exit Sub
            End If
        End If

        oACBatchMapping = GetACBatchMappingSetup(m_oApp.ActiveBatchClass)
        ' A project that failed to load is reported together with the load errors collected by the
        ' mapping setup.
        If oACBatchMapping.Project Is Nothing Then
            errors.Add(String.Format("{0}: {1} {2}", _
                                     m_IOEMSyncTool.ProductName, _
                                     My.Resources.clsMailroomAdm_lng.ErrorDuringProjectLoad, _
                                     oACBatchMapping.ProjectLoadErrors))
            Exit Sub
        End If

        'Request for Tourmalet L-15
        bIsUpdateCheck = False
        bDoUpdateMapping = False
        ' The stored checksum string is converted implicitly to Integer. If the string is missing
        ' or not numeric, the Catch sets bDoUpdateMapping and the timestamp check is used instead.
        Try
            strPubError = m_oApp.ActiveBatchClass.CustomStorageString("TM.ProjectCheckSum")
            iProjectCheckSum = strPubError
        Catch
            bDoUpdateMapping = True
        End Try

        ' Without a stored checksum, the project file's timestamp is compared with
        ' TM.ProjectLastSaved. An unchanged file sets bIsUpdateCheck, which skips the checksum
        ' comparison below.
        If bDoUpdateMapping Then
            'if this is an original daily publish with bindet project we must check if there are any changes
            If ProjectHasChanged(strProjectName, strProjectLastSaved) Then
                errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErrorProjectChanged)
                Exit Sub

            Else
                bIsUpdateCheck = True
            End If

        End If

        If bIsUpdateCheck = False Then

            'check for any changes (e.g. S2 does not check the raw project)
            Try
                ' A difference of up to 2 is tolerated. With a stored value of 1000, a current
                ' checksum of 1002 passes and 1003 reports ErrorProjectChanged.
                If Math.Abs(iProjectCheckSum - oACBatchMapping.Project.ProjectCheckSum) > 2 Then
                    errors.Add(m_IOEMSyncTool.ProductName & ": " & My.Resources.clsMailroomAdm_lng.ErrorProjectChanged)
                    Exit Sub
                End If
            Catch ex As Exception
                errors.Add(ex.Message)
                Exit Sub
            End Try

        End If

        bErrorOccured = False
        Try
            ' If TM.COPYPROJECT is missing, it is written as "1" and copying on publish is
            ' assumed. Any value other than "1" disables copying.
            bCopyProjectOnPublish = m_oApp.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT").Equals("1")
        Catch ex As Exception
            m_oApp.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT") = "1"
            bCopyProjectOnPublish = True
        End Try

        'Check the BatchMapping and if an error exists cancel the publish
        strPubError = oACBatchMapping.GetPublishErrorForFolderMapping()
        ' Any folder-mapping error text is reported, but the remaining checks still run.
        If Len(strPubError) > 0 Then
            errors.Add(m_IOEMSyncTool.ProductName & ": " & strPubError)
            bErrorOccured = True
        End If

        strErrorText = ""
        ' strErrorText is cleared first because CheckServerModuleQueue decides success from
        ' whether the text is non-empty.
        If CheckServerModuleQueue(m_oApp.ActiveBatchClass, strErrorText) = False Then
            If Len(strErrorText) > 0 Then
                'recognition worker/2nd recognition server check
                errors.Add(strErrorText)
                bErrorOccured = True
            End If
        End If

        oCscProject = oACBatchMapping.Project
        ' The online-learning checks run only when the project has online learning enabled.
        If oCscProject.OLEnabled Then
            If Not Directory.Exists(oACBatchMapping.Project.OLPath) Then
                strErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorOLPathNotAvailable, _
                                                oACBatchMapping.Project.OLPath)
                errors.Add(strErrorText)
                bErrorOccured = True
            Else
                Try
                    strServerPath = oCscProject.OLPath
                    ' Proves the online-learning path is writable by creating and deleting a file
                    ' there. Any exception is reported as ErrorOLPathNotWritable.
                    CreateTestFile(strServerPath)
                Catch ex As Exception
                    errors.Add(String.Format(My.Resources.clsMailroomAdm_lng.ErrorOLPathNotWritable, ex.Message))
                    bErrorOccured = True
                End Try
            End If

            strErrorText = ""
            If Not CheckModuleQueueForOnlineLearning(m_oApp.ActiveBatchClass, strErrorText) Then
                'online learning
                errors.Add(strErrorText)
                bErrorOccured = True
            End If

            ' Are all classifiers for OL-CTS based Classification default-trained?
            If (Not bErrorOccured AndAlso _
                Not CheckClassifiersReadyForClassificationOnlineLearningInServer(oACBatchMapping.Project, strErrorText) _
                    AndAlso Len(strErrorText) > 0) Then

                errors.Add(strErrorText)
                bErrorOccured = True
            End If

            ' The classifier check above and this flag are evaluated only when no earlier error
            ' occurred, so after an error the dynamic-classifier publish is also skipped.
            Dim ctsAndClassificationOnlineLearningActive As Boolean
            If Not bErrorOccured Then
                ctsAndClassificationOnlineLearningActive = _
                    oCscProject.ClassificationOnlineLearning.IsUseDynamicClassifiersInServerActive
            End If

            ' OnlineLearningPublisher.Publish actually runs as part of the error check. Its side
            ' effects remain even if a later step fails.
            If ctsAndClassificationOnlineLearningActive Then
                ' CTS and Classification Online Learning is active
                ' check export file classtemplate.mcs can be created
                Try
                    Kofax.Mailroom.NewSamples.OnlineLearningPublisher.Publish(oCscProject)
                Catch ex As Exception
                    errors.Add(String.Format(My.Resources.clsMailroomAdm_lng.ContentCTSPublishFailed, ex.Message))
                    bErrorOccured = True
                End Try
            End If

        End If

        'write the version of the capture server into the project
        oACBatchMapping.BatchMapping.SetCaptureVersion()

        ' SetCaptureVersion has already run at this point, so the version is written into the
        ' mapping even when errors were collected.
        If bErrorOccured Then
            Exit Sub
        End If

        ' Without copying, TM.Project receives the full encoded project path. With copying, it
        ' receives only the text after the last backslash; for example, "C:\P\A.abc" becomes
        ' "A.abc", referring to the copy in the publish folder.
        If bCopyProjectOnPublish = False Then
            m_oApp.ActiveBatchClass.CustomStorageString("TM.Project") = Kofax.Capture.Mailroom.Common.EncodeCSS(strProjectName)

        Else
            'copy and reference the copied project for the daily publish
            Try
                strPublishedProjectName = GetPublishPath()
                ' The publish folder is deleted recursively and recreated, so the copy starts
                ' empty. If GetPublishPath returned an empty string, Directory.Delete throws and
                ' the message is reported.
                Directory.Delete(strPublishedProjectName, True)
                Directory.CreateDirectory(strPublishedProjectName)
                oACBatchMapping.Project.Copy(strPublishedProjectName)

                strPubError = Mid(strProjectName, InStrRev(strProjectName, "\") + 1)
                m_oApp.ActiveBatchClass.CustomStorageString("TM.Project") = Kofax.Capture.Mailroom.Common.EncodeCSS(strPubError)

            Catch ex As Exception
                errors.Add(ex.Message)
                Exit Sub
            End Try
        End If

        'success
    End Sub

    ''' <summary>
    ''' Creates test.txt in the given folder and deletes it again, replacing any existing file of
    ''' that name. Exceptions from either step propagate to the caller.
    ''' </summary>
    Private Sub CreateTestFile(ByVal ollPath)
        Dim sw1 As StreamWriter

        sw1 = _
            File.CreateText(ollPath & "\test.txt")

        If Not sw1 Is Nothing Then sw1.Close()
        File.Delete(ollPath & "\test.txt")
    End Sub

    ''' <summary>
    ''' Collects the queue's module names in order and records the index of each relevant module,
    ''' comparing in lower case; with duplicates, the last index wins. Errors: ServerModule2 placed
    ''' before ServerModule, Validation placed before ServerModule2, ServerModule2 without
    ''' ServerModule, or ServerModule alone when DoExtraction is not "1". Each later rule overwrites
    ''' sErrorText, so only the last failure is returned. For example, the queue [Scan, Server2,
    ''' Server] sets iServer1=2 and iServer2=1, which reports ErrorModuleBeforeOtherModule.
    ''' </summary>
    Private Function CheckServerModuleQueue(ByVal oACBatchClass As BatchClass, ByRef sErrorText As String) As Boolean
        Dim i As Integer
        Dim bDoExtraction As Boolean
        Dim lstModules As New List(Of String)

        For i = 1 To oACBatchClass.AssignedQueues.Count
            lstModules.Add(oACBatchClass.AssignedQueues.Item(i).Name)
        Next

        Dim iServer1 As Integer = -1
        Dim iServer2 As Integer = -1
        Dim iValidation As Integer = -1

        For i = 0 To lstModules.Count - 1
            If lstModules(i).ToLower = m_IOEMSyncTool.ServerModule.ToLower Then iServer1 = i
            If lstModules(i).ToLower = m_IOEMSyncTool.ServerModule2.ToLower Then iServer2 = i
            If lstModules(i).ToLower = m_IOEMSyncTool.ValidationModule.ToLower Then iValidation = i
        Next

        If iServer1 > -1 And iServer2 > -1 Then
            If iServer1 > iServer2 Then
                sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleBeforeOtherModule, m_IOEMSyncTool.ServerModule2, m_IOEMSyncTool.ServerModule)
            End If

            ' security check
            If iValidation > -1 Then
                If iServer2 > iValidation Then
                    sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleBeforeOtherModule, m_IOEMSyncTool.ValidationModule, m_IOEMSyncTool.ServerModule2)
                End If
            End If

        End If

        If iServer1 < 0 And iServer2 > -1 Then
            sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleMissing, m_IOEMSyncTool.ServerModule)
        End If

        Try
            ' A missing storage string is treated as extraction enabled, so ServerModule alone is
            ' then accepted.
            bDoExtraction = m_oApp.ActiveBatchClass.CustomStorageString("TM.1stServer.DoExtraction").Equals("1")
        Catch ex As Exception
            bDoExtraction = True
        End Try

        If iServer1 > -1 And iServer2 < 0 And bDoExtraction = False Then
            sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.Error2ndSvrMissing, m_IOEMSyncTool.ServerModule, m_IOEMSyncTool.ServerModule2)
        End If

        ' The result depends only on whether sErrorText is non-empty, so callers must pass in an
        ' empty string.
        Return Not (Len(sErrorText) > 0)
    End Function

    ''' <summary>
    ''' Case-insensitive search of the assigned queues. It fills sErrorText with ErrorModuleMissing
    ''' only when no name matches.
    ''' </summary>
    Private Function CheckModuleExists(ByVal oACBatchClass As BatchClass, ByVal sModuleName As String, ByRef sErrorText As String) As Boolean

        Dim i As Integer
        For i = 1 To oACBatchClass.AssignedQueues.Count
            If oACBatchClass.AssignedQueues.Item(i).Name.ToLower = sModuleName.ToLower Then
                Return True
            End If
        Next

        'Required module is missing
        sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleMissing, sModuleName)
        Return False
    End Function

    ''' <summary>
    ''' Returns True immediately when dynamic classifiers in the server are not active. Otherwise,
    ''' when LayoutClassificationType is not 2 a top-level layout classifier file must exist, and
    ''' when ContentClassificationType is not 3 a top-level content classifier file must exist.
    ''' Either failure sets the same message.
    ''' </summary>
    Private Function CheckClassifiersReadyForClassificationOnlineLearningInServer(ByVal cscProject As ICscProject, ByRef errorText As String) As Boolean
        ' Are all classifiers for OL-CTS based Classification default-trained?

        If Not cscProject.ClassificationOnlineLearning.IsUseDynamicClassifiersInServerActive Then Return True

        If cscProject.LayoutClassificationType <> 2 Then
            If cscProject.GetTopLevelLayoutClassifier Is Nothing OrElse _
               Not System.IO.File.Exists(cscProject.GetTopLevelLayoutClassifier.ClassifierFilename) Then
                errorText = My.Resources.clsMailroomAdm_lng.ErrorProjectNotTrainedForClassificationOnlineLearning
                Return False
            End If
        End If

        If cscProject.ContentClassificationType <> 3 Then
            If cscProject.GetTopLevelContentClassifier Is Nothing OrElse _
               Not System.IO.File.Exists(cscProject.GetTopLevelContentClassifier.ClassifierFilename) Then
                errorText = My.Resources.clsMailroomAdm_lng.ErrorProjectNotTrainedForClassificationOnlineLearning
                Return False
            End If
        End If

        Return True
    End Function


#Region "Onlinelearning"

    ''' <summary>
    ''' A queue without the KB module always passes. Otherwise the KB module must come after both
    ''' Validation and the server module. Validation is checked first, so for [Server, KB,
    ''' Validation] only the Validation message is returned. sErrorText is not cleared here, so the
    ''' caller must reset it.
    ''' </summary>
    Private Function CheckModuleQueueForOnlineLearning(ByVal oACBatchClass As BatchClass, ByRef sErrorText As String) As Boolean
        Dim i As Integer

        Dim lstModules As New List(Of String)

        For i = 1 To oACBatchClass.AssignedQueues.Count
            lstModules.Add(oACBatchClass.AssignedQueues.Item(i).Name)
        Next

        Dim iServer As Integer = -1
        Dim iValidation As Integer = -1
        Dim iKBModule As Integer = -1

        For i = 0 To lstModules.Count - 1
            If lstModules(i).ToLower = m_IOEMSyncTool.ServerModule.ToLower Then iServer = i
            If lstModules(i).ToLower = m_IOEMSyncTool.ValidationModule.ToLower Then iValidation = i
            If lstModules(i).ToLower = m_IOEMSyncTool.KBModule.ToLower Then iKBModule = i
        Next

        If iKBModule = -1 Then Return True

        If iValidation > iKBModule Then

            sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleBeforeOtherModule, m_IOEMSyncTool.KBModule, m_IOEMSyncTool.ValidationModule)
        ElseIf iServer > iKBModule Then
            sErrorText = String.Format(My.Resources.clsMailroomAdm_lng.ErrorModuleBeforeOtherModule, m_IOEMSyncTool.KBModule, m_IOEMSyncTool.ServerModule)
        End If


        Return Len(sErrorText) = 0
    End Function

#End Region

    ''' <summary>
    ''' Shows frmMain2 modally and reports any exception through dlgErrorMessage. It then reads
    ''' AscentUpdateNeeded from the shared BatchMappingSetup, which must already have been created,
    ''' before disposing the setup and forcing a collection.
    ''' </summary>
    Private Sub ShowSynchTool(ByRef bCaptureUpdateNeeded As Boolean)
        Dim dlgSynchTool As frmMain2 = Nothing
        Try
            dlgSynchTool = New frmMain2()
            dlgSynchTool.ShowDialog()
        Catch ex As Exception
            dlgErrorMessage.ShowErrorEx(ex, m_IOEMSyncTool.MsgBoxTitle, "", False)
        Finally
            If Not dlgSynchTool Is Nothing Then
                dlgSynchTool.Dispose()
            End If
        End Try

        bCaptureUpdateNeeded = BatchMappingSetup.AscentUpdateNeeded
        BatchMappingSetup.Dispose()
        BatchMappingSetup = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Any difference between the file's current timestamp and the stored value counts as a change,
    ''' including an older timestamp.
    ''' </summary>
    Private Function ProjectHasChanged(ByVal ProjName As String, ByVal LastTimeSavedAsFileTime As Long) As Boolean
        'Request for Tourmalet L-16
        If Kofax.Capture.Mailroom.Common.GetTimeStampAsFileTime(ProjName) = LastTimeSavedAsFileTime Then
            'Project has not changed
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Uses the active batch class's custom data folder for "LCI.Mailroom", creating it if needed.
    ''' It returns an empty string when RecursiveCreatePath reports failure.
    ''' </summary>
    Private Function GetPublishPath() As String
        Dim sPath As String

        sPath = m_oApp.ActiveBatchClass.CustomDataFolder("LCI.Mailroom")

        If FileFunctions.RecursiveCreatePath(sPath) Then
            GetPublishPath = sPath
        Else
            GetPublishPath = ""
        End If
    End Function

    ''' <summary>
    ''' Reads the previous number from the counter file, deletes the file and writes the number plus
    ''' one. It returns the new number padded to eight digits. For example, a file holding 41
    ''' becomes 42 and the result is "00000042". Without the file, the result is "00000001".
    ''' </summary>
    Public Function GetNextUniqueBatchFolderName() As String
        Dim oFile As StreamReader
        Dim Seq As Integer = 0
        Dim sName As String
        sName = Kofax.Capture.Mailroom.Common.DbPath & "\" & BatchIDFile
        If File.Exists(sName) Then
            oFile = File.OpenText(sName)
            Seq = CInt(oFile.ReadToEnd())
            oFile.Close()
            File.Delete(sName)

        End If

        Dim oWriter As StreamWriter
        oWriter = File.CreateText(sName)
        oWriter.WriteLine(CStr(Seq + 1))
        oWriter.Close()
        'Method added to avoid conversion warning when building directory
        Return (Seq + 1).ToString(Format:="00000000")
    End Function

    ''' <summary>
    ''' Reads Mailroom.aex from the capture executable folder line by line and returns the line that
    ''' follows the first exact "[Modules]" line. It returns Nothing if the file does not exist, the
    ''' section header is absent, or the header is the last line.
    ''' </summary>
    Private Function GetTourmaletQueueName() As String
        Dim sLine As String
        If IO.File.Exists(Kofax.Capture.BatchData.ACApplication.ExePath & "\Mailroom.aex") Then
            Using MailroomConfig As TextReader = New StreamReader(Kofax.Capture.BatchData.ACApplication.ExePath & "\Mailroom.aex")
                sLine = MailroomConfig.ReadLine
                While Not sLine Is Nothing
                    If sLine = "[Modules]" Then
                        Return MailroomConfig.ReadLine
                    End If
                    sLine = MailroomConfig.ReadLine
                End While
            End Using
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the reference to the host application and forces a full collection with finalizers.
    ''' The shared oACApp and BatchMappingSetup fields are not touched here.
    ''' </summary>
    Public Sub Dispose()
        m_oApp = Nothing
        GC.Collect(GC.MaxGeneration)
        GC.WaitForPendingFinalizers()
    End Sub

#End Region 'Methods


End Class
