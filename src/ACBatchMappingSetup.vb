' Links a capture batch class to a CscProject whose path is decoded from the batch class's
' "TM.ProjectTemp" custom storage string, and keeps the mapping between the two in an
' ACBatchMapping. New loads that project and initializes the mapping in recover mode. The
' mapping's events are handled here: they fill two sorted lists of document and folder class data
' keyed by lower-cased name, attach form types to their document class, hand the project back on
' request and update the shared sync flag. Callers then add, look up, rename uniquely, prune or
' remove class data, check folder mappings before publishing, and call ResetProject, UnloadProject
' or Dispose to replace or drop the project state.
Option Strict On
Option Explicit On 

Imports System.IO

Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Cascade.Project


Public Class ACBatchMappingSetup

    ''' <summary>
    ''' The batch class given to New; the project path, the batch class name and its document and
    ''' folder class collections are all read from it.
    ''' </summary>
    Private m_ACBatchClass As AscentCaptureAdminMod.BatchClass
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its setup, project and sync events.
    ''' UnloadProject sets it to Nothing.
    ''' </summary>
    Private WithEvents m_oACBatchMapping As ACBatchMapping
    ''' <summary>
    ''' Exposed read-only through RecoverProject; only this initializer assigns it in this class.
    ''' </summary>
    Private m_bRecover As Boolean = True
    Private m_AscentUpdateNeeded As Boolean = False
    Private m_oProject As CscProject
    Private m_ProjectFilename As String
    ''' <summary>
    ''' Tracks whether m_oProject is non-null after the most recent load, reset or unload.
    ''' </summary>
    Private m_bProjectIsLoaded As Boolean
    ''' <summary>
    ''' Holds the errors reported by LoadProject or the message of an exception caught while
    ''' loading; each load, reset and unload empties it first.
    ''' </summary>
    Private m_ProjectLoadErrors As String
    Private m_AscentDfltFieldType As AscentCaptureAdminMod.FieldType
    ''' <summary>
    ''' Set through the SyncNeeded property, by AddResultMappingForClass, by ResetProject when
    ''' starting fresh, and directly by the mapping's SyncNeeded event.
    ''' </summary>
    Private m_bSyncNeeded As Boolean = False


    ''' <summary>
    ''' Sizes the assigned folder class list to the project's folder depth. For example, a project
    ''' max folder level of 2 gives MaxFolderLevel 3; a list of 5 entries then loses its last 2, and
    ''' a list of 1 entry gains 2 empty strings. With foldering off the level becomes 0 and the list
    ''' is emptied. With no project nothing changes.
    ''' </summary>
    Private Sub UpdateFolderInfoFromProject()
        Dim lMaxFolderLevel As Integer

        If Not m_oProject Is Nothing Then
            If m_oProject.FolderingEnabled Then
                lMaxFolderLevel = m_oProject.GetMaxFolderLevel
                m_oACBatchMapping.MaxFolderLevel = lMaxFolderLevel + 1
                If BatchMapping.GetAssignedFolderClasses.Count > m_oACBatchMapping.MaxFolderLevel Then
                    Do While BatchMapping.GetAssignedFolderClasses.Count > m_oACBatchMapping.MaxFolderLevel
                        ' Entries are removed from the end, so the assignments for the lower
                        ' levels are kept.
                        BatchMapping.GetAssignedFolderClasses.RemoveAt(BatchMapping.GetAssignedFolderClasses.Count - 1)
                    Loop
                ElseIf BatchMapping.GetAssignedFolderClasses.Count < m_oACBatchMapping.MaxFolderLevel Then
                    Do While BatchMapping.GetAssignedFolderClasses.Count < m_oACBatchMapping.MaxFolderLevel
                        ' An empty string marks a level with no folder class assigned;
                        ' GetPublishErrorForFolderMapping reports such levels.
                        BatchMapping.GetAssignedFolderClasses.Add("")
                    Loop
                End If
            Else
                m_oACBatchMapping.MaxFolderLevel = 0
                BatchMapping.GetAssignedFolderClasses.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks only at the batch field mappings of the setup that is passed in, not at this
    ''' instance's mappings.
    ''' </summary>
    Private Function BatchFieldExistsOverall(ByVal FieldName As String, ByVal oBatchClass As ACBatchMappingSetup) As Boolean
        Return oBatchClass.BatchMapping.BatchFieldMappings.ContainsKey(FieldName)
    End Function


    ''' <summary>
    ''' The AssemblyResolve handler is registered before the project is loaded, and Dispose removes
    ''' the same handler.
    ''' </summary>
    Public Sub New(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass)
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        m_ACBatchClass = oACBatchClass

        ' The mapping has to exist before InternalLoadProject, which sets its MaxFolderLevel and
        ' calls InitializeMapping on it. The class data lists are field initializers, so they
        ' already exist at this point.
        m_oACBatchMapping = New ACBatchMapping(oACBatchClass)

        InternalLoadProject()
    End Sub

    ''' <summary>
    '''   Releases resources.
    ''' </summary>
    Public Sub Dispose()
        ' release the referenced project
        If m_oProject IsNot Nothing Then
            ' The project is cleared and its COM reference released; setting the field to Nothing
            ' makes a second Dispose skip this block.
            Call m_oProject.Clear()
            Runtime.InteropServices.Marshal.ReleaseComObject(m_oProject)
            m_oProject = Nothing
        End If
        ' Uses the same AddressOf target as New; without it the AppDomain would keep a reference
        ' to this instance through the event.
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
    End Sub

    ''' <summary>
    ''' Returns the default localized display name of the global column, or an empty string when the
    ''' ID is unknown. It reads the Project property, so a project must be loaded.
    ''' </summary>
    Friend Function GetGlobalColName(ByVal nGlobalColID As Integer) As String
        If Project.GlobalColumns.ItemExists(nGlobalColID) Then
            Return Project.GlobalColumns.ItemByID(nGlobalColID).DisplayNameLocalizations.Default
        Else
            Return ""
        End If
    End Function

    Public ReadOnly Property BatchMapping() As ACBatchMapping
        Get
            Return m_oACBatchMapping
        End Get
    End Property

    Public ReadOnly Property RecoverProject() As Boolean
        Get
            Return m_bRecover
        End Get
    End Property

    Public ReadOnly Property ProjectFilename() As String
        Get
            Return m_ProjectFilename
        End Get
    End Property

    Public ReadOnly Property AlreadySynchronized() As Boolean
        Get
            ' True whenever a non-empty project path was read from custom storage, even if the
            ' file was missing or failed to load. A Nothing filename has Len 0, so it gives False.
            Return (Len(m_ProjectFilename) > 0)
        End Get
    End Property

    Public Property SyncNeeded() As Boolean
        Get
            Return m_bSyncNeeded
        End Get
        Set(ByVal bValue As Boolean)
            m_bSyncNeeded = bValue
        End Set
    End Property

    ''' <summary>
    ''' Truncates the name to 32 characters and trims it. If that name is taken in oBatchClass's
    ''' batch field mappings, it asks GetObjectNameWithMaxLength32 for a name built from counter 1,
    ''' then 2, and so on, until one is free. For example, if the base name and the counter-1 name
    ''' both exist, the counter-2 name is returned.
    ''' </summary>
    Friend Function GetNextUniqueBatchFieldName(ByVal FieldName As String, ByVal oBatchClass As ACBatchMappingSetup) As String
        Dim nCount As Integer
        Dim sName As String

        nCount = 1
        ' Truncation happens before any check, so the existence test and the generator both use
        ' the shortened base. Trim can make a 32-character name shorter still when it ends in
        ' spaces.
        If Len(FieldName) > 32 Then
            FieldName = FieldName.Substring(0, 32).Trim
        End If

        If BatchFieldExistsOverall(FieldName, oBatchClass) Then
            sName = GetObjectNameWithMaxLength32(FieldName, nCount)
            Do While BatchFieldExistsOverall(sName, oBatchClass)
                nCount = nCount + 1
                sName = GetObjectNameWithMaxLength32(FieldName, nCount)
            Loop
            Return sName
        Else
            Return FieldName
        End If
    End Function

    Friend Function GetDocClassDataCount() As Integer
        Return m_oDocClasses.Count
    End Function

    ''' <summary>
    ''' The class must already have a field mapping, because the lookup result is dereferenced
    ''' without a check.
    ''' </summary>
    Friend Function GetClassificationResultIndexField(ByVal DocClassName As String) As String
        Dim ACDocClassFieldMapping As ACDocClassFieldMapping

        ACDocClassFieldMapping = m_oACBatchMapping.GetDocClassFieldMapping(DocClassName.ToLower)

        Return ACDocClassFieldMapping.ClsResultField
    End Function

    Friend Sub CheckFolderMappingConsistency()
        ' checks that all assigned folder classes in the folder hierarchy are actually defined for the batch class
        ' if not they will be removed (typically happens after folder recovery, when an assigned folder class
        '  on some level is not used anymore on the same level in the project)
        Dim sClassName As String
        Dim i As Integer

        ' Starts at level 1, so the entry at index 0 is never checked. With MaxFolderLevel 3, only
        ' levels 1 and 2 are examined.
        For i = 1 To BatchMapping.MaxFolderLevel - 1
            sClassName = BatchMapping.AssignedACFolderClass(i)
            If Len(sClassName) > 0 Then
                If Not m_oFolderClasses.ContainsKey(sClassName.ToLower) Then
                    BatchMapping.AssignedACFolderClass(i) = ""
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves a document class from its old form type to a new one. An identical name, compared
    ''' case-sensitively, means there is nothing to do. Otherwise the class is removed from the
    ''' first document class data holding the old form type, added to the first one holding the new
    ''' form type, and the setup is marked for sync.
    ''' </summary>
    Friend Sub AddResultMappingForClass(ByVal FTName As String, ByVal ClassName As String, ByVal OldFormTypeName As String)
        Dim i As Integer

        ' the result mapping is always by form type
        ' add a result mapping between form type and document class for a document class
        ' the result mapping information is stored in ACBatchMapping -- as dictionary SortedList(Of string, ACResultMapping)

        If FTName = OldFormTypeName Then
            Exit Sub
        End If

        ' if the document class had been mapped to a diff form type remove this mapping
        For i = 0 To m_oDocClasses.Count - 1
            ' Exit For limits each step to at most one document class data entry.
            If m_oDocClasses.Values(i).FormTypeDataExists(OldFormTypeName) Then
                m_oDocClasses.Values(i).RemoveClassFromMapping(OldFormTypeName, ClassName)
                Exit For
            End If
        Next i

        For i = 0 To m_oDocClasses.Count - 1
            If m_oDocClasses.Values(i).FormTypeDataExists(FTName) Then
                m_oDocClasses.Values(i).AddResultMappingForClass(FTName, ClassName)
                Exit For
            End If
        Next i

        SyncNeeded = True
    End Sub

    ''' <summary>
    ''' Linear search in sorted key order; it returns the first document class data that holds the
    ''' form type name, or Nothing if none does.
    ''' </summary>
    Friend Function GetDocClassDataByFormTypeName(ByVal FTName As String) As clsDocClassData
        Dim i As Integer

        For i = 0 To m_oDocClasses.Count - 1
            If m_oDocClasses.Values(i).FormTypeDataExists(FTName) Then
                Return m_oDocClasses.Values(i)
            End If
        Next i

        GetDocClassDataByFormTypeName = Nothing
    End Function

    Friend Sub AddDocClassData(ByVal oDocClassData As clsDocClassData)
        Dim ACDocClassFieldMapping As ACDocClassFieldMapping

        ' Keyed by the lower-cased name, so names that differ only in case collide, and a
        ' duplicate raises an exception from Add.
        m_oDocClasses.Add(oDocClassData.Name.ToLower, oDocClassData)

        ACDocClassFieldMapping = m_oACBatchMapping.GetDocClassFieldMapping(oDocClassData.Name.ToLower)
        ' The mapping is looked up by the lower-cased name as well, so an existing mapping under
        ' any casing prevents a second one.
        If Not oDocClassData.ExistsInAC AndAlso ACDocClassFieldMapping Is Nothing Then
            ' if the document class does not exist we still have to add an empty field mapping
            ' so that there will be a merge rule for this document class in the published project
            m_oACBatchMapping.FieldMappings.Add(oDocClassData.Name.ToLower, New ACDocClassFieldMapping(oDocClassData.Name))
        End If
    End Sub

    ''' <summary>
    ''' Lower-casing makes the lookup case-insensitive; a missing name returns Nothing instead of
    ''' throwing.
    ''' </summary>
    Friend Function GetDocClassData(ByVal sDocClassName As String) As clsDocClassData
        If m_oDocClasses.ContainsKey(sDocClassName.ToLower) Then
            Return m_oDocClasses.Item(sDocClassName.ToLower)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Index is zero-based in sorted key order; an index outside the list throws.
    ''' </summary>
    Friend Function GetDocClassData(ByVal Index As Integer) As clsDocClassData
        Return m_oDocClasses.Values(Index)
    End Function

    ''' <summary>
    ''' Removing a key that is absent does nothing. The result mappings are then matched on
    ''' DocumentClassName by exact, case-sensitive equality with the name as passed, unlike the
    ''' lower-cased key removal.
    ''' </summary>
    Friend Sub RemoveDocClassData(ByVal sDocClassName As String)
        Dim lIndex As Integer
        m_oDocClasses.Remove(sDocClassName.ToLower)

        ' if there exist any result mappings related to this document class - remove them
        For lIndex = m_oACBatchMapping.ResultMappings.Count - 1 To 0 Step -1
            Dim oRM As ACResultMapping
            oRM = m_oACBatchMapping.ResultMappings.Values(lIndex)
            If oRM.DocumentClassName = sDocClassName Then
                m_oACBatchMapping.ResultMappings.RemoveAt(lIndex)
            End If
        Next
    End Sub

    Friend Sub AddFolderClassData(ByVal oFolderClassData As clsFolderClassData)
        ' A folder class whose lower-cased name is already present makes Add throw.
        m_oFolderClasses.Add(oFolderClassData.Name.ToLower, oFolderClassData)
    End Sub

    Friend Function GetFolderClassData(ByVal sFolderClassName As String) As clsFolderClassData
        If m_oFolderClasses.ContainsKey(sFolderClassName.ToLower) Then
            Return m_oFolderClasses.Item(sFolderClassName.ToLower)
        Else
            Return Nothing
        End If
    End Function

    Friend Function GetFolderClassData(ByVal Index As Integer) As clsFolderClassData
        Return m_oFolderClasses.Values(Index)
    End Function

    Friend Function GetFolderClassDataCount() As Integer
        Return m_oFolderClasses.Count
    End Function


    ''' <summary>
    ''' Scans the oACApp folder class collection from index 1, comparing names case-insensitively.
    ''' </summary>
    Private Function FolderClassExistsOverall(ByVal FolderClassName As String) As Boolean
        Dim i As Integer

        For i = 1 To oACApp.FolderClasses.Count
            If oACApp.FolderClasses.Item(i).Name.ToLower = FolderClassName.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Works like GetNextUniqueBatchFieldName, but a name counts as taken if it is in this setup's
    ''' folder class data or in the oACApp folder class collection.
    ''' </summary>
    Friend Function GetNextUniqueFolderName(ByVal FolderName As String) As String
        Dim nCount As Integer
        Dim sName As String
        nCount = 1

        If Len(FolderName) > 32 Then
            FolderName = FolderName.Substring(0, 32).Trim
        End If

        If m_oFolderClasses.ContainsKey(FolderName.ToLower) OrElse FolderClassExistsOverall(FolderName) Then
            sName = GetObjectNameWithMaxLength32(FolderName, nCount)
            Do While m_oFolderClasses.ContainsKey(sName.ToLower) OrElse FolderClassExistsOverall(sName)
                nCount = nCount + 1
                sName = GetObjectNameWithMaxLength32(FolderName, nCount)
            Loop
            Return sName
        Else
            Return FolderName
        End If
    End Function

    ''' <summary>
    ''' Drops every entry whose ExistsInAC is False: batch field mappings, document class data, the
    ''' fields inside each document class field mapping, folder class data, and the fields inside
    ''' each folder mapping. The document class field mappings and folder mappings themselves stay;
    ''' only their field lists are pruned.
    ''' </summary>
    Friend Sub RemoveCreatedObjects()
        Dim BatchFieldMapping As ACFolderFieldMapping
        Dim i As Integer
        Dim DocClassData As clsDocClassData
        Dim DocClassFieldMapping As ACDocClassFieldMapping
        Dim DocFieldMapping As ACFieldMapping
        Dim j As Integer
        Dim k As Integer
        Dim FolderClassData As clsFolderClassData
        Dim FolderClassMapping As ACFolderMapping
        Dim l As Integer
        Dim FolderFieldMapping As ACFolderFieldMapping

        ' Backward loops are used so that removing entry i does not shift entries not yet visited.
        For i = m_oACBatchMapping.BatchFieldMappings.Count - 1 To 0 Step -1
            BatchFieldMapping = m_oACBatchMapping.BatchFieldMappings.Values(i)
            If Not BatchFieldMapping.ExistsInAC Then
                m_oACBatchMapping.BatchFieldMappings.RemoveAt(i)
            End If
        Next

        For i = m_oDocClasses.Count - 1 To 0 Step -1
            DocClassData = m_oDocClasses.Values(i)
            If Not DocClassData.ExistsInAC Then
                ' Removing by key while looping backwards by index is consistent, because removing
                ' item i only shifts higher indices, which have already been checked.
                m_oDocClasses.Remove(DocClassData.Name.ToLower)
            End If
        Next

        For i = 0 To m_oACBatchMapping.GetDocClassFieldMappingCount - 1
            DocClassFieldMapping = m_oACBatchMapping.GetDocClassFieldMapping(i)
            For j = DocClassFieldMapping.FieldMappings.Count - 1 To 0 Step -1
                DocFieldMapping = DocClassFieldMapping.FieldMappings.Values(j)
                If Not DocFieldMapping.ExistsInAC Then
                    DocClassFieldMapping.FieldMappings.RemoveAt(j)
                End If
            Next
        Next

        For l = m_oFolderClasses.Count - 1 To 0 Step -1
            FolderClassData = m_oFolderClasses.Values(l)
            If Not FolderClassData.ExistsInAC Then
                m_oFolderClasses.Remove(FolderClassData.Name.ToLower)
            End If
        Next

        For i = 0 To m_oACBatchMapping.GetFolderMappingCount - 1
            FolderClassMapping = m_oACBatchMapping.GetFolderMapping(i)
            For k = FolderClassMapping.FieldMappings.Count - 1 To 0 Step -1
                FolderFieldMapping = FolderClassMapping.FieldMappings.Values(k)
                If Not FolderFieldMapping.ExistsInAC Then
                    FolderClassMapping.FieldMappings.RemoveAt(k)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns an empty string when the folder mapping can be published, otherwise one message.
    ''' Unassigned folder levels are checked first; only if there are none are folder classes
    ''' without a level checked. Example: an assigned list of "A", "", "B", "" reports the project
    ''' folders at levels 1 and 3, joined with ", ".
    ''' </summary>
    Public Function GetPublishErrorForFolderMapping() As String
        Dim sRetVal As String
        Dim sMissingFolderLevels As String


        sRetVal = ""
        sMissingFolderLevels = ""

        If m_oACBatchMapping.MaxFolderLevel > 0 Then
            Dim oFolderClassesCol As List(Of String) = m_oACBatchMapping.GetAssignedFolderClasses
            ' Index 0 is skipped, matching CheckFolderMappingConsistency.
            For i As Integer = 1 To oFolderClassesCol.Count - 1
                If Len(oFolderClassesCol.Item(i)) = 0 Then
                    If Len(sMissingFolderLevels) > 0 Then
                        sMissingFolderLevels &= ", "
                    End If
                    ' Requires a loaded project that has a folder at level i.
                    sMissingFolderLevels &= m_oProject.FolderByLevel(i).Name
                End If
            Next i

            If Len(sMissingFolderLevels) > 0 Then
                sRetVal = String.Format(My.Resources.clsACBatchClass_lng.ProjectFolderNotMapped, m_sCaptureAppTitle, sMissingFolderLevels)
            End If
        End If

        If Len(sRetVal) = 0 Then
            Dim sMissingFolders As String
            Dim i As Integer
            Dim oFCD As clsFolderClassData
            Dim oFolderClassMapping As ACFolderMapping

            sMissingFolders = ""
            'If any of our folder classes is not mapped, we are going to be asked to delete it, so complain
            For i = 0 To m_oFolderClasses.Count - 1
                oFCD = m_oFolderClasses.Values(i)
                oFolderClassMapping = oFCD.FolderMapping
                ' An AssignedFolderLevel of -1 marks a folder class mapped to no level.
                If oFolderClassMapping.AssignedFolderLevel = -1 Then
                    If Len(sMissingFolders) > 0 Then
                        sMissingFolders &= ", "
                    End If
                    sMissingFolders &= oFolderClassMapping.FolderClassName
                End If
            Next

            If Len(sMissingFolders) > 0 Then
                sRetVal = String.Format(My.Resources.clsACBatchClass_lng.ACFolderNotMapped, m_sCaptureAppTitle, sMissingFolders)

                If m_oACBatchMapping.MaxFolderLevel = 0 Then
                    ' When foldering is off (MaxFolderLevel 0), the message also asks the user to
                    ' enable foldering in the product named by ProductNameProjectBuilder.
                    sRetVal &= ControlChars.NewLine & String.Format(My.Resources.clsACBatchClass_lng.EnableFoldering, m_IOEMSyncTool.ProductNameProjectBuilder)
                End If
            End If
        End If

        Return sRetVal
    End Function

    Public Event NewProjectLoaded()

    Public Property AscentUpdateNeeded() As Boolean
        Get
            Return m_AscentUpdateNeeded
        End Get
        Set(ByVal bValue As Boolean)
            m_AscentUpdateNeeded = bValue
        End Set
    End Property

    Public ReadOnly Property Project() As CscProject
        Get
            Return m_oProject
        End Get
    End Property

    Public ReadOnly Property ProjectLoadErrors() As String
        Get
            Return m_ProjectLoadErrors
        End Get
    End Property

    ''' <summary>
    ''' Without recovery, the CSS_ options go back to their defaults, sync is marked as needed, the
    ''' folder info is rebuilt from the new project's max level, and the batch field mappings are
    ''' cleared. With recovery, the existing folder list is only resized. In both cases the class
    ''' lists are emptied and the mapping is cleared and reinitialized. A Nothing project updates
    ''' only the loaded flag and the error text.
    ''' </summary>
    Public Sub ResetProject(ByVal oProject As CscProject, ByVal bRecover As Boolean)
        m_oProject = oProject

        If Not oProject Is Nothing Then
            If bRecover = False Then
                ' we start with a fresh project
                BatchMapping.CSS_AllowBatchEditing = False
                BatchMapping.CSS_AllowDelete = False
                BatchMapping.CSS_DRAllowDelete = False
                BatchMapping.CSS_AllowAdd = False
                BatchMapping.CSS_AllowCopy = False
                BatchMapping.CSS_AllowAutoFoldering = False
                BatchMapping.CSS_AllowOnlineLearning = False
                BatchMapping.CSS_CopyProject = True
                BatchMapping.CSS_SuppressReporting = False
                BatchMapping.InternalSetCSSCreateFieldXvalues()
                SyncNeeded = True
                BatchMapping.ResetFolderInfo(oProject.GetMaxFolderLevel())
                BatchMapping.ClearBatchFieldMapping()
            Else
                UpdateFolderInfoFromProject()
            End If

            ' New empty lists ensure that no class data from the previous project remains when the
            ' mapping is reinitialized.
            m_oDocClasses = New Kofax.[Shared].DiagnosticSortedList(Of String, clsDocClassData)
            m_oFolderClasses = New Kofax.[Shared].DiagnosticSortedList(Of String, clsFolderClassData)

            ' The progress counter restarts, so the first LoadingDocumentClasses event after the
            ' reset reports index 1.
            m_nDocClassDataIndex = 0
            m_oACBatchMapping.ClearMapping()
            m_oACBatchMapping.InitializeMapping(m_oProject, bRecover)
        End If
        m_bProjectIsLoaded = (Not m_oProject Is Nothing)
        m_ProjectLoadErrors = String.Empty
    End Sub

    ''' <summary>
    ''' Reads and decodes the project path from custom storage and loads the file if it exists. Any
    ''' exception empties the filename, which makes AlreadySynchronized False, and stores the
    ''' exception message. If a project is present afterwards, the folder info is resized,
    ''' auto-foldering is turned off when the project has no foldering, and the mapping is
    ''' initialized in recover mode.
    ''' </summary>
    Private Sub InternalLoadProject()
        Dim oProject As CscProject

        m_ProjectLoadErrors = String.Empty

        Try
            m_ProjectFilename = DecodeCSS(m_ACBatchClass.CustomStorageString("TM.ProjectTemp"))

            If File.Exists(m_ProjectFilename) Then
                oProject = LoadProject(m_ProjectFilename, m_ProjectLoadErrors)
                ' A Nothing result leaves m_oProject unchanged; when called from New it is still
                ' Nothing at this point.
                If Not oProject Is Nothing Then
                    m_oProject = oProject
                End If

                m_bProjectIsLoaded = (Not m_oProject Is Nothing)
            Else
                m_bProjectIsLoaded = False
            End If

        Catch ex As Exception
            m_ProjectFilename = ""
            m_ProjectLoadErrors = ex.Message
            m_bProjectIsLoaded = False
        End Try

        ' The decision is based on m_oProject being set, not on whether this particular load
        ' succeeded.
        If Not m_oProject Is Nothing Then
            UpdateFolderInfoFromProject()
            If Not m_oProject.FolderingEnabled Then
                m_oACBatchMapping.CSS_AllowAutoFoldering = False
            End If
            m_oACBatchMapping.InitializeMapping(m_oProject, True)
        End If
    End Sub

    Public Event LoadingDocumentClasses(ByVal DocClassName As String, ByVal Index As Integer, ByVal DocClassCount As Integer)

    Public ReadOnly Property ProjectIsLoaded() As Boolean
        Get
            Return m_bProjectIsLoaded
        End Get
    End Property

    ''' <summary>
    ''' The mapping reference becomes Nothing, so BatchMapping returns Nothing until a new mapping
    ''' is created; the class lists are replaced with empty ones.
    ''' </summary>
    Public Sub UnloadProject()
        m_oProject = Nothing
        m_bProjectIsLoaded = False
        m_ProjectLoadErrors = String.Empty
        m_oACBatchMapping = Nothing
        ' be sure
        m_oDocClasses = New Kofax.[Shared].DiagnosticSortedList(Of String, clsDocClassData)
        m_oFolderClasses = New Kofax.[Shared].DiagnosticSortedList(Of String, clsFolderClassData)
    End Sub

    Public ReadOnly Property AscentBatchClass() As AscentCaptureAdminMod.BatchClass
        Get
            Return m_ACBatchClass
        End Get
    End Property

    Public ReadOnly Property AscentBatchClassName() As String
        Get
            AscentBatchClassName = m_ACBatchClass.Name
        End Get
    End Property

    Public ReadOnly Property BatchClassDocumentClasses() As AscentCaptureAdminMod.DocumentClasses
        Get
            Return m_ACBatchClass.DocumentClasses
        End Get
    End Property

    Public ReadOnly Property AscentFolderClasses() As AscentCaptureAdminMod.FolderClasses
        Get
            Return m_ACBatchClass.FolderClasses
        End Get
    End Property

    Public Property AscentDfltFieldType() As AscentCaptureAdminMod.FieldType
        Get
            AscentDfltFieldType = m_AscentDfltFieldType
        End Get
        Set(ByVal Value As AscentCaptureAdminMod.FieldType)
            m_AscentDfltFieldType = Value
        End Set
    End Property

    Private _IsBatchClassGuidUnique As Boolean
    Public Property IsBatchClassGuidUnique() As Boolean
        Get
            Return _IsBatchClassGuidUnique
        End Get
        Set(value As Boolean)
            _IsBatchClassGuidUnique = value
        End Set
    End Property

    Public Event CreateACObjects_StartDocumentClasses(ByVal nDocClassCount As Integer)
    ''' <summary>
    ''' Keys are lower-cased document class names; ResetProject and UnloadProject replace this list
    ''' with a new DiagnosticSortedList.
    ''' </summary>
    Dim m_oDocClasses As New SortedList(Of String, clsDocClassData)

    ''' <summary>
    ''' Creates document class data flagged as existing for each reported document class and stores
    ''' it under its lower-cased name; a duplicate name makes Add throw. It then raises
    ''' LoadingDocumentClasses with a 1-based running index and the batch class's document class
    ''' count, for progress reporting.
    ''' </summary>
    Private Sub m_oACBatchMapping_ACDocumentClassForSetup(ByVal oDocumentClass As AscentCaptureAdminMod.DocumentClass) Handles m_oACBatchMapping.ACDocumentClassForSetup
        Dim DocClassData As clsDocClassData

        DocClassData = New clsDocClassData(True, CType(oDocumentClass, AscentCaptureAdminMod._DocumentClass).Name, Me)
        m_oDocClasses.Add(CType(oDocumentClass, AscentCaptureAdminMod._DocumentClass).Name.ToLower, DocClassData)

        m_nDocClassDataIndex = m_nDocClassDataIndex + 1
        RaiseEvent LoadingDocumentClasses(CType(oDocumentClass, AscentCaptureAdminMod._DocumentClass).Name, m_nDocClassDataIndex, CType(BatchClassDocumentClasses, AscentCaptureAdminMod._DocumentClasses).Count)
    End Sub
    ''' <summary>
    ''' Running count for LoadingDocumentClasses; only ResetProject sets it back to 0.
    ''' </summary>
    Private m_nDocClassDataIndex As Integer


    ''' <summary>
    ''' Creates folder class data flagged as existing and stores it under the lower-cased folder
    ''' class name.
    ''' </summary>
    Private Sub m_oACBatchMapping_ACFolderClassForSetup(ByVal oFolderClass As AscentCaptureAdminMod.FolderClass, ByVal nAssignedLevel As Integer) Handles m_oACBatchMapping.ACFolderClassForSetup
        Dim FolderClassData As clsFolderClassData
        FolderClassData = New clsFolderClassData(Me, True, CType(oFolderClass, AscentCaptureAdminMod._FolderClass).Name)
        m_oFolderClasses.Add(CType(oFolderClass, AscentCaptureAdminMod._FolderClass).Name.ToLower, FolderClassData)
    End Sub

    Private Sub m_oACBatchMapping_ACFormTypeForSetup(ByVal sDocClassName As String, ByVal oFormType As AscentCaptureAdminMod.FormType) Handles m_oACBatchMapping.ACFormTypeForSetup
        Dim DocClassData As clsDocClassData
        Dim FormTypeData As clsFormTypeData

        ' The document class must already be in the list, or the indexer throws, so a form type
        ' can only be handled after its document class event.
        DocClassData = m_oDocClasses(sDocClassName.ToLower)
        FormTypeData = New clsFormTypeData(Me, True, CType(oFormType, AscentCaptureAdminMod._FormType).Name, sDocClassName)
        DocClassData.AddFormTypeData(FormTypeData)
    End Sub

    Private m_oFolderClasses As New SortedList(Of String, clsFolderClassData)


    Public Event CreateACObjects_StartFormTypes(ByVal Count As Integer)

    Public Event CreateACObjects_IncrementProgress()

    ''' <summary>
    ''' ByRef lets the mapping fetch the current project, which is Nothing before any load or after
    ''' UnloadProject.
    ''' </summary>
    Private Sub m_oACBatchMapping_GetProjectForSync(ByRef oProject As CscProject) Handles m_oACBatchMapping.GetProjectForSync
        oProject = m_oProject
    End Sub

    ''' <summary>
    ''' Writes the field directly, with the same effect as the SyncNeeded property setter.
    ''' </summary>
    Private Sub m_oACBatchMapping_SyncNeeded(ByVal bFlag As Boolean) Handles m_oACBatchMapping.SyncNeeded
        m_bSyncNeeded = bFlag
    End Sub

    Public Event CreateACObjects_StartFolderClasses(ByVal nCount As Integer)

    Public Event CreateACObjects_StartBatchFields(ByVal nCount As Integer)

    Public Event CreateACObjects_DocumentClass(ByVal Index As Integer)

    Public Event CreateACObjects_FolderClass(ByVal Index As Integer)

End Class
