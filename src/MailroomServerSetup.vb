' Adds batch-class setup for a document extraction project to a capture administration host: menu
' entries that open synchronization and property dialogs, checks that run when a batch class is
' published, and copying of the project folder on batch class export and import. The Application
' setter runs first, storing the host in a shared field and registering menus and a project-path
' handler only for one module ID; ActionEvent then dispatches host events by number to the private
' handlers. Project location, GUID, checksum, timestamp and copy flag are kept as custom storage
' strings on the batch class, with project paths UTF-7 encoded, and each handler reads or writes
' these keys. Dialog handlers create a BatchMappingSetup in the shared property and dispose it
' when the dialog closes, while the publish checks take theirs from GetBatchMappingSetup.
Imports System.IO

Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Capture.BatchDef
Imports Kofax.Capture.Backend
Imports Kofax.Capture.Backend.Interfaces
Imports Kofax.Cascade.Project

Imports Kofax.Shared
Imports Kofax.Capture.Statistic.Release.Ui

<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.ProgId("SyncTool_NET.MailroomServerSetup"), _
System.Runtime.InteropServices.Guid("F9688C72-DFA3-406F-AF9C-8882EDEF64E5")> _
Partial Public Class MailroomServerSetup
    Inherits CaptureSetupUserControl

    ''' <summary>
    ''' Host application title, filled in by the constructor and inserted into message box texts
    ''' about the extraction field type.
    ''' </summary>
    Friend Shared CaptureAppTitle As String = String.Empty

#Region "Declarations"

    ''' <summary>
    ''' Shared copy of the host set in the Application setter, so code that has no instance of this
    ''' control can reach the same host.
    ''' </summary>
    Friend Shared SharedAdminApplication As IAdminApplication
    ''' <summary>
    ''' Shared source of menu captions, module queue names, product names and message box titles; it
    ''' is set in the constructor, so any instance built later replaces it.
    ''' </summary>
    Friend Shared OemSyncTool As Kofax.OEM.IOemSyncTool
    ''' <summary>
    ''' Passed to the properties dialog as its backend.
    ''' </summary>
    Private ReadOnly _backend As ICaptureBackend = Kofax.Capture.Backend.CaptureBackend.Default
    ''' <summary>
    ''' Holds a setup only while a dialog opened from a menu is showing; both dialog handlers
    ''' dispose it and set it back to Nothing afterwards.
    ''' </summary>
    Friend Property BatchMappingSetup As BatchMappingSetup

    ''' <summary>
    ''' Caption of the synchronization menu; ActionEvent compares the clicked caption against it.
    ''' </summary>
    Private _menuName As String
    ''' <summary>
    ''' Caption of the extended properties menu, compared in ActionEvent the same way as _menuName.
    ''' </summary>
    Private _menuProperties As String
    ''' <summary>
    ''' Created in the Application setter and kept in this field for the life of the control.
    ''' </summary>
    Private _assemblyResolver As Kofax.Capture.Modules.ModulesAssemblyResolver

    ' Batch ids for export
    Private Const BATCH_ID_FILE = "BatchId.txt"

    ''' <summary>
    ''' Context passed to AddMenu so both menu entries are registered for batch classes.
    ''' </summary>
    Private Const BATCH_CLASS As String = "BatchClass"

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Loads the sync tool resources from the folder that holds this assembly, then caches the host
    ''' title; any failure while loading is thrown again as a new exception that keeps only the
    ''' message.
    ''' </summary>
    Public Sub New()
        Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' Keeps the folder of the assembly, so C:\Bin\Tool.dll gives C:\Bin.
        Dim assemblyFolder As String = System.IO.Path.GetDirectoryName(assemblyLocation)
        Dim oemInfo As New Kofax.OEM.OemInfo()
        Try
            OemSyncTool = oemInfo.InitSyncToolResources(assemblyFolder, assemblyFolder)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        CaptureAppTitle = Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.AppTitle
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Called by the host when it hands over the application; menus, licensing and the project path
    ''' handler are set up only for the one module ID tested here, so other modules just get the
    ''' base setup.
    ''' </summary>
    Public Overrides WriteOnly Property Application() As AdminApplication
        Set(ByVal value As AdminApplication)
            MyBase.Application = value
            ' Stored in a shared field so other code reaches the host through this class.
            SharedAdminApplication = value
            If AdminApplication.ModuleID = "LCI.Mailroom" Then
                ' Remembered so ActionEvent can tell which of the two menus was clicked, since
                ' both arrive only as their caption text.
                _menuName = OemSyncTool.BatchClassMenu

                AdminApplication.AddMenu(OemSyncTool.BatchClassMenu, OemSyncTool.BatchClassMenu, BATCH_CLASS, "")
                _menuProperties = My.Resources.MailroomServerSetup_lng.MenuExtendedSynchonizationSettings
                AdminApplication.AddMenu(_menuProperties, _menuProperties, BATCH_CLASS, "")
                _assemblyResolver = New Kofax.Capture.Modules.ModulesAssemblyResolver()
                Dim lic As CscProjectLicensing
                lic = New CscProjectLicensing
                lic.ActivateLicense("<LICENSEE_NAME>", "endless", "", 0)
                ' Lets other components ask for the active batch class project path; the answer
                ' comes from GetProjectPathForActiveBatchClass below.
                AddHandler ProjectPathHandler.GetProjectPathForActiveBatchClass, AddressOf GetProjectPathForActiveBatchClass
            End If
            ' Runs for every module ID, including those that skipped the block above.
            Culture.UninitializeCulture()
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Dispatches host events by number. Each handled case wraps its work in
    ''' Culture.InitializeCulture and UninitializeCulture, and because of On Error Resume Next a
    ''' failing statement is skipped and the rest of the case, including the uninitialize call,
    ''' still runs.
    ''' </summary>
    Public Overrides Sub ActionEvent(ByVal eventNumber As Integer, ByRef argument As Object, ByRef cancel As Integer)

        On Error Resume Next

        Select Case eventNumber
            ' Publish warnings come only from the module ID checked here; other modules add
            ' nothing.
            Case WizardEvents.OnPublish
                If AdminApplication.ModuleID = "LCI.Mailroom" Then
                    Dim Warnings As New List(Of String)()
                    Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    InternalPublishBatchClassWarnings(Warnings)
                    AddPublishArgs(Warnings, argument)
                    Culture.UninitializeCulture()
                End If

            Case WizardEvents.GetPublishErrors
                ' Add warnings to listbox
                If PublishErrorsGet Then
                    Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    Dim Errors As New List(Of String)()

                    ' The module tested here gets the full project checks; any other module only
                    ' has to have the server module in its queue.
                    If AdminApplication.ModuleID = "LCI.Mailroom" Then
                        InternalPublishBatchClassErrors(Errors)
                    Else
                        Dim s As String = String.Empty
                        If Not CheckModuleExists(AdminApplication.ActiveBatchClass, OemSyncTool.ServerModule, s) Then
                            If s <> String.Empty Then
                                Errors.Add(s)
                            End If
                        End If
                    End If

                    AddPublishArgs(Errors, argument)
                    Culture.UninitializeCulture()

                End If
                ' The flag flips on every pass, so errors are gathered only on every second
                ' call of this event. OnCancel resets it to False, which makes the next pass
                ' skip and the one after it collect.
                PublishErrorsGet = Not PublishErrorsGet

            Case WizardEvents.OnCancel
                ' Also disposes the publish setup so the next publish starts from a fresh one.
                PublishErrorsGet = False
                ClearBatchMappingSetup()

            ' The argument of this event is the caption of the clicked menu entry.
            Case 15
                Dim clickedMenuCaption As String = CStr(argument)
                Select Case clickedMenuCaption
                    Case _menuName
                        Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                        InternalShowSync()
                        Culture.UninitializeCulture()
                    Case _menuProperties
                        Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                        InternalShowProperties()
                        Culture.UninitializeCulture()
                End Select

                'export events
            Case 1017
                Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                If AdminApplication.ModuleID = "LCI.Mailroom" Then
                    ' Copies the project folder to the export folder; a failed copy sets cancel to
                    ' the integer value of True, which in Visual Basic is -1.
                    Dim exportdata As ExportEventArgs = DirectCast(argument, ExportEventArgs)
                    Dim sErrorMessage As String = Nothing
                    If Not InternalExportProject(exportdata.ExportFolder, exportdata.BatchClass, sErrorMessage) Then
                        cancel = CType(True, Integer)
                    End If
                End If
                Culture.UninitializeCulture()
                'import events
            Case 1016
                ' Copies the project files from the import folder into a fresh server folder and
                ' points the batch class at the copy.
                If AdminApplication.ModuleID = "LCI.Mailroom" Then
                    Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    Dim importdata As ImportEventArgs = DirectCast(argument, ImportEventArgs)
                    Dim sErrorMessage As String = Nothing
                    InternalImportProject(importdata.ImportFolder, importdata.BatchClass, sErrorMessage)
                    Culture.UninitializeCulture()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handler for the project path request: returns the decoded value of the TM.ProjectTemp key of
    ''' the active batch class through the ByRef argument.
    ''' </summary>
    Private Sub GetProjectPathForActiveBatchClass(ByRef path As String)
        path = modXML.DoUTF7Decoding(AdminApplication.ActiveBatchClass.CustomStorageString("TM.ProjectTemp"))
    End Sub

    ''' <summary>
    ''' Opens the synchronization properties dialog for the active batch class under a wait cursor;
    ''' properties are synchronized only if the dialog returns True, and the setup is disposed in
    ''' either case.
    ''' </summary>
    Private Sub InternalShowProperties()
        BatchMappingSetup = New BatchMappingSetup(AdminApplication.ActiveBatchClass)

        Dim dlgProperties As New dlgProperties
        Dim oldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        If dlgProperties.ShowSyncProperties(BatchMappingSetup, _backend, Nothing) Then
            BatchMappingSetup.BatchMapping.SynchronizeProperties()
        End If
        dlgProperties.Dispose()
        BatchMappingSetup.Dispose()
        BatchMappingSetup = Nothing

        ' Forces a collection and waits for finalizers so objects dropped with the setup are
        ' finalized before the cursor is restored.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Cursor.Current = oldCursor
    End Sub

    ''' <summary>
    ''' Prepares the sync dialog for the active batch class: records whether its GUID is unique,
    ''' makes sure the ExtractionFieldType field type exists, then shows the dialog and sends F5 if
    ''' the dialog reports that capture data changed.
    ''' </summary>
    Private Sub InternalShowSync()
        BatchMappingSetup = New BatchMappingSetup(AdminApplication.ActiveBatchClass)

        'check if batch class is unique
        Dim guidofActiveBatchClass As String = String.Empty
        Try
            ' A missing GUID key throws; the catch leaves the GUID empty, which
            ' IsBatchClassGuidUnique then reports as not unique.
            guidofActiveBatchClass = AdminApplication.ActiveBatchClass.CustomStorageString("TM.GUID")
        Catch
        End Try
        BatchMappingSetup.IsBatchClassGuidUnique = IsBatchClassGuidUnique(AdminApplication, guidofActiveBatchClass)

        'check if correct fieldtype exists
        Dim bCreateFieldType As Boolean = False
        Dim fieldTypeToUse As IFieldType = Nothing
        If AdminApplication.FieldTypes.Count > 0 Then
            Try
                fieldTypeToUse = AdminApplication.FieldTypes.Item("ExtractionFieldType")
                ' An existing field type that is numeric or shorter than 255 only triggers a
                ' warning; it is still used below.
                If fieldTypeToUse.Numeric Or (fieldTypeToUse.Length < 255) Then
                    MessageBox.Show(String.Format(My.Resources.MailroomServerSetup_lng.WarningFieldTypeProperties, "ExtractionFieldType", CaptureAppTitle), OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                'not found
                bCreateFieldType = True
            End Try
        Else
            ' With no field types at all, Item would not find the name, so creation is chosen
            ' directly.
            bCreateFieldType = True
        End If

        ' create
        If bCreateFieldType Then
            AdminApplication.CreateFieldType("ExtractionFieldType")
            fieldTypeToUse = AdminApplication.FieldTypes.Item("ExtractionFieldType")
            If Not fieldTypeToUse Is Nothing Then
                ' A newly created type gets length 255, which passes the length test above on
                ' later runs.
                fieldTypeToUse.SqlType = 1
                fieldTypeToUse.Length = 255
            End If
        End If

        If Not fieldTypeToUse Is Nothing Then
            BatchMappingSetup.AscentDfltFieldType = fieldTypeToUse
            Dim captureUpdateNeeded As Boolean = False
            ShowSynchTool(captureUpdateNeeded)

            If captureUpdateNeeded Then
                ' Sends an F5 keystroke to the foreground window while waiting for it to be
                ' processed.
                System.Windows.Forms.SendKeys.SendWait("{F5}")
            End If

        Else
            MessageBox.Show(String.Format(My.Resources.MailroomServerSetup_lng.ErrorFieldType, OemSyncTool.ProductName, "ExtractionFieldType", CaptureAppTitle), OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Counts the batch classes whose TM.GUID equals the given GUID; the active class itself counts
    ''' once, so a second match returns False at once. An empty or Nothing GUID returns False
    ''' without searching, and classes whose GUID key cannot be read are skipped. Example: GUIDs A,
    ''' B, A with A given gives False.
    ''' </summary>
    Private Function IsBatchClassGuidUnique(ByVal adminApp As IAdminApplication, ByVal guidOfActiveBatchClass As String) As Boolean

        Dim GuidWithSameValueCounter As Integer
        Dim batchClass As IBatchClass 'search batchClassGuids
        Dim batchClassGuid As String
        If String.IsNullOrEmpty(guidOfActiveBatchClass) Then
            Return False
        Else
            GuidWithSameValueCounter = 0
            ' The batch class collection is indexed from 1 to Count.
            For BatchClassIndex As Integer = 1 To adminApp.BatchClasses.Count
                batchClass = adminApp.BatchClasses.Item(BatchClassIndex)
                Try
                    batchClassGuid = batchClass.CustomStorageString("TM.GUID")
                Catch ex As Exception
                    'Ignore. It probably means that the current batch class has an outdated (or no) project format.
                    Continue For
                End Try
                If batchClassGuid = guidOfActiveBatchClass Then
                    GuidWithSameValueCounter = GuidWithSameValueCounter + 1
                    If GuidWithSameValueCounter > 1 Then Return False
                End If
            Next
            Return True
        End If

    End Function

    ''' <summary>
    ''' Finds the source folder in up to three places and copies it into a new numbered folder under
    ''' the server path. Without a stored project path, or when no candidate folder holds files, it
    ''' returns and nothing changes; a copy error goes into sErrorMessage and the batch class is
    ''' left unchanged.
    ''' </summary>
    Private Sub InternalImportProject(ByVal importFolder As String, ByVal oBatchClass As IBatchClass, ByRef sErrorMessage As String)
        ' Imports a project
        Dim sProjectFilename As String
        Try
            sProjectFilename = modXML.DoUTF7Decoding(oBatchClass.CustomStorageString("TM.ProjectTemp"))
        Catch
            Exit Sub
        End Try
        Dim sProjDirectory = CaptureBackend.Default.CaptureInfo.ServerPath & Path.DirectorySeparatorChar & "TransformationDB" & Path.DirectorySeparatorChar & "ImportedProjects"
        If Not Directory.Exists(sProjDirectory) Then
            Directory.CreateDirectory(sProjDirectory)
        End If

        Dim fiProFilename As New FileInfo(sProjectFilename)
        ' Drops the last four characters of the file name, so Invoice.acp becomes Invoice.
        Dim sProjectName As String = fiProFilename.Name.Substring(0, fiProFilename.Name.Length - 4) '  removes .acp
        sProjectName = sProjDirectory & Path.DirectorySeparatorChar & sProjectName  'path+name
        Dim sProjectFileNameOnly = fiProFilename.Name

        ' get a new GUID/Directory
        Dim iCounter As Integer = 1
        ' Picks the first free suffix: if Invoice_00000001 already exists under ImportedProjects,
        ' the loop moves on and the project goes to Invoice_00000002.
        Do While Directory.Exists(sProjectName & "_" & Format(iCounter, "00000000"))
            iCounter += 1
        Loop
        sProjectName &= "_" & Format(iCounter, "00000000")


        Dim sourceDir As String = Nothing
        Dim importDirectory = New DirectoryInfo(importFolder)
        ' The given folder is used only if it exists and has files directly in it; otherwise two
        ' sibling folders of the import folder are tried in order.
        If (importDirectory.Exists AndAlso importDirectory.GetFiles("*.*").Length > 0) Then
            ' path is entered
            sourceDir = importFolder
        Else
            ' OEM structure
            Dim importDirectory2nd = New DirectoryInfo(importFolder & "\..\KofaxAC7SyncToolCOM.SyncToolCOM.1")
            If (importDirectory2nd.Exists AndAlso importDirectory2nd.GetFiles("*.*").Length > 0) Then
                sourceDir = importDirectory2nd.FullName
            Else
                ' web client structure (5.0)
                Dim importDirectory3rd = New DirectoryInfo(importFolder & "\..\MailroomAdmOCX.CtlAdmin")
                If (importDirectory3rd.Exists AndAlso importDirectory3rd.GetFiles("*.*").Length > 0) Then
                    sourceDir = importDirectory3rd.FullName
                Else
                    Exit Sub
                End If
            End If
        End If

        Try
            CopyAllRecursive(sourceDir, sProjectName)
        Catch ex As Exception
            sErrorMessage = ex.Message
            Exit Sub
        End Try

        ' save new UNC to export folder into batch class
        sProjectFilename = sProjectName & Path.DirectorySeparatorChar & sProjectFileNameOnly
        ' The stored path points into the new folder and keeps the original file name, so later
        ' publishing reads the imported copy.
        oBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(sProjectFilename)
        oBatchClass.CustomStorageString("TM.ProjectImported") = "1"
    End Sub

    ' Export event
    Private Function InternalExportProject(ByVal sFolder As String, ByVal oBatchClass As IBatchClass, ByRef sErrorMessage As String) As Boolean
        ' Copies the whole folder that contains the project file into the export folder. It
        ' returns False with a message when the path key is missing, when the file is not there,
        ' or when copying fails.
        Dim sProjectFilename As String
        Try
            sProjectFilename = modXML.DoUTF7Decoding(oBatchClass.CustomStorageString("TM.ProjectTemp"))
        Catch ex As Exception
            sErrorMessage = My.Resources.MailroomServerSetup_lng.ErrorProjectFileNotExistingForExport_NotSynchronized
            Return False
        End Try
        If Not File.Exists(sProjectFilename) Then
            sErrorMessage = String.Format(My.Resources.MailroomServerSetup_lng.ErrorProjectFileNotExistingForExport, sProjectFilename)
            Return False
        End If
        Dim fiProFilename As New FileInfo(sProjectFilename)
        Try
            CopyAllRecursive(fiProFilename.DirectoryName, sFolder)
        Catch ex As Exception
            sErrorMessage = ex.Message
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Creates the destination, copies subfolders first by recursion and then the files of this
    ''' level, leaving out files with the .lck extension. CopyTo is called without overwrite, so a
    ''' file already present at the destination throws and stops the copy.
    ''' </summary>
    Private Sub CopyAllRecursive(ByVal sPath As String, ByVal sDestPath As String)
        Directory.CreateDirectory(sDestPath)
        Dim di = New DirectoryInfo(sPath)
        Dim dirs() As DirectoryInfo = di.GetDirectories()
        If Not dirs Is Nothing Then
            For Each diOneDir In dirs
                CopyAllRecursive(sPath & Path.DirectorySeparatorChar & diOneDir.Name, sDestPath & Path.DirectorySeparatorChar & diOneDir.Name)
            Next
        End If
        Dim files() As FileInfo = di.GetFiles("*.*")
        If Not files Is Nothing Then
            For Each fiOneFile In files
                If Not fiOneFile.Extension = ".lck" Then
                    fiOneFile.CopyTo(sDestPath & Path.DirectorySeparatorChar & fiOneFile.Name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any class field or folder field has a verification mode other than
    ''' unknown or none; folder levels run from 0 up to GetMaxFolderLevel inclusive.
    ''' </summary>
    Private Function IsVerificationActivated(ByVal oProject As CscProject) As Boolean
        Dim nClassIndex As Integer
        For nClassIndex = 0 To oProject.ClassCount - 1
            Dim oClass As CscClass = oProject.ClassByIndex(nClassIndex)
            Dim nClassFieldsIndex As Integer
            For nClassFieldsIndex = 0 To oClass.Fields.Count - 1
                Dim oFieldToCheck As CscFieldDef = oClass.Fields.ItemByIndex(nClassFieldsIndex)
                'ConditionalAlwaysVerified or ManualVerification = NONE
                If Not (oFieldToCheck.VerificationMode = CscVerificationMode.csVrMethodUnknown) And Not (oFieldToCheck.VerificationMode = CscVerificationMode.csVrMethodNone) Then Return True
            Next
        Next

        ' Check folder fields
        Dim nFolderLevel As Integer
        For nFolderLevel = 0 To oProject.GetMaxFolderLevel()
            Dim oFolderToCheck As CscFolderDef = oProject.FolderByLevel(nFolderLevel)
            Dim nFolderFieldIndex As Integer
            For nFolderFieldIndex = 0 To oFolderToCheck.FolderFields.Count - 1
                Dim oFieldToCheck As CscFolderFieldDef = oFolderToCheck.FolderFields.ItemByIndex(nFolderFieldIndex)
                'ConditionalAlwaysVerified or ManualVerification = NONE
                If Not (oFieldToCheck.VerificationMode = CscVerificationMode.csVrMethodUnknown) And Not (oFieldToCheck.VerificationMode = CscVerificationMode.csVrMethodNone) Then Return True
            Next
        Next
        Return False

    End Function
    ''' <summary>
    ''' True when at least one class reports fields to correct.
    ''' </summary>
    Private Function IsCorrectionActivated(ByVal oProject As CscProject) As Boolean
        Dim nClassIndex As Integer
        For nClassIndex = 0 To oProject.ClassCount - 1
            Dim oClass As CscClass = oProject.ClassByIndex(nClassIndex)
            If oClass.HasFieldsToCorrect Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Queue names are compared case-sensitively here, while CheckModuleExists and the queue-order
    ''' checks compare in lower case.
    ''' </summary>
    Private Function IsInModuleQueue(ByVal batchClass As IBatchClass, ByVal sModuleName As String) As Boolean
        For lQueueIndex As Integer = 1 To batchClass.AssignedQueues.Count
            If batchClass.AssignedQueues.Item(lQueueIndex).Name = sModuleName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds warnings, not errors, for mismatches between the project settings and the modules
    ''' queued in the active batch class; nothing is added when the project is not loaded.
    ''' </summary>
    Private Sub InternalPublishBatchClassWarnings(ByVal warnings As List(Of String))
        'check if there are warnings - e.g. if KB is actiave but KBModul not in queue
        Dim BMS As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)

        If BMS.ProjectIsLoaded Then

            ' Online learning and the knowledge base module should go together: enabled without
            ' the module warns, and the module queued without online learning also warns.
            Dim isKBModuleInQueue As Boolean = IsInModuleQueue(AdminApplication.ActiveBatchClass, OemSyncTool.KBModule)

            'Check KBModule
            If BMS.Project.OLEnabled Then
                If Not isKBModuleInQueue Then
                    warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningModuleForOnlineLearningNotInQueue, OemSyncTool.ProductNameProjectBuilder, OemSyncTool.KBModule))
                End If
            ElseIf isKBModuleInQueue Then
                warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningKBModuleInQueueButOLNotActive, OemSyncTool.KBModule, OemSyncTool.ProductNameProjectBuilder))
            End If

            'Check Correction 
            If Not IsInModuleQueue(AdminApplication.ActiveBatchClass, OemSyncTool.CorrectionModule) Then
                If IsCorrectionActivated(BMS.Project) Then
                    warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningCorrectionFieldsInProject_NoCorrectionInQueue, OemSyncTool.CorrectionModule, OemSyncTool.ProductNameProjectBuilder))
                End If
            Else
                If Not IsCorrectionActivated(BMS.Project) Then
                    warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningNoCorrectionFieldsInProject, OemSyncTool.CorrectionModule, OemSyncTool.ProductNameProjectBuilder))
                End If
            End If

            'Check Verification
            If Not IsInModuleQueue(AdminApplication.ActiveBatchClass, OemSyncTool.VerificationModule) Then
                If IsVerificationActivated(BMS.Project) Then
                    warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningVerificationFieldsInProject_NoVerificationInQueue, OemSyncTool.VerificationModule, OemSyncTool.ProductNameProjectBuilder))
                End If
            Else
                If Not IsVerificationActivated(BMS.Project) Then
                    warnings.Add(String.Format(My.Resources.MailroomServerSetup_lng.WarningNoVerificationFieldsInProject, OemSyncTool.VerificationModule, OemSyncTool.ProductNameProjectBuilder))
                End If
            End If

            Dim requiredCaptureVersion As Boolean
            Dim message = Kofax.Mailroom.Common.ConfigurationSetHelper.GetConfigSetLogMessage(Kofax.Capture.Backend.CaptureBackend.Default.Configuration.ActiveConfigurationSet, BMS.Project.ActiveConfigurationSet, requiredCaptureVersion)
            ' The configuration set message is added only when the helper also sets
            ' requiredCaptureVersion to True.
            If requiredCaptureVersion AndAlso Not String.IsNullOrEmpty(message) Then
                warnings.Add(message)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the publish checks for the active batch class. Missing project data, a missing file, a
    ''' missing or duplicate GUID, a failed load or a changed project each add one error and stop;
    ''' folder mapping, queue order and online learning problems are all collected and only block
    ''' the final project copy.
    ''' </summary>
    Private Sub InternalPublishBatchClassErrors(ByVal errors As List(Of String))
        'Create a project from the settings of the batchClass
        Dim sProjectFileName As String
        Dim nProjectLastSavedFileTime As Long
        Dim oProject As CscProject
        Dim message As String

        Try 'get project filename
            sProjectFileName = modXML.DoUTF7Decoding(AdminApplication.ActiveBatchClass.CustomStorageString("TM.ProjectTemp"))

            'get time stamp of project when project was last saved
            nProjectLastSavedFileTime = CType(AdminApplication.ActiveBatchClass.CustomStorageString("TM.ProjectLastSaved"), Long)

        Catch ex As Exception
            errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErroNoProject)
            Return
        End Try

        If Not File.Exists(sProjectFileName) Then
            errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErrorInvalidProjectFile)
            Exit Sub
        End If

        Dim guidOfActiveBatchClass As String = ""
        Try
            guidOfActiveBatchClass = AdminApplication.ActiveBatchClass.CustomStorageString("TM.GUID")
        Catch
        End Try
        If Len(guidOfActiveBatchClass) = 0 Then
            errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErrorApplicationVersion)
            Exit Sub
        End If

        If Not IsBatchClassGuidUnique(AdminApplication, guidOfActiveBatchClass) Then
            errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErrorDuplicateBatchClassGuid)
            Exit Sub
        End If

        Dim BMS As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)

        If BMS.Project Is Nothing Then
            errors.Add(String.Format("{0}: {1} {2}", OemSyncTool.ProductName, My.Resources.MailroomServerSetup_lng.ErrorDuringProjectLoad, BMS.ProjectLoadErrors))
            Exit Sub
        End If

        Dim bSkipCheckSumTest As Boolean = False
        Dim bInCheckSumProblem As Boolean = False
        Dim nStoredCheckSum As Integer
        Try
            ' A missing or non-numeric checksum falls back to comparing the project file's
            ' timestamp. Then bSkipCheckSumTest is set to True, which skips the checksum test
            ' below.
            nStoredCheckSum = CType(AdminApplication.ActiveBatchClass.CustomStorageString("TM.ProjectCheckSum"), Integer)
        Catch ex As Exception
            bInCheckSumProblem = True
        End Try

        If bInCheckSumProblem Then
            'check if project have changed by comparing the timestamp of the project file
            If ProjectHasChanged(sProjectFileName, nProjectLastSavedFileTime) Then
                errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErrorProjectChanged)
                Exit Sub
            End If
            bSkipCheckSumTest = True
        End If

        If Not bSkipCheckSumTest Then  'do checksum test
            Try
                ' Allows a difference of up to 2: a stored 1000 passes against 1002 and fails
                ' against 1003.
                If Math.Abs(nStoredCheckSum - BMS.Project.ProjectCheckSum) > 2 Then
                    errors.Add(OemSyncTool.ProductName & ": " & My.Resources.MailroomServerSetup_lng.ErrorProjectChanged)
                    Exit Sub
                End If
            Catch ex As Exception
                errors.Add(ex.Message)
                Exit Sub
            End Try
        End If


        ' Check and create folder paths
        Dim bAbortBatchClassPublish As Boolean = False
        Dim bDoCopy As Boolean
        Try
            ' A missing copy flag is written back as "1" and copying is chosen.
            bDoCopy = BoolConverter.Convert(AdminApplication.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT"))
        Catch ex As Exception
            'In the context of the Capture Configuration Manager, the project path is written directly to the projectFilePath storageKey and not to the publishValuesKey.
            AdminApplication.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT") = "1"
            bDoCopy = True
        End Try

        message = BMS.GetPublishErrorForFolderMapping()
        If Len(message) > 0 Then
            errors.Add(OemSyncTool.ProductName & ": " & message)
            bAbortBatchClassPublish = True
        End If

        'check if server 2 module is in queue
        message = ""
        ' The message starts empty because CheckServerModuleQueue reports success only when it
        ' leaves its message empty.
        If Not CheckServerModuleQueue(AdminApplication.ActiveBatchClass, message) Then
            If Len(message) > 0 Then
                errors.Add(message)
                bAbortBatchClassPublish = True
            End If
        End If

        oProject = BMS.Project
        If oProject.OLEnabled Then
            ' The online learning folder must exist and take a test file.
            If Not Directory.Exists(BMS.Project.OLPath) Then
                message = String.Format(My.Resources.MailroomServerSetup_lng.ErrorOLPathNotAvailable, BMS.Project.OLPath)
                errors.Add(message)
                bAbortBatchClassPublish = True
            Else
                Try
                    CreateTestFile(oProject.OLPath)
                Catch ex As Exception
                    errors.Add(String.Format(My.Resources.MailroomServerSetup_lng.ErrorOLPathNotWritable, ex.Message))
                    bAbortBatchClassPublish = True
                End Try
            End If

            message = ""
            If Not CheckModuleQueueForOnlineLearning(AdminApplication.ActiveBatchClass, message) Then
                errors.Add(message)
                bAbortBatchClassPublish = True
            End If
            If Not bAbortBatchClassPublish Then
                ' Runs only when no error has been found so far, since it expects a valid setup.
                If Not CheckClassifiersReadyForClassificationOnlineLearningInServer(BMS.Project, message) Then
                    If Len(message) > 0 Then
                        errors.Add(message)
                        bAbortBatchClassPublish = True
                    End If
                End If
            End If

            If Not bAbortBatchClassPublish Then
                If oProject.ClassificationOnlineLearning.IsUseDynamicClassifiersInServerActive() Then
                    Try
                        ' Publishing the dynamic classifiers is the last step of the online
                        ' learning branch and runs only if nothing failed before it.
                        Kofax.Mailroom.NewSamples.OnlineLearningPublisher.Publish(oProject)
                    Catch ex As Exception
                        errors.Add(String.Format(My.Resources.MailroomServerSetup_lng.ContentCTSPublishFailed, ex.Message))
                        bAbortBatchClassPublish = True
                    End Try
                End If
            End If
        End If

        'Set the actual capture version to project
        BMS.BatchMapping.SetCaptureVersion()

        'Copy project
        If Not bAbortBatchClassPublish Then
            ' Without copying, the batch class points at the original project file by its full
            ' path.
            If Not bDoCopy Then
                AdminApplication.ActiveBatchClass.CustomStorageString("TM.Project") = modXML.DoUTF7Encoding(sProjectFileName)
            Else
                Try 'delete project folder and all files in it
                    Dim publishPath As String = GetPublishPath()
                    ' The old publish folder is deleted with its contents and created again so no
                    ' files from an earlier publish remain; if GetPublishPath returns an empty
                    ' string, Delete throws and the message is added as an error.
                    Directory.Delete(publishPath, True)

                    'create project folder and copy project
                    Directory.CreateDirectory(publishPath)

                    BMS.Project.Copy(publishPath)

                    ' Keeps the file name, so C:\Proj\Invoice.acp gives Invoice.acp.
                    Dim sProjectName As String = System.IO.Path.GetFileName(sProjectFileName)

                    ' After copying, only the file name is stored, since the project now lives in
                    ' the batch class data folder.
                    AdminApplication.ActiveBatchClass.CustomStorageString("TM.Project") = modXML.DoUTF7Encoding(sProjectName)

                Catch ex As Exception
                    errors.Add(ex.Message)
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks that the folder is writable by creating test.txt in it, closing it and deleting it;
    ''' any I/O exception goes to the caller, which reports the folder as not writable.
    ''' </summary>
    Private Sub CreateTestFile(ByVal ollPath As String)
        ' Create or overwrite the file. 
        Dim fs As StreamWriter = File.CreateText(ollPath & "\test.txt")
        If fs IsNot Nothing Then
            fs.Close()
        End If
        File.Delete(ollPath & "\test.txt")
    End Sub

    ''' <summary>
    ''' Checks the order of the two server modules and validation in the queue list. Each failed
    ''' rule overwrites sErrorText, so only the last one found is reported, and the function returns
    ''' True only when sErrorText is still empty, which relies on the caller passing it empty.
    ''' Example: Validation, Server, Server2 puts Server2 after validation and fails.
    ''' </summary>
    Private Function CheckServerModuleQueue(ByVal batchClass As IBatchClass, ByRef sErrorText As String) As Boolean
        'Get all QueueNames as a list of strings
        Dim Queues As New List(Of String)()
        For lQueueIndex As Integer = 1 To batchClass.AssignedQueues.Count
            Queues.Add(batchClass.AssignedQueues.Item(lQueueIndex).Name)
        Next

        Dim ModuleIndex As Integer = -1
        Dim Module2Index As Integer = -1
        Dim ValidationIndex As Integer = -1
        For i As Integer = 0 To Queues.Count - 1
            ' Names are compared in lower case, and a name found twice keeps the later position.
            If Queues.Item(i).ToLower = OemSyncTool.ServerModule.ToLower Then
                ModuleIndex = i
            End If
            If Queues.Item(i).ToLower = OemSyncTool.ServerModule2.ToLower Then
                Module2Index = i
            End If
            If Queues.Item(i).ToLower = OemSyncTool.ValidationModule.ToLower Then
                ValidationIndex = i
            End If

        Next
        'Check if positions are correct
        If (ModuleIndex > -1) And Module2Index > -1 Then
            'Check if ServerModule2 is after ServerModule
            If ModuleIndex > Module2Index Then
                sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleBeforeOtherModule, OemSyncTool.ServerModule2, OemSyncTool.ServerModule)
            End If
            If ((ValidationIndex > -1)) Then
                'Check if ServerModule2 is before Validation
                If Module2Index > ValidationIndex Then
                    sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleBeforeOtherModule, OemSyncTool.ValidationModule, OemSyncTool.ServerModule2)
                End If
            End If
        End If

        ' If servermodule2 exists but server module doesn't exists
        If (ModuleIndex < 0) And (Module2Index > -1) Then
            sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleMissing, OemSyncTool.ServerModule)
        End If

        'Test if ServerModule2 exists if ServerModule exists and ServerModule2 is not optional => Publish FAILS
        Dim bDoExtraction As Boolean
        Try
            bDoExtraction = BoolConverter.Convert(AdminApplication.ActiveBatchClass.CustomStorageString("TM.1stServer.DoExtraction"))
        Catch ex As Exception
            ' A missing flag counts as True, so the second server module may then be absent.
            bDoExtraction = True ''info default value if no flag is found
        End Try

        If ModuleIndex > -1 And Module2Index < 0 And bDoExtraction = False Then
            sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.Error2ndSvrMissing, OemSyncTool.ServerModule, OemSyncTool.ServerModule2)
        End If

        Return Len(sErrorText) = 0
    End Function

    ''' <summary>
    ''' Case-insensitive search of the assigned queues; the error text is set only when the module
    ''' is missing.
    ''' </summary>
    Private Function CheckModuleExists(ByVal batchClass As IBatchClass, ByVal sModuleName As String, ByRef sErrorText As String) As Boolean

        For lQueueIndex As Integer = 1 To batchClass.AssignedQueues.Count
            If batchClass.AssignedQueues.Item(lQueueIndex).Name.ToLower = sModuleName.ToLower Then
                Return True
            End If
        Next

        sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleMissing, sModuleName)
        Return False

    End Function

    ''' <summary>
    ''' Returns True when dynamic classifiers in the server are not in use. Otherwise both the
    ''' layout and the content classifier must exist with their file on disk, unless that
    ''' classification type equals the value compared in its test; both cases set the same error
    ''' text.
    ''' </summary>
    Private Function CheckClassifiersReadyForClassificationOnlineLearningInServer(ByVal cscProject As ICscProject, ByRef errorText As String) As Boolean

        If Not cscProject.ClassificationOnlineLearning.IsUseDynamicClassifiersInServerActive() Then
            Return True
        End If

        If cscProject.LayoutClassificationType <> CType(2, CscLayoutClassificatonType) AndAlso (cscProject.GetTopLevelLayoutClassifier() Is Nothing OrElse Not File.Exists(cscProject.GetTopLevelLayoutClassifier().ClassifierFilename)) Then
            errorText = My.Resources.MailroomServerSetup_lng.ErrorProjectNotTrainedForClassificationOnlineLearning
            Return False
        End If

        If cscProject.ContentClassificationType <> CType(3, CscContentClassificationType) AndAlso (cscProject.GetTopLevelContentClassifier() Is Nothing OrElse Not File.Exists(cscProject.GetTopLevelContentClassifier().ClassifierFilename)) Then
            errorText = My.Resources.MailroomServerSetup_lng.ErrorProjectNotTrainedForClassificationOnlineLearning
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' With no knowledge base module queued this always passes. Otherwise a validation module after
    ''' it is reported first, and only if that is fine is a server module after it checked; True
    ''' means no error text was set.
    ''' </summary>
    Private Function CheckModuleQueueForOnlineLearning(ByVal batchClass As IBatchClass, ByRef sErrorText As String) As Boolean
        'Get all QueueNames as a list of strings
        Dim Queues As New List(Of String)()
        For lQueueIndex As Integer = 1 To batchClass.AssignedQueues.Count
            Queues.Add(batchClass.AssignedQueues.Item(lQueueIndex).Name)
        Next

        Dim ModuleIndex As Integer = -1
        Dim ValidationIndex As Integer = -1
        Dim KBModuleIndex As Integer = -1
        For i As Integer = 0 To Queues.Count - 1
            If Queues.Item(i).ToLower = OemSyncTool.ServerModule.ToLower Then
                ModuleIndex = i
            End If
            If Queues.Item(i).ToLower = OemSyncTool.ValidationModule.ToLower Then
                ValidationIndex = i
            End If

            If Queues.Item(i).ToLower = OemSyncTool.KBModule.ToLower Then
                KBModuleIndex = i
            End If

        Next

        If KBModuleIndex = -1 Then
            Return True
        Else
            'Check if positions are correct
            'Check if ValidationModule is after KBModule
            If ValidationIndex > KBModuleIndex Then
                sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleBeforeOtherModule, OemSyncTool.KBModule, OemSyncTool.ValidationModule)
            ElseIf ModuleIndex > KBModuleIndex Then
                sErrorText = String.Format(My.Resources.MailroomServerSetup_lng.ErrorModuleBeforeOtherModule, OemSyncTool.KBModule, OemSyncTool.ServerModule)
            End If
            Return (Len(sErrorText) = 0)
        End If
    End Function

    ''' <summary>
    ''' Shows the sync dialog for the current setup and always disposes the dialog, even when it
    ''' threw; the error is shown instead of rethrown. CaptureUpdateNeeded is read before the setup
    ''' is disposed and cleared.
    ''' </summary>
    Private Sub ShowSynchTool(ByRef captureUpdateNeeded As Boolean)
        Dim dlgSynchTool As frmMain2 = Nothing
        Try
            dlgSynchTool = New frmMain2
            'Set Params
            dlgSynchTool.BatchMappingSetup = BatchMappingSetup
            'Show Form
            dlgSynchTool.ShowDialog()
        Catch ex As Exception
            dlgErrorMessage.ShowErrorEx(ex, OemSyncTool.MsgBoxTitle, "")
        Finally
            If Not dlgSynchTool Is Nothing Then
                dlgSynchTool.Dispose()
            End If
        End Try

        captureUpdateNeeded = BatchMappingSetup.CaptureUpdateNeeded
        BatchMappingSetup.Dispose()
        BatchMappingSetup = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private Function ProjectHasChanged(ByVal projName As String, ByVal lastTimeSavedAsFileTime As Long) As Boolean
        ' Any difference from the stored file time, earlier or later, counts as a change.
        If Kofax.Capture.Mailroom.Common.[Global].GetTimeStampAsFileTime(projName) = lastTimeSavedAsFileTime Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the batch class data folder for the module ID, creating it if needed, or an empty
    ''' string if it cannot be created.
    ''' </summary>
    Private Function GetPublishPath() As String
        ' get new folder and create it
        Dim oBatchClass = AdminApplication.ActiveBatchClass
        Dim sPath = oBatchClass.CustomDataFolder("LCI.Mailroom")
        Try
            Directory.CreateDirectory(sPath)
        Catch ex As Exception
            Return ""
        End Try

        Return sPath
    End Function

    ''' <summary>
    ''' Keeps a running counter in a file in the database folder: it reads the last number, replaces
    ''' the file with number + 1 and returns that value padded to eight digits. Without the file it
    ''' starts at 0, so the first call returns 00000001, and a file holding 41 gives 00000042.
    ''' </summary>
    Public Function GetNextUniqueBatchFolderName() As String
        Dim batchId As Integer = 0
        Dim sPath As String = Kofax.Capture.Mailroom.Common.[Global].DbPath() & "\" & BATCH_ID_FILE
        If File.Exists(sPath) Then
            Dim sr As StreamReader = File.OpenText(sPath)
            batchId = CType(sr.ReadToEnd(), Integer)
            sr.Close()
            File.Delete(sPath)
        End If
        Dim sw As StreamWriter = File.CreateText(sPath)
        sw.WriteLine(CStr(batchId + 1))
        sw.Close()

        Return (batchId + 1).ToString("00000000")
    End Function

#End Region

End Class
