' Stand-in for the mapping library (Kofax.Capture.Mailroom.Common): the [Global] helpers and
' ACBatchMapping with its mapping classes. The wizard's mapping and the CSS_* settings are kept in the
' batch class's custom storage strings and read back when a batch class is opened again:
'   batch class  TM.CSS_<flag> ("1"/"0"; CSS_CopyProject in TM.COPYPROJECT, CSS_1stServerDoExtraction in
'                TM.1stServer.DoExtraction), TM.BatchFields (batch field mappings), TM.GUID, TM.DELVER,
'                TM.UseUTF7, TM.ProjectTemp, TM.ProjectLastSaved, TM.ProjectCheckSum, TM.CaptureVersion
'   doc class    GUID_CSS_DC_* (fields, tables with their columns, display fields, classification result)
'   form type    GUID_CSS_FT_TMCLASS (extraction classes of the result mappings)
'   folder class GUID_CSS_FC_* (level, folder field mappings, display fields)
' Lists are records separated by CSSDelimiter213 with parts separated by CSSDelimiter212; strings other
' than the folder level are encoded with EncodeCSS.
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Cascade.Project

Namespace Kofax.Capture.Mailroom.Common

    Public Module [Global]
        Public Function EncodeCSS(s As String) As String
            If String.IsNullOrEmpty(s) Then Return ""
            Return System.Text.Encoding.ASCII.GetString(System.Text.Encoding.UTF7.GetBytes(s))
        End Function

        Public Function DecodeCSS(s As String) As String
            If String.IsNullOrEmpty(s) Then Return ""
            Return System.Text.Encoding.UTF7.GetString(System.Text.Encoding.ASCII.GetBytes(s))
        End Function

        ''' The capture server folder.
        Public Function ServerPath() As String
            Dim p = Kofax.Capture.BatchDef.AscentInfo.ServerPath
            If String.IsNullOrEmpty(p) Then p = Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath
            Return If(p, "")
        End Function

        ''' The extraction database folder below the server folder (created when missing).
        Public Function DbPath() As String
            Dim p = Path.Combine(ServerPath(), "TransformationDB")
            Try
                Directory.CreateDirectory(p)
            Catch
            End Try
            Return p
        End Function

        Public Function GetTimeStampAsFileTime(fileName As String) As Long
            Return File.GetLastWriteTimeUtc(fileName).ToFileTimeUtc()
        End Function

        Public Function LoadProject(fileName As String, ByRef errors As String) As CscProject
            Return LoadProject(CType(0, CscLoadOptions), fileName, errors)
        End Function

        Public Function LoadProject(options As CscLoadOptions, fileName As String, ByRef errors As String) As CscProject
            Dim project As New CscProject()
            project.LoadOptions = options
            Try
                project.Load(fileName)
                errors = ""
                Return project
            Catch ex As Exception
                errors = ex.Message
                Return Nothing
            End Try
        End Function
    End Module

    ''' Keyed by lower-case names (compared without regard to case); the default indexer gives Nothing
    ''' for a missing key.
    Public Class ACMappingCollection(Of T As Class)
        Inherits SortedList(Of String, T)

        Private NotInheritable Class LowerComparer
            Implements IComparer(Of String)
            Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
                Return String.CompareOrdinal(If(x, "").ToLowerInvariant(), If(y, "").ToLowerInvariant())
            End Function
        End Class

        Public Sub New()
            MyBase.New(New LowerComparer())
        End Sub

        Default Public Shadows Property Item(key As String) As T
            Get
                Dim value As T = Nothing
                If key IsNot Nothing AndAlso TryGetValue(key, value) Then Return value
                Return Nothing
            End Get
            Set(value As T)
                MyBase.Item(key) = value
            End Set
        End Property
    End Class

    Public Class ColInfo
        Public Property GlobalColumnID As Integer = -1
        Public Property ACColName As String = ""
        Public Property ExistsInAC As Boolean
        Public Property CscColumnName As String = ""
    End Class

    Public Class ACTableMapping
        Friend ReadOnly Columns As New List(Of ColInfo)
        Public Property TableModelName As String = ""

        Public Function GetColumnCount() As Integer
            Return Columns.Count
        End Function

        Public Function GetColumn(index As Integer) As ColInfo
            Return Columns(index)
        End Function

        Public Function GetColumnByACColumnName(acName As String) As ColInfo
            If String.IsNullOrEmpty(acName) Then Return Nothing
            Return Columns.FirstOrDefault(Function(c) String.Equals(c.ACColName, acName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetColumnByExtractionColumnName(name As String) As ColInfo
            Return Columns.FirstOrDefault(Function(c) c.GlobalColumnID >= 0 AndAlso c.CscColumnName = name)
        End Function

        Public Function GetColumnFieldByGlobalColumnID(id As Integer) As ColInfo
            If id < 0 Then Return Nothing
            Return Columns.FirstOrDefault(Function(c) c.GlobalColumnID = id)
        End Function

        ''' Maps the global column to the capture column acName; a capture column holds one global column.
        Public Sub AssignColumn(globalColumnId As Integer, acName As String)
            Dim holder = GetColumnByACColumnName(acName)
            Dim target = If(globalColumnId >= 0, GetColumnFieldByGlobalColumnID(globalColumnId), holder)
            If target Is Nothing Then
                target = New ColInfo With {.GlobalColumnID = globalColumnId}
                Columns.Add(target)
            End If
            Dim exists = holder IsNot Nothing AndAlso holder.ExistsInAC
            If holder IsNot Nothing AndAlso holder IsNot target Then
                If holder.GlobalColumnID < 0 Then Columns.Remove(holder) Else holder.ACColName = "" : holder.ExistsInAC = False
            End If
            If target.ExistsInAC AndAlso Not String.Equals(target.ACColName, acName, StringComparison.OrdinalIgnoreCase) Then
                ' the capture column it held stays in the table, now unmapped
                Columns.Add(New ColInfo With {.ACColName = target.ACColName, .ExistsInAC = True})
            End If
            target.ACColName = acName
            target.ExistsInAC = exists
        End Sub

        Public Sub UnAssignColumn(acName As String)
            Dim col = GetColumnByACColumnName(acName)
            If col Is Nothing Then Return
            If col.ExistsInAC Then
                ' keep the existing capture column, without a global column
                If col.GlobalColumnID >= 0 Then Columns.Add(New ColInfo With {.GlobalColumnID = col.GlobalColumnID, .CscColumnName = col.CscColumnName})
                col.GlobalColumnID = -1
                col.CscColumnName = ""
            Else
                col.ACColName = ""
            End If
        End Sub

        ''' One part per column: "id:acName:cscName" (names escaped), for CSS_Tables.
        Friend Function ColumnParts() As IEnumerable(Of String)
            Return Columns.Select(Function(c) c.GlobalColumnID & ":" & Uri.EscapeDataString(c.ACColName) & ":" & Uri.EscapeDataString(c.CscColumnName))
        End Function

        Friend Sub RestoreColumn(part As String, acColumnExists As Func(Of String, Boolean))
            Dim p = part.Split(":"c)
            If p.Length < 3 Then Return
            Dim id As Integer
            If Not Integer.TryParse(p(0), id) Then Return
            Dim ac = Uri.UnescapeDataString(p(1)), csc = Uri.UnescapeDataString(p(2))
            If ac <> "" AndAlso Not acColumnExists(ac) Then ac = ""
            Dim col = If(GetColumnByACColumnName(ac), GetColumnFieldByGlobalColumnID(id))
            If col Is Nothing Then
                col = New ColInfo()
                Columns.Add(col)
            End If
            col.GlobalColumnID = id
            col.CscColumnName = csc
            If ac <> "" Then col.ACColName = ac : col.ExistsInAC = True
        End Sub
    End Class

    Public Class ACFieldMapping
        Private _table As ACTableMapping
        Private _x As String = ""
        Public Property ACFieldName As String = ""
        Public Property XDocFieldName As String
            Get
                Return _x
            End Get
            Set(value As String)
                _x = If(value, "")
            End Set
        End Property
        Public Property ExistsInAC As Boolean
        Public Property IsTable As Boolean
        Public Property UseAsDisplayField As Boolean
        Public Property Verify As Boolean

        Public Function GetTableMapping() As ACTableMapping
            Return _table
        End Function

        Friend Function EnsureTableMapping() As ACTableMapping
            If _table Is Nothing Then _table = New ACTableMapping()
            Return _table
        End Function

        ''' Builds the table mapping with one (unassigned) column per global column of the project.
        Public Sub InitTableMappingForSetup(tableModelName As String, globalColumns As CscGlobalColumns)
            Dim isNew = _table Is Nothing
            Dim t = EnsureTableMapping()
            If isNew OrElse Not String.IsNullOrEmpty(tableModelName) Then t.TableModelName = If(tableModelName, "")
            If globalColumns Is Nothing Then Return
            For i = 0 To globalColumns.Count - 1
                Dim gc = globalColumns.ItemByIndex(i)
                If t.GetColumnFieldByGlobalColumnID(gc.ID) Is Nothing Then
                    t.Columns.Add(New ColInfo With {.GlobalColumnID = gc.ID, .CscColumnName = gc.DisplayNameLocalizations.Default})
                End If
            Next
        End Sub
    End Class

    Public Class ACDocClassFieldMapping
        Private _cls As String = ""
        Public Sub New(docClassName As String)
            Me.DocClassName = docClassName
        End Sub
        Public ReadOnly Property DocClassName As String
        Public ReadOnly Property FieldMappings As New ACMappingCollection(Of ACFieldMapping)
        Public Property ClsResultField As String
            Get
                Return _cls
            End Get
            Set(value As String)
                _cls = If(value, "")
            End Set
        End Property

        Public Function GetTableFieldCount() As Integer
            Return FieldMappings.Values.Where(Function(f) f.IsTable).Count()
        End Function

        ''' Assigned index fields: acName, extraction field, verify.
        Public ReadOnly Property CSS_Fields As String
            Get
                Return ACBatchMapping.Pack(From f In FieldMappings.Values Where Not f.IsTable AndAlso f.XDocFieldName <> ""
                                           Select {f.ACFieldName, f.XDocFieldName, If(f.Verify, "1", "0")})
            End Get
        End Property

        ''' Tables: acName, extraction table, table model, then one part per column.
        Public ReadOnly Property CSS_Tables As String
            Get
                Return ACBatchMapping.Pack(From f In FieldMappings.Values Where f.IsTable Select TableRecord(f))
            End Get
        End Property

        Private Shared Function TableRecord(f As ACFieldMapping) As String()
            Dim t = f.GetTableMapping()
            Dim head = {f.ACFieldName, f.XDocFieldName, If(t Is Nothing, "", t.TableModelName)}
            Return If(t Is Nothing, head, head.Concat(t.ColumnParts()).ToArray())
        End Function

        Public ReadOnly Property CSS_DC_DISPLAYFIELDS As String
            Get
                Return ACBatchMapping.Pack({(From f In FieldMappings.Values Where f.UseAsDisplayField Select f.ACFieldName).ToArray()})
            End Get
        End Property
    End Class

    Public Class ACFolderFieldMapping
        Private _x As String = ""
        Public Sub New(acFolderFieldName As String, existsInAC As Boolean)
            Me.ACFolderFieldName = acFolderFieldName
            Me.ExistsInAC = existsInAC
        End Sub
        Public ReadOnly Property ACFolderFieldName As String
        Public Property XFolderFieldName As String
            Get
                Return _x
            End Get
            Set(value As String)
                _x = If(value, "")
            End Set
        End Property
        Public Property ExistsInAC As Boolean
        Public Property UseAsDisplayField As Boolean
        Public Property Verify As Boolean
    End Class

    Public Class ACFolderMapping
        Public Sub New(folderClassName As String)
            Me.FolderClassName = folderClassName
        End Sub
        Public ReadOnly Property FolderClassName As String
        Public Property AssignedFolderLevel As Integer = -1
        Public ReadOnly Property FieldMappings As New ACMappingCollection(Of ACFolderFieldMapping)

        Public Function FieldMapping(xFolderFieldName As String) As ACFolderFieldMapping
            If String.IsNullOrEmpty(xFolderFieldName) Then Return Nothing
            Return FieldMappings.Values.FirstOrDefault(Function(f) f.XFolderFieldName = xFolderFieldName)
        End Function

        Public Function GetFieldMappingByXFolderField(xFolderFieldName As String) As ACFolderFieldMapping
            Return FieldMapping(xFolderFieldName)
        End Function

        Public ReadOnly Property CSS_FC_FOLDERFIELDS As String
            Get
                Return ACBatchMapping.Pack(From f In FieldMappings.Values Where f.XFolderFieldName <> ""
                                           Select {f.ACFolderFieldName, f.XFolderFieldName, If(f.Verify, "1", "0")})
            End Get
        End Property

        Public ReadOnly Property CSS_FC_DISPLAYFIELDS As String
            Get
                Return ACBatchMapping.Pack({(From f In FieldMappings.Values Where f.UseAsDisplayField Select f.ACFolderFieldName).ToArray()})
            End Get
        End Property
    End Class

    Public Class ACResultMapping
        Private ReadOnly _owner As ACBatchMapping
        Public Sub New(batchMapping As ACBatchMapping)
            _owner = batchMapping
        End Sub
        Public Property DocumentClassName As String = ""
        Public Property FormTypeName As String = ""
        Public Property ExtractionClass As String = ""

        ''' The field mapping of DocumentClassName that takes the extraction field, or Nothing.
        Public Function FieldMapping(extractionFieldName As String) As ACFieldMapping
            Dim dc = _owner?.GetDocClassFieldMapping(DocumentClassName)
            If dc Is Nothing OrElse String.IsNullOrEmpty(extractionFieldName) Then Return Nothing
            Return dc.FieldMappings.Values.FirstOrDefault(Function(f) f.XDocFieldName = extractionFieldName)
        End Function
    End Class

    Public Class ACBatchMapping
        Public Const GUID_CSS_DC_EXTRACTIONFIELDS As String = "TM.DC.ExtractionFields"
        Public Const GUID_CSS_DC_TABLEFIELDS As String = "TM.DC.TableFields"
        Public Const GUID_CSS_DC_CLASSIFICATIONRESULT_INDEXFIELD As String = "TM.DC.ClassificationResultIndexField"
        Public Const GUID_CSS_DC_DISPLAYFIELDS As String = "TM.DC.DisplayFields"
        Public Const GUID_CSS_FC_DISPLAYFIELDS As String = "TM.FC.DisplayFields"
        Public Const GUID_CSS_FC_FOLDERLEVEL As String = "TM.FC.FolderLevel"
        Public Const GUID_CSS_FC_FOLDERFIELDS As String = "TM.FC.FolderFields"
        Public Const GUID_CSS_FT_TMCLASS As String = "TM.FT.TMClass"
        Private Const KeyBatchFields As String = "TM.BatchFields"

        ''' 0: delimiters ChrW(212)/ChrW(213); otherwise two private-use characters no name contains.
        Public Shared Property CSSDelimiterVersion As Integer
        Public Shared Property CSSUseUTF7Encoding As Boolean = True

        Public Shared ReadOnly Property CSSDelimiter212 As Char
            Get
                Return Delimiter(CSSDelimiterVersion, 0)
            End Get
        End Property

        Public Shared ReadOnly Property CSSDelimiter213 As Char
            Get
                Return Delimiter(CSSDelimiterVersion, 1)
            End Get
        End Property

        Private Shared Function Delimiter(version As Integer, which As Integer) As Char
            Return ChrW(If(version = 0, 212, &HE0D4) + which)
        End Function

        Friend Shared Function Pack(records As IEnumerable(Of String())) As String
            Return String.Join(CStr(CSSDelimiter213), records.Select(Function(r) String.Join(CStr(CSSDelimiter212), r)))
        End Function

        Private Shared Function Unpack(s As String, version As Integer) As List(Of String())
            Return (From r In If(s, "").Split(Delimiter(version, 1)) Where r <> "" Select r.Split(Delimiter(version, 0))).ToList()
        End Function

        Private Shared Function Part(r As String(), i As Integer) As String
            Return If(i < r.Length, r(i), "")
        End Function

        Public Event ACDocumentClassForSetup(oDocumentClass As IDocumentClass)
        Public Event ACFolderClassForSetup(oFolderClass As IFolderClass, nAssignedLevel As Integer)
        Public Event ACFormTypeForSetup(sDocClassName As String, oFormType As IFormType)
        Public Event GetProjectForSync(ByRef oProject As CscProject)
        Public Event SyncNeeded(bFlag As Boolean)

        Private ReadOnly _batchClass As IBatchClass
        Private _readVersion As Integer
        Private ReadOnly _assigned As New List(Of String)

        Public ReadOnly Property FieldMappings As New ACMappingCollection(Of ACDocClassFieldMapping)
        Public ReadOnly Property ResultMappings As New ACMappingCollection(Of ACResultMapping)
        Public ReadOnly Property FolderMappings As New ACMappingCollection(Of ACFolderMapping)
        Public ReadOnly Property BatchFieldMappings As New ACMappingCollection(Of ACFolderFieldMapping)
        Public Property MaxFolderLevel As Integer

#Region " CSS_* settings (persisted by SynchronizeProperties, read back in the constructor) "
        Public Property CSS_AllowBatchEditing As Boolean
        Public Property CSS_AllowDelete As Boolean
        Public Property CSS_DRAllowDelete As Boolean
        Public Property CSS_AllowAdd As Boolean
        Public Property CSS_AllowCopy As Boolean
        Public Property CSS_AllowAutoFoldering As Boolean
        Public Property CSS_AllowOnlineLearning As Boolean
        Public Property CSS_CopyProject As Boolean = True
        Public Property CSS_SuppressReporting As Boolean
        Public Property CSS_CreateFieldXvalues As Boolean = True
        Public Property CSS_ExposeUniqueID As Boolean
        Public Property CSS_DeleteEmptyBatchOnClose As Boolean
        Public Property CSS_ImportBarcodesOnClose As Boolean
        Public Property CSS_1stServerDoExtraction As Boolean = True
        Public Property CSS_2ndServerRepeatAutoFoldering As Boolean
        Public Property CSS_ImportPDF As Boolean
        Public Property CSS_AllowScripting As Boolean
        Public Property CSS_AllowAnnotations As Boolean
        Public Property CSS_DRAllowScripting As Boolean
        Public Property CSS_DRAllowCopyPaste As Boolean
        Public Property CSS_DRAllowAnnotations As Boolean
        Public Property CSS_DREnableDocSorting As Boolean
        Public Property CSS_VerAllowScripting As Boolean
        Public Property CSS_VerAllowAnnotations As Boolean

        Private Shared Function FlagProperties() As IEnumerable(Of Reflection.PropertyInfo)
            Return GetType(ACBatchMapping).GetProperties().Where(Function(p) p.Name.StartsWith("CSS_") AndAlso p.PropertyType Is GetType(Boolean) AndAlso p.CanWrite)
        End Function

        Private Shared Function FlagKey(name As String) As String
            Select Case name
                Case NameOf(CSS_CopyProject) : Return "TM.COPYPROJECT"
                Case NameOf(CSS_1stServerDoExtraction) : Return "TM.1stServer.DoExtraction"
                Case Else : Return "TM." & name
            End Select
        End Function

        Public Sub InternalSetCSSCreateFieldXvalues()
            CSS_CreateFieldXvalues = True
        End Sub

        Public Sub SynchronizeProperties()
            For Each p In FlagProperties()
                _batchClass.CustomStorageString(FlagKey(p.Name)) = If(CBool(p.GetValue(Me)), "1", "0")
            Next
        End Sub
#End Region

        Public Sub New(batchClass As IBatchClass)
            _batchClass = batchClass
            For Each p In FlagProperties()
                Dim s = Read(Function() _batchClass.CustomStorageString(FlagKey(p.Name)))
                If Not String.IsNullOrEmpty(s) Then p.SetValue(Me, s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase))
            Next
            CSSDelimiterVersion = If(String.IsNullOrEmpty(Read(Function() _batchClass.CustomStorageString("TM.DELVER"))), 0, 1)
            _readVersion = CSSDelimiterVersion
            CSSUseUTF7Encoding = DecodeCSS(Read(Function() _batchClass.CustomStorageString("TM.UseUTF7"))) <> ""
            InitializeMapping(Nothing, True)
        End Sub

        ''' Reads a custom storage string; Nothing when the key is missing.
        Private Shared Function Read(getter As Func(Of String)) As String
            Try
                Return getter()
            Catch
                Return Nothing
            End Try
        End Function

#Region " Folder levels "
        ''' The live list: index = folder level (0 = batch level, not used).
        Public Function GetAssignedFolderClasses() As List(Of String)
            Return _assigned
        End Function

        Public Property AssignedACFolderClass(level As Integer) As String
            Get
                If level < 0 OrElse level >= _assigned.Count Then Return ""
                Return If(_assigned(level), "")
            End Get
            Set(value As String)
                If level < 0 Then Return
                While _assigned.Count <= level
                    _assigned.Add("")
                End While
                _assigned(level) = If(value, "")
            End Set
        End Property

        Public Sub ResetFolderInfo(maxLevel As Integer)
            MaxFolderLevel = Math.Max(0, maxLevel + 1)
            _assigned.Clear()
            _assigned.AddRange(Enumerable.Repeat("", MaxFolderLevel))
        End Sub
#End Region

#Region " Lookups "
        Public Function GetDocClassFieldMapping(name As String) As ACDocClassFieldMapping
            Return FieldMappings(name)
        End Function

        Public Function GetDocClassFieldMapping(index As Integer) As ACDocClassFieldMapping
            Return FieldMappings.Values(index)
        End Function

        Public Function GetDocClassFieldMappingCount() As Integer
            Return FieldMappings.Count
        End Function

        Public Function GetFolderMapping(index As Integer) As ACFolderMapping
            Return FolderMappings.Values(index)
        End Function

        Public Function GetFolderMappingCount() As Integer
            Return FolderMappings.Count
        End Function

        Public Function GetFolderMappingByFolderClassName(name As String) As ACFolderMapping
            Return FolderMappings(name)
        End Function
#End Region

#Region " Batch fields "
        Public Function GetBatchFieldCount() As Integer
            Return BatchFieldMappings.Count
        End Function

        Public Function BatchFieldMapping(index As Integer) As ACFolderFieldMapping
            Return BatchFieldMappings.Values(index)
        End Function

        ''' The batch field mapping that takes the extraction folder field xName, or Nothing.
        Public Function BatchFieldMapping(xName As String) As ACFolderFieldMapping
            If String.IsNullOrEmpty(xName) Then Return Nothing
            Return BatchFieldMappings.Values.FirstOrDefault(Function(m) m.XFolderFieldName = xName)
        End Function

        Public Sub AddBatchFieldMapping(mapping As ACFolderFieldMapping)
            BatchFieldMappings.Add(mapping.ACFolderFieldName.ToLower(), mapping)
        End Sub

        Public Sub AssignField(xName As String, acName As String)
            Dim m = BatchFieldMappings(acName)
            If m Is Nothing Then
                m = New ACFolderFieldMapping(acName, False)
                AddBatchFieldMapping(m)
            End If
            m.XFolderFieldName = xName
        End Sub

        ''' Clears the assignment of the batch field named name, or of the one taking extraction field name.
        Public Sub UnAssignField(name As String)
            If String.IsNullOrEmpty(name) Then Return
            Dim m = If(BatchFieldMappings(name), BatchFieldMapping(name))
            If m Is Nothing Then Return
            m.XFolderFieldName = ""
            m.UseAsDisplayField = False
        End Sub

        Public Sub ClearBatchFieldMapping()
            For i = BatchFieldMappings.Count - 1 To 0 Step -1
                Dim m = BatchFieldMappings.Values(i)
                If Not m.ExistsInAC Then
                    BatchFieldMappings.RemoveAt(i)
                Else
                    m.XFolderFieldName = "" : m.UseAsDisplayField = False : m.Verify = False
                End If
            Next
        End Sub
#End Region

#Region " Building the mapping from the batch class "
        Public Sub ClearMapping()
            FieldMappings.Clear()
            FolderMappings.Clear()
            ResultMappings.Clear()
        End Sub

        ''' Rebuilds the mapping from the batch class's contents and, when recovering, from what the last
        ''' synchronization stored; then reports each document class, its form types and each folder class.
        Public Sub InitializeMapping(project As CscProject, recover As Boolean)
            Dim v = _readVersion
            Dim docClasses = _batchClass.DocumentClasses
            For i = 1 To docClasses.Count
                Dim dc = docClasses.Item(i)
                Dim m = GetDocClassFieldMapping(dc.Name)
                If m Is Nothing Then
                    m = New ACDocClassFieldMapping(dc.Name)
                    FieldMappings.Add(dc.Name.ToLower(), m)
                End If
                Dim tableColumns As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
                For Each t In HostTables(dc)
                    Dim fm = GetOrAddField(m, t.Key)
                    fm.IsTable = True
                    Dim tm = fm.EnsureTableMapping()
                    For Each col In t.Value
                        Dim ci = tm.GetColumnByACColumnName(col)
                        If ci Is Nothing Then
                            ci = New ColInfo With {.ACColName = col}
                            tm.Columns.Add(ci)
                        End If
                        ci.ExistsInAC = True
                    Next
                    tableColumns(t.Key) = t.Value
                Next
                For Each f In HostIndexFields(dc)
                    Dim fm = GetOrAddField(m, f.Name)
                    fm.Verify = f.Verify
                Next
                If recover Then
                    Dim cls = DecodeCSS(Read(Function() dc.CustomStorageString(GUID_CSS_DC_CLASSIFICATIONRESULT_INDEXFIELD)))
                    If m.FieldMappings(cls) IsNot Nothing Then m.ClsResultField = m.FieldMappings(cls).ACFieldName
                    For Each r In Unpack(DecodeCSS(Read(Function() dc.CustomStorageString(GUID_CSS_DC_EXTRACTIONFIELDS))), v)
                        Dim fm = m.FieldMappings(r(0))
                        If fm Is Nothing OrElse fm.IsTable Then Continue For
                        fm.XDocFieldName = Part(r, 1)
                        fm.Verify = Part(r, 2) = "1"
                    Next
                    For Each r In Unpack(DecodeCSS(Read(Function() dc.CustomStorageString(GUID_CSS_DC_TABLEFIELDS))), v)
                        Dim fm = m.FieldMappings(r(0))
                        If fm Is Nothing OrElse Not fm.IsTable Then Continue For
                        fm.XDocFieldName = Part(r, 1)
                        Dim tm = fm.EnsureTableMapping()
                        tm.TableModelName = Part(r, 2)
                        Dim cols As List(Of String) = Nothing
                        If Not tableColumns.TryGetValue(fm.ACFieldName, cols) Then cols = New List(Of String)
                        For k = 3 To r.Length - 1
                            tm.RestoreColumn(r(k), Function(n) cols.Contains(n, StringComparer.OrdinalIgnoreCase))
                        Next
                    Next
                    For Each r In Unpack(DecodeCSS(Read(Function() dc.CustomStorageString(GUID_CSS_DC_DISPLAYFIELDS))), v)
                        For Each n In r
                            If m.FieldMappings(n) IsNot Nothing Then m.FieldMappings(n).UseAsDisplayField = True
                        Next
                    Next
                    For j = 1 To dc.FormTypes.Count
                        Dim ft = dc.FormTypes.Item(j)
                        For Each r In Unpack(DecodeCSS(Read(Function() ft.CustomStorageString(GUID_CSS_FT_TMCLASS))), v)
                            For Each x In r.Where(Function(s) s <> "")
                                If project IsNot Nothing AndAlso project.ClassByName(x) Is Nothing Then Continue For
                                ResultMappings(x.ToLower()) = New ACResultMapping(Me) With {.DocumentClassName = dc.Name, .FormTypeName = ft.Name, .ExtractionClass = x}
                            Next
                        Next
                    Next
                End If
            Next

            Dim folderClasses = _batchClass.FolderClasses
            For i = 1 To folderClasses.Count
                Dim fc = folderClasses.Item(i)
                Dim m = FolderMappings(fc.Name)
                If m Is Nothing Then
                    m = New ACFolderMapping(fc.Name)
                    FolderMappings.Add(fc.Name.ToLower(), m)
                End If
                For j = 1 To fc.IndexFields.Count
                    GetOrAddFolderField(m.FieldMappings, fc.IndexFields.Item(j).Name)
                Next
                If recover Then
                    Dim level As Integer
                    m.AssignedFolderLevel = If(Integer.TryParse(Read(Function() fc.CustomStorageString(GUID_CSS_FC_FOLDERLEVEL)), level), level, -1)
                    RestoreFolderFields(m.FieldMappings, Unpack(DecodeCSS(Read(Function() fc.CustomStorageString(GUID_CSS_FC_FOLDERFIELDS))), v),
                                        Unpack(DecodeCSS(Read(Function() fc.CustomStorageString(GUID_CSS_FC_DISPLAYFIELDS))), v).SelectMany(Function(r) r))
                End If
            Next

            For Each name In HostBatchFieldNames()
                GetOrAddFolderField(BatchFieldMappings, name)
            Next
            If recover Then
                Dim records = Unpack(DecodeCSS(Read(Function() _batchClass.CustomStorageString(KeyBatchFields))), v)
                RestoreFolderFields(BatchFieldMappings, records, records.Where(Function(r) Part(r, 3) = "1").Select(Function(r) r(0)))
            End If

            RebuildAssignedFolders(project)
            If project IsNot Nothing AndAlso (Not recover OrElse ProjectDiffersFromSynchronized(project)) Then RaiseEvent SyncNeeded(True)

            For i = 1 To docClasses.Count
                Dim dc = docClasses.Item(i)
                RaiseEvent ACDocumentClassForSetup(dc)
                For j = 1 To dc.FormTypes.Count
                    RaiseEvent ACFormTypeForSetup(dc.Name, dc.FormTypes.Item(j))
                Next
            Next
            For i = 1 To folderClasses.Count
                Dim fc = folderClasses.Item(i)
                RaiseEvent ACFolderClassForSetup(fc, FolderMappings(fc.Name).AssignedFolderLevel)
            Next
        End Sub

        Private Shared Function GetOrAddField(m As ACDocClassFieldMapping, name As String) As ACFieldMapping
            Dim fm = m.FieldMappings(name)
            If fm Is Nothing Then
                fm = New ACFieldMapping With {.ACFieldName = name}
                m.FieldMappings.Add(name.ToLower(), fm)
            End If
            fm.ExistsInAC = True
            Return fm
        End Function

        Private Shared Sub GetOrAddFolderField(fields As ACMappingCollection(Of ACFolderFieldMapping), name As String)
            If fields(name) Is Nothing Then fields.Add(name.ToLower(), New ACFolderFieldMapping(name, True))
            fields(name).ExistsInAC = True
        End Sub

        ''' Records: acName, extraction field, verify; displayNames: fields used as display fields.
        Private Shared Sub RestoreFolderFields(fields As ACMappingCollection(Of ACFolderFieldMapping), assigned As List(Of String()), displayNames As IEnumerable(Of String))
            For Each r In assigned
                Dim f = fields(r(0))
                If f Is Nothing Then Continue For
                f.XFolderFieldName = Part(r, 1)
                f.Verify = Part(r, 2) = "1"
            Next
            For Each n In displayNames
                If fields(n) IsNot Nothing Then fields(n).UseAsDisplayField = True
            Next
        End Sub

        ''' Puts each folder class at its level; a level the project does not have is dropped.
        Private Sub RebuildAssignedFolders(project As CscProject)
            For i = 0 To _assigned.Count - 1
                _assigned(i) = ""
            Next
            For Each m In FolderMappings.Values
                If m.AssignedFolderLevel <= 0 Then Continue For
                If m.AssignedFolderLevel >= _assigned.Count Then
                    If project IsNot Nothing Then m.AssignedFolderLevel = -1 : Continue For
                    AssignedACFolderClass(m.AssignedFolderLevel) = m.FolderClassName
                    MaxFolderLevel = Math.Max(MaxFolderLevel, _assigned.Count)
                Else
                    _assigned(m.AssignedFolderLevel) = m.FolderClassName
                End If
            Next
        End Sub

        Private Function ProjectDiffersFromSynchronized(project As CscProject) As Boolean
            Dim stored = DecodeCSS(Read(Function() _batchClass.CustomStorageString("TM.ProjectTemp")))
            If Not String.Equals(stored, project.FileName, StringComparison.OrdinalIgnoreCase) Then Return True
            Return Read(Function() _batchClass.CustomStorageString("TM.ProjectCheckSum")) <> CStr(project.ProjectCheckSum)
        End Function
#End Region

#Region " Host contents "
        ''' The document class's index fields that are not table columns.
        Private Shared Function HostIndexFields(dc As IDocumentClass) As List(Of IIndexField)
            Dim result As New List(Of IIndexField)
            For i = 1 To dc.IndexFields.Count
                If dc.IndexFields.Item(i).TableDefinition Is Nothing Then result.Add(dc.IndexFields.Item(i))
            Next
            Return result
        End Function

        ''' Table name -> names of its column index fields.
        Private Shared Function HostTables(dc As IDocumentClass) As Dictionary(Of String, List(Of String))
            Dim result As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            For i = 1 To dc.TableDefinitions.Count
                Dim t = dc.TableDefinitions.Item(i)
                result(t.Name) = Enumerable.Range(1, t.IndexFields.Count).Select(Function(k) t.IndexFields.Item(k).Name).ToList()
            Next
            Return result
        End Function

        Private Function HostBatchFieldNames() As List(Of String)
            Dim result As New List(Of String)
            For i = 1 To _batchClass.BatchFields.Count
                result.Add(_batchClass.BatchFields.Item(i).Name)
            Next
            Return result
        End Function
#End Region

#Region " Writing back "
        ''' Writes the mapping, the settings and the project's identity into the batch class.
        Public Sub Synchronize()
            Dim project As CscProject = Nothing
            RaiseEvent GetProjectForSync(project)
            RefreshExistsInAC()

            Dim docClasses = _batchClass.DocumentClasses
            For i = 1 To docClasses.Count
                Dim dc = docClasses.Item(i)
                Dim m = GetDocClassFieldMapping(dc.Name)
                If m Is Nothing Then Continue For
                dc.CustomStorageString(GUID_CSS_DC_EXTRACTIONFIELDS) = EncodeCSS(m.CSS_Fields)
                dc.CustomStorageString(GUID_CSS_DC_TABLEFIELDS) = EncodeCSS(m.CSS_Tables)
                dc.CustomStorageString(GUID_CSS_DC_DISPLAYFIELDS) = EncodeCSS(m.CSS_DC_DISPLAYFIELDS)
                dc.CustomStorageString(GUID_CSS_DC_CLASSIFICATIONRESULT_INDEXFIELD) = EncodeCSS(m.ClsResultField)
                For j = 1 To dc.FormTypes.Count
                    Dim ft = dc.FormTypes.Item(j)
                    Dim classes = From r In ResultMappings.Values
                                  Where String.Equals(r.DocumentClassName, dc.Name, StringComparison.OrdinalIgnoreCase) AndAlso r.FormTypeName = ft.Name AndAlso r.ExtractionClass <> ""
                                  Select r.ExtractionClass
                    ft.CustomStorageString(GUID_CSS_FT_TMCLASS) = EncodeCSS(Pack({classes.ToArray()}))
                Next
            Next
            Dim folderClasses = _batchClass.FolderClasses
            For i = 1 To folderClasses.Count
                Dim fc = folderClasses.Item(i)
                Dim m = FolderMappings(fc.Name)
                If m Is Nothing Then Continue For
                fc.CustomStorageString(GUID_CSS_FC_FOLDERLEVEL) = CStr(m.AssignedFolderLevel)
                fc.CustomStorageString(GUID_CSS_FC_FOLDERFIELDS) = EncodeCSS(m.CSS_FC_FOLDERFIELDS)
                fc.CustomStorageString(GUID_CSS_FC_DISPLAYFIELDS) = EncodeCSS(m.CSS_FC_DISPLAYFIELDS)
            Next
            _batchClass.CustomStorageString(KeyBatchFields) = EncodeCSS(Pack(
                From f In BatchFieldMappings.Values Where f.ExistsInAC AndAlso (f.XFolderFieldName <> "" OrElse f.UseAsDisplayField)
                Select {f.ACFolderFieldName, f.XFolderFieldName, If(f.Verify, "1", "0"), If(f.UseAsDisplayField, "1", "0")}))

            SynchronizeProperties()
            If String.IsNullOrEmpty(Read(Function() _batchClass.CustomStorageString("TM.GUID"))) Then ResetGuid()
            _batchClass.CustomStorageString("TM.DELVER") = If(CSSDelimiterVersion = 0, "", CStr(CSSDelimiterVersion))
            _batchClass.CustomStorageString("TM.UseUTF7") = EncodeCSS("1")
            CSSUseUTF7Encoding = True
            _readVersion = CSSDelimiterVersion
            If project IsNot Nothing AndAlso Not String.IsNullOrEmpty(project.FileName) Then
                _batchClass.CustomStorageString("TM.ProjectTemp") = EncodeCSS(project.FileName)
                _batchClass.CustomStorageString("TM.ProjectLastSaved") = CStr(GetTimeStampAsFileTime(project.FileName))
                _batchClass.CustomStorageString("TM.ProjectCheckSum") = CStr(project.ProjectCheckSum)
            End If
            RaiseEvent SyncNeeded(False)
        End Sub

        ''' Marks every mapping whose capture object now exists in the batch class.
        Private Sub RefreshExistsInAC()
            Dim docClasses = _batchClass.DocumentClasses
            For i = 1 To docClasses.Count
                Dim dc = docClasses.Item(i)
                Dim m = GetDocClassFieldMapping(dc.Name)
                If m Is Nothing Then Continue For
                Dim fields = HostIndexFields(dc).Select(Function(f) f.Name).ToList()
                Dim tables = HostTables(dc)
                For Each fm In m.FieldMappings.Values
                    If fm.IsTable Then
                        fm.ExistsInAC = tables.ContainsKey(fm.ACFieldName)
                        If fm.GetTableMapping() Is Nothing Then Continue For
                        For Each c In fm.GetTableMapping().Columns
                            c.ExistsInAC = fm.ExistsInAC AndAlso c.ACColName <> "" AndAlso tables(fm.ACFieldName).Contains(c.ACColName, StringComparer.OrdinalIgnoreCase)
                        Next
                    Else
                        fm.ExistsInAC = fields.Contains(fm.ACFieldName, StringComparer.OrdinalIgnoreCase)
                    End If
                Next
            Next
            Dim folderClasses = _batchClass.FolderClasses
            For i = 1 To folderClasses.Count
                Dim fc = folderClasses.Item(i)
                Dim m = FolderMappings(fc.Name)
                If m Is Nothing Then Continue For
                For j = 1 To fc.IndexFields.Count
                    If m.FieldMappings(fc.IndexFields.Item(j).Name) IsNot Nothing Then m.FieldMappings(fc.IndexFields.Item(j).Name).ExistsInAC = True
                Next
            Next
            For Each name In HostBatchFieldNames()
                If BatchFieldMappings(name) IsNot Nothing Then BatchFieldMappings(name).ExistsInAC = True
            Next
        End Sub

        Public Sub ResetGuid()
            _batchClass.CustomStorageString("TM.GUID") = Guid.NewGuid().ToString("B").ToUpperInvariant()
        End Sub

        ''' Records the version of the capture host the batch class was last published with: the number
        ''' the host's title ends with, else the host program's version.
        Public Sub SetCaptureVersion()
            Dim title = If(Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.AppTitle, "")
            Dim version = System.Text.RegularExpressions.Regex.Match(title, "\d+(\.\d+)*(?=\s*$)").Value
            If version = "" Then version = If(Reflection.Assembly.GetEntryAssembly()?.GetName().Version?.ToString(), "")
            _batchClass.CustomStorageString("TM.CaptureVersion") = version
        End Sub
#End Region
    End Class

End Namespace
