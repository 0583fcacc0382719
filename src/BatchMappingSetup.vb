' Keeps a Capture batch class in step with a project loaded from a path stored on that batch
' class, through an ACBatchMapping. The mapping's setup events fill two sorted tables of
' document-class and folder-class data, keyed by lowercased name. The constructor stores the batch
' class, builds the mapping and loads the project; ResetProject and UnloadProject release the held
' project through Dispose and rebuild or empty the tables. Callers then edit the tables and
' mappings through the Friend add, remove, lookup and unique-name helpers, and can check folders
' with GetPublishErrorForFolderMapping. CreateAscentObjects finally creates whatever is still
' missing in Capture, writes encoded storage strings onto each object and raises progress events,
' while SyncNeeded and CaptureUpdateNeeded record which side changed.
Option Explicit On

Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Cascade.Project
Imports System.IO
Imports System.Runtime.InteropServices
Imports Kofax.OEM
Imports Kofax.Capture.BatchDef


' this class supports most standalone operations for setting up the Batch Class. The Event handling is NOT included.
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BatchMappingSetup

#Region " Fields "

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its setup and sync events;
    ''' UnloadProject assigns Nothing to it, which also unhooks those handlers.
    ''' </summary>
    Private WithEvents _batchMapping As ACBatchMapping
    ''' <summary>
    ''' The project this class holds and releases; set by InternalLoadProject or ResetProject,
    ''' cleared by Dispose, and handed to _batchMapping whenever it raises GetProjectForSync.
    ''' </summary>
    Private _cscProject As CscProject
    ''' <summary>
    ''' Decoded path read from the batch class's custom storage; only InternalLoadProject assigns
    ''' it, so ResetProject leaves it as it was.
    ''' </summary>
    Private _projectFilename As String
    Private _projectIsLoaded As Boolean
    ''' <summary>
    ''' Receives the loader's error text or an exception message; ResetProject and UnloadProject
    ''' reset it to an empty string.
    ''' </summary>
    Private _projectLoadErrors As String
    ''' <summary>
    ''' Field type given to every index field, table column and batch field that CreateAscentObjects
    ''' creates; set through AscentDfltFieldType and Nothing until then.
    ''' </summary>
    Private _fieldType As IFieldType

#End Region

#Region " Class Construction / Destruction "

    ''' <summary>
    ''' The batch class is stored before the mapping is built and the project loaded, because
    ''' InternalLoadProject reads AscentBatchClass and writes into _batchMapping. An exception while
    ''' reading or loading the project file is caught there, leaving ProjectIsLoaded False and the
    ''' message in ProjectLoadErrors.
    ''' </summary>
    Public Sub New(ByVal batchClass As IBatchClass)
        Me._AscentBatchClass = batchClass

        Me._batchMapping = New ACBatchMapping(batchClass)

        InternalLoadProject()
    End Sub

    ''' <summary>
    ''' Called by ResetProject and UnloadProject before a project is replaced or dropped; it touches
    ''' only the project, not the tables or the mapping.
    ''' </summary>
    Public Sub Dispose()

        ' Clear frees the project, and ReleaseComObject a COM one. Setting the field to Nothing makes
        ' a second call do nothing.
        If Not _cscProject Is Nothing Then
            _cscProject.Clear()
            If Marshal.IsComObject(_cscProject) Then Marshal.ReleaseComObject(_cscProject)
            _cscProject = Nothing
        End If
    End Sub


#End Region

#Region " Events "

    Private Sub _batchMapping_ACDocumentClassForSetup(ByVal oDocumentClass As IDocumentClass) Handles _batchMapping.ACDocumentClassForSetup
        ' The index is the number of classes added so far, so it starts again at 1 when
        ' ResetProject loads the classes anew into empty tables.
        Dim docClassIndex As Integer
        ' Each document class reported by the mapping gets a data entry under its lowercased name,
        ' so a second class whose name differs only in case makes SortedList.Add throw.
        Dim newDocClass As DocClassData = New DocClassData(True, oDocumentClass.Name, Me)
        _docClasses.Add(oDocumentClass.Name.ToLower, newDocClass)
        docClassIndex = _docClasses.Count
        ' Progress for listeners: for the third of five batch-class document classes this raises
        ' (name, 3, 5).
        RaiseEvent LoadingDocumentClasses(oDocumentClass.Name, docClassIndex, BatchClassDocumentClasses.Count)
    End Sub

    Private Sub _batchMapping_ACFolderClassForSetup(ByVal oFolderClass As IFolderClass, ByVal nAssignedLevel As Integer) Handles _batchMapping.ACFolderClassForSetup
        ' Folder classes are recorded under their lowercased name, so GetFolderClassData and
        ' CheckFolderMappingConsistency match them regardless of case.
        Dim data As FolderClassData = New FolderClassData(Me, True, oFolderClass.Name)
        _folderClasses.Add(oFolderClass.Name.ToLower, data)
    End Sub

    Private Sub _batchMapping_ACFormTypeForSetup(ByVal sDocClassName As String, ByVal oFormType As IFormType) Handles _batchMapping.ACFormTypeForSetup
        ' The document class must already be in _docClasses, or the indexer throws
        ' KeyNotFoundException, so the mapping has to report a class before any of its form types.
        Dim dcData As DocClassData = _docClasses(sDocClassName.ToLower)
        Dim ftData As FormTypeData = New FormTypeData(Me, True, oFormType.Name, sDocClassName)

        dcData.AddFormTypeData(ftData)
    End Sub

    Private Sub _batchMapping_GetProjectForSync(ByRef oProject As CscProject) Handles _batchMapping.GetProjectForSync
        ' Lets the mapping reach the current project without holding its own reference; it
        ' receives Nothing after Dispose or UnloadProject.
        oProject = _cscProject
    End Sub

    Private Sub _batchMapping_SyncNeeded(ByVal bFlag As Boolean) Handles _batchMapping.SyncNeeded
        ' Mirrors the mapping's flag into SyncNeeded, which ResetProject and
        ' AddResultMappingForClass can also set.
        SyncNeeded = bFlag

    End Sub


#End Region

#Region " Private helpers "

    ''' <summary>
    ''' Sizes the assigned folder-class list to the project. With foldering on, MaxFolderLevel is
    ''' the project's highest level plus one, and the list is trimmed from the end or padded with
    ''' empty names to that length; with foldering off, the level is zero and the list is emptied.
    ''' Example: highest level 2 gives MaxFolderLevel 3, so a list of 5 loses its last two entries
    ''' and a list of 1 gains two empty ones.
    ''' </summary>
    Private Sub UpdateFolderInfoFromProject()
        If _cscProject Is Nothing Then Return
        If _cscProject.FolderingEnabled = True Then
            _batchMapping.MaxFolderLevel = _cscProject.GetMaxFolderLevel + 1
            If BatchMapping.GetAssignedFolderClasses.Count > _batchMapping.MaxFolderLevel Then
                Do While BatchMapping.GetAssignedFolderClasses.Count > _batchMapping.MaxFolderLevel
                    BatchMapping.GetAssignedFolderClasses.RemoveAt(BatchMapping.GetAssignedFolderClasses.Count - 1)
                Loop
            ElseIf BatchMapping.GetAssignedFolderClasses.Count < _batchMapping.MaxFolderLevel Then
                Do While BatchMapping.GetAssignedFolderClasses.Count < _batchMapping.MaxFolderLevel
                    BatchMapping.GetAssignedFolderClasses.Add("")
                Loop
            End If
        Else
            _batchMapping.MaxFolderLevel = 0
            BatchMapping.GetAssignedFolderClasses.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Exact key test on the batch field mappings of the setup passed in, which need not be this
    ''' instance.
    ''' </summary>
    Private Function BatchFieldExistsOverall(ByVal fieldName As String, ByVal batchMappingSetup As BatchMappingSetup) As Boolean
        Return batchMappingSetup.BatchMapping.BatchFieldMappings.ContainsKey(fieldName)
    End Function

#End Region

#Region " Helper functions "

    ''' <summary>
    ''' returns a string in the format (name)(x)
    ''' name is truncated so that (name)(x) does not exceed  32 characters
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetObjectNameWithMaxLength32(ByVal name As String, ByVal index As Integer) As String
        Dim s As String

        ' When too long, only the name part is cut, by the overflow: a 31-character name with
        ' index 12 totals 33, so one character is removed and the result is 30 characters plus
        ' "12". A short name such as "Invoice" with index 3 becomes "Invoice3".
        Dim nLenIndex As Integer = Len(index.ToString)
        Dim nLenTotal As Integer = Len(name) + nLenIndex
        If nLenTotal <= 32 Then
            s = name & index.ToString
        Else
            s = name.Substring(0, name.Length - (nLenTotal - 32)) & index.ToString
        End If
        Return s
    End Function

    ''' <summary>
    ''' Looks up a global column of the held project by ID and returns its default localized display
    ''' name, or an empty string when the ID is unknown.
    ''' </summary>
    Friend Function GetGlobalColName(ByVal globalColumnId As Integer) As String
        If _cscProject.GlobalColumns.ItemExists(globalColumnId) Then
            Return _cscProject.GlobalColumns.ItemByID(globalColumnId).DisplayNameLocalizations.Default
        Else
            Return ""
        End If

    End Function
#End Region

#Region " Property Accessors "

    Public ReadOnly Property BatchMapping() As ACBatchMapping
        Get
            Return _batchMapping
        End Get
    End Property

    Public ReadOnly Property RecoverProject() As Boolean
        Get
            Return _RecoverProject
        End Get
    End Property

#Region " XMinerCSS Project Accessors "

    Public ReadOnly Property ProjectFilename() As String
        Get
            Return _projectFilename
        End Get
    End Property

    Public ReadOnly Property AlreadySynchronized() As Boolean
        Get
            ' True whenever a path was read, even if that file is missing or failed to load; Len
            ' of Nothing is 0, so an unset name gives False.
            Return (Len(_projectFilename) > 0)
        End Get
    End Property

#Region " Needed dialog messages "

    ''' <summary>
    ''' Set True by ResetProject for a fresh project and by AddResultMappingForClass; the mapping's
    ''' SyncNeeded event can set it either way.
    ''' </summary>
    Public Property SyncNeeded() As Boolean = False
#End Region

#End Region
#End Region

#Region " Acquire unique names "

    ''' <summary>
    ''' Cuts the name to 32 characters and trims it. If that exact name is taken, it appends 1, 2,
    ''' and so on through GetObjectNameWithMaxLength32 until a free name is found. Example: with
    ''' "Total" and "Total1" already mapped, the result is "Total2".
    ''' </summary>
    Friend Function GetNextUniqueBatchFieldName(ByVal fieldName As String, ByVal batchMappingSetup As BatchMappingSetup) As String
        'make sure the name is not too long!
        If Len(fieldName) > 32 Then fieldName = fieldName.Substring(0, 32).Trim

        If BatchFieldExistsOverall(fieldName, batchMappingSetup) Then
            Dim i As Integer = 1
            Dim s As String = GetObjectNameWithMaxLength32(fieldName, i)
            Do While BatchFieldExistsOverall(s, batchMappingSetup)
                i += 1
                s = GetObjectNameWithMaxLength32(fieldName, i)
            Loop
            Return s
        Else
            Return fieldName
        End If
    End Function

#End Region

#Region " _docClasses accessors "

    Friend Function GetDocClassDataCount() As Integer
        Return _docClasses.Count
    End Function

#End Region

#Region " BatchMapping calls "

#Region " Document ClassIndex "

    ''' <summary>
    ''' Reads the classification result field of the document class's field mapping, looked up by
    ''' lowercased name; CreateAscentObjects writes this value into the class's storage.
    ''' </summary>
    Friend Function GetClassificationResultIndexField(ByVal docClassName As String) As String
        Return _batchMapping.GetDocClassFieldMapping(docClassName.ToLower).ClsResultField
    End Function

#End Region

#Region " Folder Mapping Consistency Check validation "

    ''' <summary>
    ''' Clears any assigned folder-class name at levels 1 through MaxFolderLevel - 1 that no longer
    ''' has an entry in _folderClasses; slot 0 is not examined. With MaxFolderLevel 0 or 1 the loop
    ''' does not run.
    ''' </summary>
    Friend Sub CheckFolderMappingConsistency()
        'make sure that all of the Xminer Folder classes are in the in-memory table
        For i As Integer = 1 To BatchMapping.MaxFolderLevel - 1
            Dim s As String = BatchMapping.AssignedACFolderClass(i)
            If Len(s) > 0 Then
                If Not _folderClasses.ContainsKey(s.ToLower) Then
                    BatchMapping.AssignedACFolderClass(i) = ""
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Moves className from oldFormTypeName to formTypeName. The first loop removes it from the
    ''' first document class holding the old form type; the second adds it to the first one holding
    ''' the new form type. Each search stops at its first match, and either step is skipped when no
    ''' class has that form type. Equal names do nothing and leave SyncNeeded unchanged.
    ''' </summary>
    Friend Sub AddResultMappingForClass(ByVal formTypeName As String, ByVal className As String, ByVal oldFormTypeName As String)
        'remove the formtype mapping for any class with a different formtype mapping
        'add the mapping for that formtype name (if necessary) to the appropriate documentClass
        If formTypeName <> oldFormTypeName Then
            Dim docClassIndex As Integer
            'remove current mappings for the change class mapping to new form type
            For docClassIndex = 0 To _docClasses.Count - 1
                ' Values is indexed by position in key order, so "first match" means first by
                ' sorted lowercased class name.
                Dim dcData As DocClassData = _docClasses.Values(docClassIndex)
                If dcData.FormTypeDataExists(oldFormTypeName) Then
                    dcData.RemoveClassFromMapping(oldFormTypeName, className)
                    Exit For
                End If
            Next

            'add the new mapping, if necessary
            For docClassIndex = 0 To _docClasses.Count - 1
                Dim dcData As DocClassData = _docClasses.Values(docClassIndex)
                If dcData.FormTypeDataExists(formTypeName) Then
                    dcData.AddResultMappingForClass(formTypeName, className)
                    Exit For
                End If
            Next
            SyncNeeded = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the first document class, in key order, that has the named form type, or Nothing
    ''' when none has it.
    ''' </summary>
    Friend Function GetDocClassDataByFormTypeName(ByVal formTypeName As String) As DocClassData
        Dim docClassIndex As Integer
        For docClassIndex = 0 To _docClasses.Count - 1
            If _docClasses.Values(docClassIndex).FormTypeDataExists(formTypeName) Then Return _docClasses.Values(docClassIndex)
        Next
        Return Nothing
    End Function


#Region " _docClasses collection "

    ''' <summary>
    ''' Add throws if a class with the same lowercased name is already present, so callers need a
    ''' free name first.
    ''' </summary>
    Friend Sub AddDocClassData(ByVal docClassData As DocClassData)
        _docClasses.Add(docClassData.Name.ToLower, docClassData)

        'add the mapping so that when the value comes up the combo box are valid
        Dim fieldMap As ACDocClassFieldMapping = _batchMapping.GetDocClassFieldMapping(docClassData.Name.ToLower)
        ' A class already in Capture, or one that already has a mapping, keeps what it has; only a
        ' new class gets an empty mapping under its lowercased name.
        If (Not docClassData.ExistsInCapture) AndAlso (fieldMap Is Nothing) Then
            _batchMapping.FieldMappings.Add(docClassData.Name.ToLower, New ACDocClassFieldMapping(docClassData.Name))
        End If

    End Sub

    ''' <summary>
    ''' Lookup is by lowercased name; an unknown name gives Nothing rather than an exception.
    ''' </summary>
    Friend Function GetDocClassData(ByVal docClassName As String) As DocClassData
        If Not _docClasses.ContainsKey(docClassName.ToLower) Then
            Return Nothing
        Else
            Return _docClasses(docClassName.ToLower)
        End If
    End Function

    ''' <summary>
    ''' Position is in key order of the sorted table, not insertion order; an index outside 0 to
    ''' GetDocClassDataCount - 1 throws.
    ''' </summary>
    Friend Function GetDocClassData(ByVal index As Integer) As DocClassData
        Return _docClasses.Values(index)
    End Function


    ''' <summary>
    ''' Removing an unknown name leaves the table unchanged; the result-mapping pass still runs.
    ''' </summary>
    Friend Sub RemoveDocClassData(ByVal docClassName As String)
        _docClasses.Remove(docClassName.ToLower)
        'need to remove the associeted result mappings.
        For i As Integer = _batchMapping.ResultMappings.Count - 1 To 0 Step -1
            If _batchMapping.ResultMappings.Values(i).DocumentClassName = docClassName Then
                _batchMapping.ResultMappings.RemoveAt(i)
            End If
        Next
    End Sub

#End Region

#Region " _folderClasses collection "
    ''' <summary>
    ''' Throws on a duplicate lowercased name; GetNextUniqueFolderName checks this table as well as
    ''' Capture.
    ''' </summary>
    Friend Sub AddFolderClassData(ByVal folderClassData As FolderClassData)
        _folderClasses.Add(folderClassData.Name.ToLower, folderClassData)
    End Sub

    Friend Function GetFolderClassData(ByVal folderClassName As String) As FolderClassData
        If _folderClasses.ContainsKey(folderClassName.ToLower) Then
            Return _folderClasses(folderClassName.ToLower)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Position is in key order of the sorted table; an index outside 0 to GetFolderClassDataCount
    ''' - 1 throws.
    ''' </summary>
    Friend Function GetFolderClassData(ByVal index As Integer) As FolderClassData
        Return _folderClasses.Values(index)
    End Function

    Friend Function GetFolderClassDataCount() As Integer
        Return _folderClasses.Count
    End Function
#End Region

#Region " Acquire unique names "

    ''' <summary>
    ''' Scans every folder class known to the shared admin application, a 1-based collection,
    ''' comparing names without regard to case.
    ''' </summary>
    Private Function FolderClassExistsOverall(ByVal folderClassName As String) As Boolean
        Dim foldCol As IFolderClasses = MailroomServerSetup.SharedAdminApplication.FolderClasses
        Dim i As Integer
        For i = 1 To foldCol.Count
            If foldCol(i).Name.ToLower = folderClassName.ToLower Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Works like GetNextUniqueBatchFieldName, but a name counts as taken if it is in this setup's
    ''' folder table or already exists in Capture, both compared case-insensitively. Example: "Box"
    ''' in Capture and "box1" in the table give "Box2".
    ''' </summary>
    Friend Function GetNextUniqueFolderName(ByVal folderName As String) As String
        'make sure the name is not too long!
        If Len(folderName) > 32 Then folderName = folderName.Substring(0, 32).Trim

        If _folderClasses.ContainsKey(folderName.ToLower) OrElse FolderClassExistsOverall(folderName) Then
            Dim i As Integer = 1
            Dim s As String = GetObjectNameWithMaxLength32(folderName, i)
            Do While _folderClasses.ContainsKey(s.ToLower) OrElse FolderClassExistsOverall(s)
                i += 1
                s = GetObjectNameWithMaxLength32(folderName, i)
            Loop
            Return s
        Else
            Return folderName
        End If
    End Function

#End Region

#End Region

#Region " class management "


#Region " remove any objects that did not get created but will anyway create a problem "
    ''' <summary>
    ''' Drops everything still pending creation in Capture: batch field mappings, document and
    ''' folder class data, and the field mappings inside each document class and folder mapping
    ''' whose exists flag is False. Loops that remove walk backwards so removals do not skip
    ''' entries. The outer mapping loops go forwards because the mapping objects themselves are
    ''' kept.
    ''' </summary>
    Friend Sub RemoveCreatedObjects()
        Dim i As Integer
        Dim iFT As Integer

        For i = _batchMapping.BatchFieldMappings.Count - 1 To 0 Step -1
            If Not _batchMapping.BatchFieldMappings.Values(i).ExistsInAC Then
                _batchMapping.BatchFieldMappings.RemoveAt(i)
            End If
        Next

        Dim dataDocClass As DocClassData
        For i = _docClasses.Count - 1 To 0 Step -1
            dataDocClass = _docClasses.Values(i)
            If Not dataDocClass.ExistsInCapture Then
                _docClasses.Remove(dataDocClass.Name.ToLower)
            End If
        Next

        Dim docClassMapping As ACDocClassFieldMapping
        For i = 0 To _batchMapping.GetDocClassFieldMappingCount - 1
            docClassMapping = _batchMapping.GetDocClassFieldMapping(i)
            For iFT = docClassMapping.FieldMappings.Count - 1 To 0 Step -1
                If Not docClassMapping.FieldMappings.Values(iFT).ExistsInAC Then
                    docClassMapping.FieldMappings.RemoveAt(iFT)
                End If
            Next
        Next
        Dim dataFolderClass As FolderClassData
        For i = _folderClasses.Count - 1 To 0 Step -1
            dataFolderClass = _folderClasses.Values(i)
            If Not dataFolderClass.ExistsInCapture Then
                _folderClasses.Remove(dataFolderClass.Name.ToLower)
            End If
        Next

        Dim fm As ACFolderMapping
        For i = 0 To _batchMapping.GetFolderMappingCount - 1
            fm = _batchMapping.GetFolderMapping(i)
            For iFT = fm.FieldMappings.Count - 1 To 0 Step -1
                If Not fm.FieldMappings.Values(iFT).ExistsInAC Then
                    fm.FieldMappings.RemoveAt(iFT)
                End If
            Next
        Next
    End Sub
#End Region

#Region " Validation Functions "
    ''' <summary>
    ''' Returns the first folder problem found, or an empty string. With foldering on, project
    ''' levels 1 and up that have no assigned folder class are listed by project folder name and
    ''' returned at once. Otherwise, folder classes whose mapping has AssignedFolderLevel -1 are
    ''' listed, with a hint to enable foldering when MaxFolderLevel is 0. Example: levels 1 and 2
    ''' unassigned give one message naming both project folders, joined by ", ".
    ''' </summary>
    Public Function GetPublishErrorForFolderMapping() As String
        Dim s As String = ""
        'do we really need to check?
        Dim el As String = ""
        ' With MaxFolderLevel 0 the level check is skipped and only the folder-class check below
        ' runs.
        If _batchMapping.MaxFolderLevel > 0 Then
            'make sure that all of the project folders have a mapped folder!
            Dim folderClasses As List(Of String) = _batchMapping.GetAssignedFolderClasses
            For i As Integer = 1 To folderClasses.Count - 1
                If Len(folderClasses(i)) = 0 Then
                    'Capture Error - project folder not mapped
                    If Len(el) > 0 Then el &= ", "
                    el &= _cscProject.FolderByLevel(i).Name

                End If
            Next
            If Len(el) > 0 Then
                Return String.Format(My.Resources.BatchMappingSetup_lng.ProjectFolderNotMapped, MailroomServerSetup.CaptureAppTitle, el)
            End If
        End If

        'do we have any dangling references??
        For i As Integer = 0 To _folderClasses.Count - 1
            ' el is empty here, because a non-empty list from the level check already returned
            ' above.
            Dim fm As ACFolderMapping = _folderClasses.Values(i).FolderMapping
            If fm.AssignedFolderLevel = -1 Then
                'Capture Error - folder not mapped to project
                If Len(el) > 0 Then el &= ", "
                el &= fm.FolderClassName
            End If
        Next
        If Len(el) > 0 Then
            s = String.Format(My.Resources.BatchMappingSetup_lng.ACFolderNotMapped, MailroomServerSetup.CaptureAppTitle, el)
            If _batchMapping.MaxFolderLevel = 0 Then
                s &= vbNewLine & String.Format(My.Resources.BatchMappingSetup_lng.EnableFoldering, MailroomServerSetup.OemSyncTool.ProductNameProjectBuilder)
            End If
            Return s
        End If
        Return ""
    End Function

#Region " Action needed messages "

    ''' <summary>
    ''' Set True by CreateAscentObjects only when it tries to create a document class, form type or
    ''' folder class; creating index, table or batch fields does not set it.
    ''' </summary>
    Public Property CaptureUpdateNeeded() As Boolean = False
#End Region

#End Region

#End Region

#Region "Read only properties"
    Public ReadOnly Property Project() As CscProject
        Get
            Return _cscProject
        End Get
    End Property

    Public ReadOnly Property ProjectLoadErrors() As String
        Get
            Return _projectLoadErrors
        End Get
    End Property
#End Region

#Region "XMiner Command Support"

    ''' <summary>
    ''' Replaces the held project and rebuilds the document and folder tables from it. With bRecover
    ''' False, the mapping's options go back to defaults, folder info is reset to the project's
    ''' levels and batch field mappings are cleared. With bRecover True, the current options are
    ''' kept and only the folder list is resized. Passing Nothing just releases the old project and
    ''' leaves ProjectIsLoaded False.
    ''' </summary>
    Public Sub ResetProject(ByVal cscProject As CscProject, ByVal bRecover As Boolean)
        ' The project loaded before is released first.
        Dispose()
        ' Dispose has already cleared and released the old project, so the project passed in is
        ' expected to be a different object from the one Project returned.
        _cscProject = cscProject
        If Not cscProject Is Nothing Then

            If bRecover = False Then
                BatchMapping.CSS_AllowBatchEditing = False
                BatchMapping.CSS_AllowDelete = False
                BatchMapping.CSS_DRAllowDelete = False
                BatchMapping.CSS_AllowAdd = False
                BatchMapping.CSS_AllowCopy = False

                ' Auto-foldering follows the project's foldering setting; every other permission
                ' flag set above starts off.
                BatchMapping.CSS_AllowAutoFoldering = cscProject.FolderingEnabled

                BatchMapping.CSS_AllowOnlineLearning = False

                BatchMapping.CSS_CopyProject = True
                BatchMapping.CSS_SuppressReporting = False

                BatchMapping.InternalSetCSSCreateFieldXvalues()

                SyncNeeded = True
                BatchMapping.ResetFolderInfo(cscProject.GetMaxFolderLevel)
                BatchMapping.ClearBatchFieldMapping()
            Else
                Me.UpdateFolderInfoFromProject()
            End If

            ' The tables are replaced before ClearMapping and InitializeMapping, so entries added
            ' by the setup event handlers start from empty.
            _docClasses = New DiagnosticSortedList(Of String, DocClassData)
            _folderClasses = New DiagnosticSortedList(Of String, FolderClassData)


            _batchMapping.ClearMapping()
            _batchMapping.InitializeMapping(_cscProject, bRecover)
        End If
        _projectIsLoaded = Not (_cscProject Is Nothing)
        _projectLoadErrors = String.Empty
    End Sub


    ''' <summary>
    ''' Reads the stored project path and loads the project if the file exists. On success it sizes
    ''' the folder list and initializes the mapping with recover set to True, as ResetProject does
    ''' for bRecover True.
    ''' </summary>
    Private Sub InternalLoadProject()
        _projectLoadErrors = String.Empty
        'Find the existing template file
        Dim oBClass As IBatchClass = Me.AscentBatchClass

        Try

            ' The path is stored under the "TM.ProjectTemp" key of the batch class and decoded
            ' with modXML.DoUTF7Decoding, the counterpart of the DoUTF7Encoding used for the
            ' storage strings CreateAscentObjects writes.
            _projectFilename = modXML.DoUTF7Decoding(oBClass.CustomStorageString("TM.ProjectTemp"))

            ' When the file is missing, the decoded path is kept, so AlreadySynchronized stays
            ' True while ProjectIsLoaded is False.
            If File.Exists(_projectFilename) Then
                Dim theProject As CscProject

                'load the project
                theProject = [Global].LoadProject(CscLoadOptions.CSS_LoadOSPsOnDemand, _projectFilename, _projectLoadErrors)
                ' A Nothing result keeps _cscProject as it was, so ProjectIsLoaded reflects
                ' whether any project is held.
                If Not theProject Is Nothing Then
                    _cscProject = theProject
                End If

                _projectIsLoaded = Not (_cscProject Is Nothing)
            Else
                'template file no longer exists!!!
                _projectIsLoaded = False
            End If
        Catch ex As Exception
            ' Any exception clears the file name, so AlreadySynchronized reports False, and
            ' becomes the load error.
            _projectFilename = ""
            _projectLoadErrors = ex.Message
            _projectIsLoaded = False
        End Try

        If Not _cscProject Is Nothing Then
            Me.UpdateFolderInfoFromProject()
            ' This only turns auto-foldering off when the project has foldering disabled; it never
            ' turns it on.
            If Not _cscProject.FolderingEnabled Then _batchMapping.CSS_AllowAutoFoldering = False
            _batchMapping.InitializeMapping(_cscProject, True)
        End If

    End Sub

    Public ReadOnly Property ProjectIsLoaded() As Boolean
        Get
            Return _projectIsLoaded
        End Get
    End Property

    ''' <summary>
    ''' Releases the project and leaves empty tables; assigning Nothing to the WithEvents field
    ''' unhooks its handlers, and BatchMapping returns Nothing afterwards.
    ''' </summary>
    Public Sub UnloadProject()
        Dispose()
        _projectIsLoaded = False
        _projectLoadErrors = String.Empty
        _batchMapping = Nothing

        _docClasses = New DiagnosticSortedList(Of String, DocClassData)
        _folderClasses = New DiagnosticSortedList(Of String, FolderClassData)
    End Sub

    Private _AscentBatchClass As IBatchClass
    Public ReadOnly Property AscentBatchClass() As IBatchClass
        Get
            Return _AscentBatchClass
        End Get
    End Property

    Public ReadOnly Property AscentBatchClassName() As String
        Get
            Return AscentBatchClass.Name
        End Get
    End Property

    ''' <summary>
    ''' Read from the batch class on each access, so it includes classes inserted by
    ''' CreateAscentObjects.
    ''' </summary>
    Public ReadOnly Property BatchClassDocumentClasses() As IDocumentClasses
        Get
            Return AscentBatchClass.DocumentClasses
        End Get
    End Property

    Public ReadOnly Property AscentFolderClasses() As IFolderClasses
        Get
            Return AscentBatchClass.FolderClasses
        End Get
    End Property


    Public Property AscentDfltFieldType() As IFieldType

        Get
            Return _fieldType
        End Get
        Set(ByVal Value As IFieldType)
            _fieldType = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the pending setup into Capture in four phases: document classes; form types and index
    ''' fields per batch-class document class; folder classes and their fields; batch fields. After
    ''' each creation the object is fetched back by the requested name, and a differing name shows
    ''' an unsupported-characters message. That, or any exception from a create call, shows a
    ''' message box and returns False at once. Objects created before the failure keep their exists
    ''' flags, so a later call skips them.
    ''' </summary>
    Public Function CreateAscentObjects() As Boolean
        ' Shared setting on ACBatchMapping, assigned before any mapping's storage strings are read
        ' below.
        ACBatchMapping.CSSDelimiterVersion = 1
        'Compile a list of things to be created
        'first, create any document classes
        Dim formTypeCount As Integer
        Dim fieldCount As Integer

        Dim docClass As IDocumentClass

        RaiseEvent CreateCaptureObjectsStartDocumentClasses(_docClasses.Count)

        formTypeCount = 0
        fieldCount = 0

        ' formTypeCount sums form types and fieldCount sums document field mappings, which
        ' gives the step count of the next phase. Two classes with 3 and 1 form types and 4
        ' and 2 fields give 10: one IncrementProgress per form type and one per field mapping.
        Dim index As Integer
        For index = 0 To _docClasses.Count - 1
            formTypeCount += _docClasses.Values(index).GetFormTypeDataCount
            fieldCount += _batchMapping.GetDocClassFieldMapping(_docClasses.Values(index).Name).FieldMappings.Count

            ' Only classes not yet in Capture are created; existing ones just add to the counts
            ' and the progress.
            If Not _docClasses.Values(index).ExistsInCapture Then
                Try
                    CaptureUpdateNeeded = True

                    MailroomServerSetup.SharedAdminApplication.CreateDocumentClass(_docClasses.Values(index).Name)
                    docClass = MailroomServerSetup.SharedAdminApplication.DocumentClasses.Item(_docClasses.Values(index).Name)
                    If docClass.Name <> _docClasses.Values(index).Name Then
                        MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInDCName, _docClasses.Values(index).Name), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Catch e As Exception
                    MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try

                docClass = MailroomServerSetup.SharedAdminApplication.DocumentClasses.Item(_docClasses.Values(index).Name)
                ' The class is created in the admin application first and then inserted into this
                ' batch class; marking it as existing afterwards lets a repeated call skip it.
                AscentBatchClass.InsertDocumentClass(docClass)
                _docClasses.Values(index).ExistsInCapture = True
            End If
            RaiseEvent CreateCaptureObjectsDocumentClass(index)
            ' DoEvents lets the UI repaint and handle progress between steps, here and in the
            ' later loops.
            Application.DoEvents()
        Next

        RaiseEvent CreateCaptureObjectsStartFormTypes(formTypeCount + fieldCount)

        Dim iDC As Integer

        'now, go through the complete list and create FormTypes if necessary
        Dim dataFormType As FormTypeData
        ' Walks the batch class's 1-based document class collection, which now includes the
        ' classes inserted above; each one must have an entry in _docClasses, or the indexer
        ' throws.
        For iDC = 1 To BatchClassDocumentClasses.Count
            docClass = Me.BatchClassDocumentClasses.Item(iDC)
            Dim dataDocClass As DocClassData = _docClasses(docClass.Name.ToLower)

            For index = 0 To dataDocClass.GetFormTypeDataCount - 1
                RaiseEvent CreateCaptureObjectsIncrementProgress()
                dataFormType = dataDocClass.GetFormTypeData(index)
                'remove result fields not referenced by result mapping
                'this REALLY belongs in the results mapping
                For Each oRes As ACResultMapping In dataFormType.ResultMappings.Values
                    If _cscProject.ClassByName(oRes.ExtractionClass) Is Nothing Then
                        dataFormType.RemoveResultMapping(oRes.ExtractionClass)
                    End If
                Next

                Dim oFT As IFormType
                If Not dataFormType.ExistsInCapture Then
                    Try
                        CaptureUpdateNeeded = True

                        docClass.CreateFormType(dataFormType.Name)
                        oFT = docClass.FormTypes.Item(dataFormType.Name)

                        If oFT.Name <> dataFormType.Name Then
                            MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInFTName, dataFormType.Name), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Catch e As Exception
                        MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try

                    dataDocClass.GetFormTypeData(dataFormType.Name).ExistsInCapture = True
                Else
                    oFT = docClass.FormTypes.Item(dataFormType.Name)
                End If

                'at this point, regardless of whether the formtype exists or not, we have a form type data object
                oFT.CustomStorageString(BatchMapping.GUID_CSS_FT_TMCLASS) = modXML.DoUTF7Encoding(dataFormType.CustomStorageString)
            Next

            ' This mapping supplies the field list processed below and the display-field,
            ' extraction-field, table and classification storage strings written on the class.
            Dim docClassMapping As ACDocClassFieldMapping = Me._batchMapping.GetDocClassFieldMapping(dataDocClass.Name)
            'now add all of the field stuff here

            docClass.CustomStorageString(BatchMapping.GUID_CSS_DC_DISPLAYFIELDS) = modXML.DoUTF7Encoding(docClassMapping.CSS_DC_DISPLAYFIELDS)

            For index = 0 To docClassMapping.FieldMappings.Count - 1
                RaiseEvent CreateCaptureObjectsIncrementProgress()
                Dim fm As ACFieldMapping = docClassMapping.FieldMappings.Values(index)

                ' Mappings with an empty XDocFieldName still count a progress step but create
                ' nothing.
                If fm.XDocFieldName.Length > 0 Then
                    If fm.IsTable Then
                        'oAscentClass must be document class
                        'create the table here
                        Dim oTableDef As ITableDefinition
                        Dim table As ACTableMapping = fm.GetTableMapping
                        oTableDef = Nothing

                        ' For a new table, the first named column becomes the index field the
                        ' table definition is created from, and each later named column is created
                        ' as an index field and moved into it. Example: columns "", "Qty", "Price"
                        ' create Qty together with the table, then move Price into it. Unnamed
                        ' columns are skipped, and a table with no named column is not created.
                        If Not fm.ExistsInAC Then 'handle the normal situation -- no table yet created in Ascent
                            If table.GetColumnCount > 0 Then
                                Dim colIndex As Integer
                                For colIndex = 0 To table.GetColumnCount - 1
                                    Dim column As ColInfo = table.GetColumn(colIndex)
                                    If Len(column.ACColName) > 0 Then 'vital that this column have a name...!!!
                                        If oTableDef Is Nothing Then
                                            column = table.GetColumn(colIndex)
                                            docClass.CreateIndexField(column.ACColName, AscentDfltFieldType)
                                            Dim oIdx As IIndexField
                                            oIdx = docClass.IndexFields(column.ACColName)
                                            If oIdx.Name <> column.ACColName Then
                                                MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInColumnName, column.ACColName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Return False
                                            End If
                                            docClass.CreateTableDefinition(fm.ACFieldName, oIdx, Nothing)
                                            oTableDef = docClass.TableDefinitions(fm.ACFieldName)
                                        Else
                                            docClass.CreateIndexField(column.ACColName, AscentDfltFieldType)
                                            Dim oIdx As IIndexField
                                            oIdx = docClass.IndexFields(column.ACColName)
                                            If oIdx.Name <> column.ACColName Then
                                                MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInColumnName, column.ACColName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Return False
                                            End If

                                            oIdx.MoveIndexFieldToTable(oTableDef, Nothing)

                                        End If
                                    End If
                                Next
                            End If

                        Else 'field exists, most probably need to add fields

                            ' For an existing table, only named columns not yet in Capture are
                            ' created and moved into its definition, looked up by the mapping's
                            ' ACFieldName.
                            If table.GetColumnCount > 0 Then
                                oTableDef = docClass.TableDefinitions(fm.ACFieldName)
                                Dim nColumn As Integer
                                For nColumn = 0 To table.GetColumnCount - 1
                                    Dim column As ColInfo = table.GetColumn(nColumn)
                                    If Not column.ExistsInAC And Len(column.ACColName) > 0 Then 'vital that this column have a name...!!!
                                        docClass.CreateIndexField(column.ACColName, AscentDfltFieldType)
                                        Dim oIdx As IIndexField
                                        oIdx = docClass.IndexFields(column.ACColName)
                                        If oIdx.Name <> column.ACColName Then
                                            MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInColumnName, column.ACColName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Return False
                                        End If
                                        oIdx.MoveIndexFieldToTable(oTableDef, Nothing)

                                    End If
                                Next
                            End If
                        End If
                    Else
                        Dim oIdx As IIndexField

                        ' A plain field is created when missing or fetched when present. In both
                        ' cases its Verify setting is copied from the mapping, and the document
                        ' class data records it as existing.
                        If Not fm.ExistsInAC Then
                            Try
                                docClass.CreateIndexField(fm.ACFieldName, AscentDfltFieldType)

                                oIdx = docClass.IndexFields(fm.ACFieldName)
                                If oIdx.Name <> fm.ACFieldName Then
                                    MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInIFName, fm.ACFieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Return False
                                End If
                            Catch e As Exception
                                MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End Try
                        Else 'field exists already
                            oIdx = docClass.IndexFields(fm.ACFieldName)
                        End If

                        oIdx.Verify = fm.Verify
                        dataDocClass.SetIndexFieldExistsInCapture(fm.ACFieldName, True)
                    End If
                End If
                Application.DoEvents()
            Next
            ' Written after the field loop, so these strings are set only when every field of this
            ' class went through without a failure return.
            docClass.CustomStorageString(BatchMapping.GUID_CSS_DC_EXTRACTIONFIELDS) = modXML.DoUTF7Encoding(docClassMapping.CSS_Fields)
            docClass.CustomStorageString(BatchMapping.GUID_CSS_DC_TABLEFIELDS) = modXML.DoUTF7Encoding(docClassMapping.CSS_Tables)
            docClass.CustomStorageString(BatchMapping.GUID_CSS_DC_CLASSIFICATIONRESULT_INDEXFIELD) = modXML.DoUTF7Encoding(Me.GetClassificationResultIndexField(docClass.Name))

        Next

        'now to process the folder mapping
        RaiseEvent CreateCaptureObjectsStartFolderClasses(_folderClasses.Count)

        ' fieldCount is reused to total folder field mappings for the second folder progress
        ' range.
        fieldCount = 0

        Dim fc As IFolderClass
        Dim folderMapping As ACFolderMapping
        For index = 0 To _batchMapping.FolderMappings.Count - 1
            folderMapping = _batchMapping.FolderMappings.Values(index)
            fieldCount += folderMapping.FieldMappings.Count
            ' Every folder mapping needs a matching entry in _folderClasses under its lowercased
            ' name, or the indexer throws.
            Dim fcData As FolderClassData = _folderClasses(folderMapping.FolderClassName.ToLower)
            ' Only folder classes assigned to a level above 0 are created; mappings at level 0 or
            ' unassigned at -1 create nothing.
            If Not fcData.ExistsInCapture AndAlso folderMapping.AssignedFolderLevel > 0 Then
                Try
                    CaptureUpdateNeeded = True

                    MailroomServerSetup.SharedAdminApplication.CreateFolderClass(fcData.Name)
                    fc = MailroomServerSetup.SharedAdminApplication.FolderClasses.Item(fcData.Name)
                    If fc.Name <> fcData.Name Then
                        MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInFCName, fcData.Name), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Catch e As Exception
                    MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try

                AscentBatchClass.InsertFolderClass(fc)
                fcData.ExistsInCapture = True


            End If

            RaiseEvent CreateCaptureObjectsFolderClass(index)
            Application.DoEvents()
        Next
        'if class already exists, then need to fix it up.
        Dim foldLimit As Integer = AscentFolderClasses.Count

        ' The second folder pass covers every folder class of this batch class, new or old, and
        ' restarts progress with the folder class count plus the field count.
        If foldLimit > 0 Then
            RaiseEvent CreateCaptureObjectsStartFolderClasses(foldLimit + fieldCount)
            For index = 1 To AscentFolderClasses.Count
                RaiseEvent CreateCaptureObjectsIncrementProgress()
                fc = AscentFolderClasses.Item(index)
                'if this folder class is known to actually map to the folder name in the existing project, then 
                'update its display fields
                If _batchMapping.FolderMappings.ContainsKey(fc.Name.ToLower) Then
                    Dim dFolderMapping As ACFolderMapping = _batchMapping.FolderMappings.Item(fc.Name.ToLower)
                    fc.CustomStorageString(BatchMapping.GUID_CSS_FC_DISPLAYFIELDS) = modXML.DoUTF7Encoding(dFolderMapping.CSS_FC_DISPLAYFIELDS)
                    ' The level is stored as plain text from CStr, while the display and
                    ' folder-field strings are encoded.
                    fc.CustomStorageString(BatchMapping.GUID_CSS_FC_FOLDERLEVEL) = CStr(dFolderMapping.AssignedFolderLevel)
                    fc.CustomStorageString(BatchMapping.GUID_CSS_FC_FOLDERFIELDS) = modXML.DoUTF7Encoding(dFolderMapping.CSS_FC_FOLDERFIELDS)

                    For iC As Integer = 0 To dFolderMapping.FieldMappings.Count - 1
                        RaiseEvent CreateCaptureObjectsIncrementProgress()
                        Dim fm As ACFolderFieldMapping = dFolderMapping.FieldMappings.Values(iC)
                        ' Fields with an empty XFolderFieldName or already in Capture are skipped.
                        ' New ones get the mapping's Verify setting and are marked existing
                        ' through a lookup by lowercased name.
                        If Not fm.ExistsInAC And fm.XFolderFieldName.Length > 0 Then
                            'create the field
                            Try
                                fc.CreateIndexField(fm.ACFolderFieldName, AscentDfltFieldType)

                                Dim oIdx As IIndexField
                                oIdx = fc.IndexFields.Item(fm.ACFolderFieldName)
                                If oIdx.Name <> fm.ACFolderFieldName Then
                                    MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInIFName, fm.ACFolderFieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Return False
                                End If
                                oIdx.Verify = fm.Verify
                            Catch e As Exception
                                MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End Try
                            dFolderMapping.FieldMappings(fm.ACFolderFieldName.ToLower).ExistsInAC = True
                        End If
                        Application.DoEvents()
                    Next
                    Application.DoEvents()
                End If
            Next
        End If

        ' Batch fields are created on the admin application's active batch class, not through
        ' AscentBatchClass.
        If BatchMapping.GetBatchFieldCount > 0 Then
            RaiseEvent CreateCaptureObjectsStartBatchFields(BatchMapping.BatchFieldMappings.Count)
            For index = 0 To BatchMapping.GetBatchFieldCount - 1
                RaiseEvent CreateCaptureObjectsIncrementProgress()
                Dim fm As ACFolderFieldMapping = BatchMapping.BatchFieldMappings.Values(index)
                ' Same rule as for folder fields: only mappings with a folder-field name that are
                ' not yet in Capture are created, and each is marked existing after the name
                ' check.
                If Not fm.ExistsInAC And fm.XFolderFieldName.Length > 0 Then
                    'create the field
                    Try
                        MailroomServerSetup.SharedAdminApplication.ActiveBatchClass.CreateBatchField(fm.ACFolderFieldName, AscentDfltFieldType)
                        Dim fieldName As String = MailroomServerSetup.SharedAdminApplication.ActiveBatchClass.BatchFields.Item(fm.ACFolderFieldName).Name
                        If fieldName <> fm.ACFolderFieldName Then
                            MessageBox.Show(String.Format(My.Resources.BatchMappingSetup_lng.UnSupportedCharsInIFName, fm.ACFolderFieldName), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Catch e As Exception
                        MessageBox.Show(e.Message, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try
                    fm.ExistsInAC = True
                End If
                Application.DoEvents()
            Next
        End If

        Return True
    End Function


#End Region

    ''' <summary>
    ''' Progress protocol: each Start event gives the step count of a phase, and IncrementProgress
    ''' or the per-item DocumentClass and FolderClass events report the steps.
    ''' LoadingDocumentClasses comes from the mapping's document-class setup event instead.
    ''' </summary>
    Public Event LoadingDocumentClasses(ByVal docClassName As String, ByVal index As Integer, ByVal docClassCount As Integer)
    Public Event CreateCaptureObjectsStartDocumentClasses(ByVal docClassCount As Integer)
    Public Event CreateCaptureObjectsDocumentClass(ByVal index As Integer)
    Public Event CreateCaptureObjectsStartFormTypes(ByVal count As Integer)
    Public Event CreateCaptureObjectsIncrementProgress()
    Public Event CreateCaptureObjectsStartFolderClasses(ByVal count As Integer)
    Public Event CreateCaptureObjectsStartBatchFields(ByVal count As Integer)
    Public Event CreateCaptureObjectsFolderClass(ByVal index As Integer)

    Public Property IsBatchClassGuidUnique() As Boolean
    Private _RecoverProject As Boolean = True

#Region " _docClasses and _folderClasses "
    ''' <summary>
    ''' Tables keyed by lowercased class name; being sorted, their index-based getters walk entries
    ''' in key order. ResetProject and UnloadProject replace them with DiagnosticSortedList
    ''' instances.
    ''' </summary>
    Private _docClasses As SortedList(Of String, DocClassData) = New SortedList(Of String, DocClassData)
    Private _folderClasses As SortedList(Of String, FolderClassData) = New SortedList(Of String, FolderClassData)
#End Region

End Class
