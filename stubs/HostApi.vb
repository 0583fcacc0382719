' Stands in for the capture host's programming interfaces that the plug-ins use: the administration
' object model (batch classes, document classes, form types, folder classes, index fields, tables,
' field types, queues, menus, import/export arguments), the COM object wrapper, the host's ordered
' collection, the export-connector setup types, the host info/configuration classes and the backend.
' Everything lives in memory; a host program or a test creates and fills it (HostApplication and
' the other Host* classes), and the plug-ins read and change it through the interfaces.

Namespace Kofax.Capture.AdminModule.InteropServices

    ''' <summary>Something the host names (every object of the model).</summary>
    Public Interface IHostNamed
        ReadOnly Property Name As String
    End Interface

    ''' <summary>Named text values kept with an object. Reading a missing key throws.</summary>
    Public Interface IHostCustomStorage
        Property CustomStorageString(name As String) As String
    End Interface

    ''' <summary>1-based host collection, indexed by position (Integer) or name (String).</summary>
    Public Interface IHostCollection(Of T)
        Inherits IEnumerable(Of T)
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(index As Object) As T
    End Interface

    Public Interface IBatchClasses : Inherits IHostCollection(Of IBatchClass) : End Interface
    Public Interface IDocumentClasses : Inherits IHostCollection(Of IDocumentClass) : End Interface
    Public Interface IFormTypes : Inherits IHostCollection(Of IFormType) : End Interface
    Public Interface IFolderClasses : Inherits IHostCollection(Of IFolderClass) : End Interface
    Public Interface IIndexFields : Inherits IHostCollection(Of IIndexField) : End Interface
    Public Interface ITableDefinitions : Inherits IHostCollection(Of ITableDefinition) : End Interface
    Public Interface IFieldTypes : Inherits IHostCollection(Of IFieldType) : End Interface
    Public Interface IQueues : Inherits IHostCollection(Of IQueue) : End Interface
    Public Interface IBatchFields : Inherits IHostCollection(Of IBatchField) : End Interface

    Public Interface IAdminApplication
        ReadOnly Property ModuleID As String
        Sub AddMenu(menuId As String, menuText As String, parentMenu As String, tag As String)
        ReadOnly Property ActiveBatchClass As IBatchClass
        ReadOnly Property BatchClasses As IBatchClasses
        ReadOnly Property DocumentClasses As IDocumentClasses
        ReadOnly Property FolderClasses As IFolderClasses
        ReadOnly Property FieldTypes As IFieldTypes
        Function CreateFieldType(name As String) As IFieldType
        Function CreateDocumentClass(name As String) As IDocumentClass
        Function CreateFolderClass(name As String) As IFolderClass
    End Interface

    Public Interface AdminApplication : Inherits IAdminApplication : End Interface

    Public Interface IBatchClass
        Inherits IHostNamed, IHostCustomStorage
        ReadOnly Property CustomDataFolder(name As String) As String
        ReadOnly Property AssignedQueues As IQueues
        ReadOnly Property DocumentClasses As IDocumentClasses
        ReadOnly Property FolderClasses As IFolderClasses
        ReadOnly Property BatchFields As IBatchFields
        Sub InsertDocumentClass(documentClass As IDocumentClass)
        Sub InsertFolderClass(folderClass As IFolderClass)
        Function CreateBatchField(name As String, fieldType As IFieldType) As IBatchField
    End Interface

    Public Interface IDocumentClass
        Inherits IHostNamed, IHostCustomStorage
        ReadOnly Property FormTypes As IFormTypes
        ReadOnly Property IndexFields As IIndexFields
        ReadOnly Property TableDefinitions As ITableDefinitions
        Function CreateFormType(name As String) As IFormType
        Function CreateIndexField(name As String, fieldType As IFieldType) As IIndexField
        Function CreateTableDefinition(name As String, firstIndexField As IIndexField, reserved As Object) As ITableDefinition
    End Interface

    Public Interface DocumentClass : Inherits IDocumentClass : End Interface

    Public Interface IFormType : Inherits IHostNamed, IHostCustomStorage : End Interface

    Public Interface IFolderClass
        Inherits IHostNamed, IHostCustomStorage
        ReadOnly Property IndexFields As IIndexFields
        Function CreateIndexField(name As String, fieldType As IFieldType) As IIndexField
    End Interface

    Public Interface IIndexField
        Inherits IHostNamed
        Property Verify As Boolean
        ReadOnly Property FieldType As IFieldType
        ''' <summary>The table holding the field, or Nothing.</summary>
        ReadOnly Property TableDefinition As ITableDefinition
        Sub MoveIndexFieldToTable(table As ITableDefinition, reserved As Object)
    End Interface

    Public Interface ITableDefinition
        Inherits IHostNamed
        ReadOnly Property IndexFields As IIndexFields
    End Interface

    Public Interface IFieldType
        Inherits IHostNamed
        ReadOnly Property Numeric As Boolean
        Property Length As Integer
        ''' <summary>ODBC SQL type code (1 = CHAR, 12 = VARCHAR, 2..8, -5, -6 are numeric).</summary>
        Property SqlType As Integer
    End Interface

    Public Interface IQueue : Inherits IHostNamed : End Interface

    Public Interface IBatchField
        Inherits IHostNamed
        ReadOnly Property FieldType As IFieldType
    End Interface

    ''' <summary>Argument of the export event (1017).</summary>
    Public Class ExportEventArgs
        Inherits EventArgs
        Public Sub New(batchClass As IBatchClass, exportFolder As String)
            Me.BatchClass = batchClass
            Me.ExportFolder = exportFolder
        End Sub
        Public Property BatchClass As IBatchClass
        Public Property ExportFolder As String
    End Class

    ''' <summary>Argument of the import event (1016).</summary>
    Public Class ImportEventArgs
        Inherits EventArgs
        Public Sub New(batchClass As IBatchClass, importFolder As String)
            Me.BatchClass = batchClass
            Me.ImportFolder = importFolder
        End Sub
        Public Property BatchClass As IBatchClass
        Public Property ImportFolder As String
    End Class

    ' ---------------------------------------------------------------- concrete model

    ''' <summary>Base of every model object: a name and the custom storage strings.</summary>
    Public MustInherit Class HostObject
        Implements IHostNamed, IHostCustomStorage
        Private ReadOnly _storage As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Protected Sub New(name As String)
            Me.Name = CleanName(name)
            If Me.Name.Length = 0 Then Throw New ArgumentException("A name is required.", NameOf(name))
        End Sub

        Public Property Name As String Implements IHostNamed.Name

        Public Property CustomStorageString(key As String) As String Implements IHostCustomStorage.CustomStorageString
            Get
                Dim value As String = Nothing
                If key Is Nothing OrElse Not _storage.TryGetValue(key, value) Then
                    Throw New KeyNotFoundException(String.Format("'{0}' has no custom storage string '{1}'.", Name, key))
                End If
                Return value
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(key) Then Throw New ArgumentException("A key is required.", NameOf(key))
                _storage(key) = If(value, "")
            End Set
        End Property

        ''' <summary>All custom storage strings, for the host to list or fill.</summary>
        Public ReadOnly Property CustomStorage As IDictionary(Of String, String)
            Get
                Return _storage
            End Get
        End Property

        ''' <summary>The name the host keeps: without \ / : * ? " &lt; &gt; | and control characters, trimmed.</summary>
        Public Shared Function CleanName(name As String) As String
            Return New String((If(name, "")).Where(Function(c) Not Char.IsControl(c) AndAlso "\/:*?""<>|".IndexOf(c) < 0).ToArray()).Trim()
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class HostCollection(Of T As Class)
        Implements IHostCollection(Of T)
        Private ReadOnly _items As New List(Of T)

        Public ReadOnly Property Count As Integer Implements IHostCollection(Of T).Count
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As T Implements IHostCollection(Of T).Item
            Get
                If TypeOf index Is String Then
                    Dim found = Find(CStr(index))
                    If found Is Nothing Then Throw New ArgumentException(String.Format("No item named '{0}'.", index), NameOf(index))
                    Return found
                End If
                Dim i = CInt(index)
                If i < 1 OrElse i > _items.Count Then Throw New ArgumentOutOfRangeException(NameOf(index), i, String.Format("Valid positions are 1 to {0}.", _items.Count))
                Return _items(i - 1)
            End Get
        End Property

        ''' <summary>The item of that name (ignoring case), or Nothing.</summary>
        Public Function Find(name As String) As T
            Dim wanted = HostObject.CleanName(name)
            Return _items.FirstOrDefault(Function(x) String.Equals(DirectCast(CObj(x), IHostNamed).Name, wanted, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Contains(item As T) As Boolean
            Return _items.Contains(item)
        End Function

        Friend Sub Add(item As T, Optional unique As Boolean = True)
            Dim name = DirectCast(CObj(item), IHostNamed).Name
            If unique AndAlso Find(name) IsNot Nothing Then Throw New ArgumentException(String.Format("'{0}' already exists.", name))
            _items.Add(item)
        End Sub

        Friend Sub Remove(item As T)
            _items.Remove(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class HostBatchClasses : Inherits HostCollection(Of IBatchClass) : Implements IBatchClasses : End Class
    Public Class HostDocumentClasses : Inherits HostCollection(Of IDocumentClass) : Implements IDocumentClasses : End Class
    Public Class HostFormTypes : Inherits HostCollection(Of IFormType) : Implements IFormTypes : End Class
    Public Class HostFolderClasses : Inherits HostCollection(Of IFolderClass) : Implements IFolderClasses : End Class
    Public Class HostIndexFields : Inherits HostCollection(Of IIndexField) : Implements IIndexFields : End Class
    Public Class HostTableDefinitions : Inherits HostCollection(Of ITableDefinition) : Implements ITableDefinitions : End Class
    Public Class HostFieldTypes : Inherits HostCollection(Of IFieldType) : Implements IFieldTypes : End Class
    Public Class HostQueues : Inherits HostCollection(Of IQueue) : Implements IQueues : End Class
    Public Class HostBatchFields : Inherits HostCollection(Of IBatchField) : Implements IBatchFields : End Class

    ''' <summary>A menu entry a plug-in added with AddMenu, with the module that added it.</summary>
    Public Class HostMenuEntry
        Public Sub New(moduleId As String, text As String, parentMenu As String)
            Me.ModuleID = moduleId : Me.Text = text : Me.ParentMenu = parentMenu
        End Sub
        Public ReadOnly Property ModuleID As String
        Public ReadOnly Property Text As String
        Public ReadOnly Property ParentMenu As String
    End Class

    ''' <summary>
    ''' The administration application. Views made with ForModule share one set of data (batch
    ''' classes, global document and folder classes, field types, menus, active batch class) and
    ''' differ only in ModuleID, as the host hands each module's setup its own application object.
    ''' </summary>
    Public Class HostApplication
        Implements AdminApplication

        Private Class SharedData
            Public ReadOnly BatchClasses As New HostBatchClasses()
            Public ReadOnly DocumentClasses As New HostDocumentClasses()
            Public ReadOnly FolderClasses As New HostFolderClasses()
            Public ReadOnly FieldTypes As New HostFieldTypes()
            Public ReadOnly Menus As New List(Of HostMenuEntry)
            Public Active As IBatchClass
        End Class

        Private Shared _dataFolder As String
        Private ReadOnly _data As SharedData

        Public Sub New(Optional moduleId As String = "")
            Me.New(moduleId, New SharedData())
        End Sub

        Private Sub New(moduleId As String, data As SharedData)
            Me.ModuleID = moduleId
            _data = data
        End Sub

        ''' <summary>Another application object on the same data, for the given module.</summary>
        Public Function ForModule(moduleId As String) As HostApplication
            Return New HostApplication(moduleId, _data)
        End Function

        ''' <summary>
        ''' The host's data folder; batch classes' custom data folders lie below it. Defaults to
        ''' CustomData under the server path. Nothing is created.
        ''' </summary>
        Public Shared Property DataFolder As String
            Get
                If String.IsNullOrEmpty(_dataFolder) Then Return Path.Combine(Global.Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath, "CustomData")
                Return _dataFolder
            End Get
            Set(value As String)
                _dataFolder = value
            End Set
        End Property

        Public Property ModuleID As String Implements IAdminApplication.ModuleID

        ''' <summary>Every menu entry added with AddMenu, in order.</summary>
        Public ReadOnly Property Menus As List(Of HostMenuEntry)
            Get
                Return _data.Menus
            End Get
        End Property

        Public Sub AddMenu(menuId As String, menuText As String, parentMenu As String, tag As String) Implements IAdminApplication.AddMenu
            ' Only the module, text and parent menu are kept here; menuId and tag are dropped and
            ' no click event is ever raised. In the real admin application, picking the entry
            ' raises the menu-clicked event carrying that menu id.
            _data.Menus.Add(New HostMenuEntry(ModuleID, menuText, parentMenu))
        End Sub

        ''' <summary>The batch class set as active, else the first one, else Nothing.</summary>
        Public Property ActiveBatchClass As IBatchClass Implements IAdminApplication.ActiveBatchClass
            Get
                If _data.Active Is Nothing AndAlso _data.BatchClasses.Count > 0 Then Return _data.BatchClasses(1)
                Return _data.Active
            End Get
            Set(value As IBatchClass)
                If value IsNot Nothing AndAlso Not _data.BatchClasses.Contains(value) Then _data.BatchClasses.Add(value)
                _data.Active = value
            End Set
        End Property

        Public ReadOnly Property BatchClasses As IBatchClasses Implements IAdminApplication.BatchClasses
            Get
                Return _data.BatchClasses
            End Get
        End Property

        Public ReadOnly Property DocumentClasses As IDocumentClasses Implements IAdminApplication.DocumentClasses
            Get
                Return _data.DocumentClasses
            End Get
        End Property

        Public ReadOnly Property FolderClasses As IFolderClasses Implements IAdminApplication.FolderClasses
            Get
                Return _data.FolderClasses
            End Get
        End Property

        ''' <summary>Item(name) throws when the type is absent.</summary>
        Public ReadOnly Property FieldTypes As IFieldTypes Implements IAdminApplication.FieldTypes
            Get
                Return _data.FieldTypes
            End Get
        End Property

        Public Function CreateBatchClass(name As String) As HostBatchClass
            Dim bc As New HostBatchClass(name)
            _data.BatchClasses.Add(bc)
            Return bc
        End Function

        Public Function CreateFieldType(name As String) As IFieldType Implements IAdminApplication.CreateFieldType
            Dim ft As New HostFieldType(name)
            _data.FieldTypes.Add(ft)
            Return ft
        End Function

        Public Function CreateDocumentClass(name As String) As IDocumentClass Implements IAdminApplication.CreateDocumentClass
            Dim dc As New HostDocumentClass(name, _data.DocumentClasses)
            _data.DocumentClasses.Add(dc)
            Return dc
        End Function

        Public Function CreateFolderClass(name As String) As IFolderClass Implements IAdminApplication.CreateFolderClass
            Dim fc As New HostFolderClass(name)
            _data.FolderClasses.Add(fc)
            Return fc
        End Function
    End Class

    Public Class HostBatchClass
        Inherits HostObject
        Implements IBatchClass

        Private ReadOnly _queues As New HostQueues()
        Private ReadOnly _documentClasses As New HostDocumentClasses()
        Private ReadOnly _folderClasses As New HostFolderClasses()
        Private ReadOnly _batchFields As New HostBatchFields()

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        ''' <summary>DataFolder\batch class\name; the folder is not created.</summary>
        Public ReadOnly Property CustomDataFolder(name As String) As String Implements IBatchClass.CustomDataFolder
            Get
                If String.IsNullOrEmpty(name) Then Throw New ArgumentException("A folder name is required.", NameOf(name))
                Return Path.Combine(HostApplication.DataFolder, SafePathPart(Me.Name), SafePathPart(name))
            End Get
        End Property

        Private Shared Function SafePathPart(part As String) As String
            Return New String(part.Select(Function(c) If(Path.GetInvalidFileNameChars().Contains(c), "_"c, c)).ToArray())
        End Function

        ''' <summary>The queue in processing order.</summary>
        Public ReadOnly Property AssignedQueues As IQueues Implements IBatchClass.AssignedQueues
            Get
                Return _queues
            End Get
        End Property

        ''' <summary>Appends a module's queue to the batch class's processing order.</summary>
        Public Function AddQueue(name As String, Optional moduleId As String = "") As HostQueue
            Dim q As New HostQueue(name, moduleId)
            _queues.Add(q, unique:=False)
            Return q
        End Function

        Public ReadOnly Property DocumentClasses As IDocumentClasses Implements IBatchClass.DocumentClasses
            Get
                Return _documentClasses
            End Get
        End Property

        Public ReadOnly Property FolderClasses As IFolderClasses Implements IBatchClass.FolderClasses
            Get
                Return _folderClasses
            End Get
        End Property

        Public ReadOnly Property BatchFields As IBatchFields Implements IBatchClass.BatchFields
            Get
                Return _batchFields
            End Get
        End Property

        Public Sub InsertDocumentClass(documentClass As IDocumentClass) Implements IBatchClass.InsertDocumentClass
            If documentClass Is Nothing Then Throw New ArgumentNullException(NameOf(documentClass))
            _documentClasses.Add(documentClass)
        End Sub

        Public Sub InsertFolderClass(folderClass As IFolderClass) Implements IBatchClass.InsertFolderClass
            If folderClass Is Nothing Then Throw New ArgumentNullException(NameOf(folderClass))
            _folderClasses.Add(folderClass)
        End Sub

        Public Function CreateBatchField(name As String, fieldType As IFieldType) As IBatchField Implements IBatchClass.CreateBatchField
            Dim bf As New HostBatchField(name, fieldType)
            _batchFields.Add(bf)
            Return bf
        End Function
    End Class

    Public Class HostDocumentClass
        Inherits HostObject
        Implements DocumentClass

        Private ReadOnly _formTypes As New HostFormTypes()
        Private ReadOnly _indexFields As New HostIndexFields()
        Private ReadOnly _tables As New HostTableDefinitions()
        Private ReadOnly _allClasses As HostDocumentClasses

        ''' <param name="allClasses">The application's classes, to keep form type names unique across them (may be Nothing).</param>
        Public Sub New(name As String, Optional allClasses As HostDocumentClasses = Nothing)
            MyBase.New(name)
            _allClasses = allClasses
        End Sub

        Public ReadOnly Property FormTypes As IFormTypes Implements IDocumentClass.FormTypes
            Get
                Return _formTypes
            End Get
        End Property

        ''' <summary>All index fields of the class, table columns included.</summary>
        Public ReadOnly Property IndexFields As IIndexFields Implements IDocumentClass.IndexFields
            Get
                Return _indexFields
            End Get
        End Property

        Public ReadOnly Property TableDefinitions As ITableDefinitions Implements IDocumentClass.TableDefinitions
            Get
                Return _tables
            End Get
        End Property

        ''' <summary>Form type names are unique over all document classes of the application.</summary>
        Public Function CreateFormType(name As String) As IFormType Implements IDocumentClass.CreateFormType
            Dim ft As New HostFormType(name, Me)
            If _allClasses IsNot Nothing AndAlso _allClasses.Any(Function(dc) dc IsNot Me AndAlso DirectCast(dc.FormTypes, HostFormTypes).Find(ft.Name) IsNot Nothing) Then
                Throw New ArgumentException(String.Format("Form type '{0}' already exists.", ft.Name))
            End If
            _formTypes.Add(ft)
            Return ft
        End Function

        Public Function CreateIndexField(name As String, fieldType As IFieldType) As IIndexField Implements IDocumentClass.CreateIndexField
            Dim f As New HostIndexField(name, fieldType, Me)
            _indexFields.Add(f)
            Return f
        End Function

        ''' <summary>Creates a table holding firstIndexField, an index field of this class in no table yet.</summary>
        Public Function CreateTableDefinition(name As String, firstIndexField As IIndexField, reserved As Object) As ITableDefinition Implements IDocumentClass.CreateTableDefinition
            If firstIndexField Is Nothing OrElse Not _indexFields.Contains(firstIndexField) Then Throw New ArgumentException("The first field must be an index field of this document class.", NameOf(firstIndexField))
            If firstIndexField.TableDefinition IsNot Nothing Then Throw New ArgumentException(String.Format("'{0}' already belongs to a table.", firstIndexField.Name), NameOf(firstIndexField))
            Dim t As New HostTableDefinition(name, Me)
            _tables.Add(t)
            firstIndexField.MoveIndexFieldToTable(t, Nothing)
            Return t
        End Function
    End Class

    Public Class HostFormType
        Inherits HostObject
        Implements IFormType
        Public Sub New(name As String, Optional documentClass As IDocumentClass = Nothing)
            MyBase.New(name)
            Me.DocumentClass = documentClass
        End Sub
        Public ReadOnly Property DocumentClass As IDocumentClass
    End Class

    Public Class HostFolderClass
        Inherits HostObject
        Implements IFolderClass
        Private ReadOnly _indexFields As New HostIndexFields()

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public ReadOnly Property IndexFields As IIndexFields Implements IFolderClass.IndexFields
            Get
                Return _indexFields
            End Get
        End Property

        Public Function CreateIndexField(name As String, fieldType As IFieldType) As IIndexField Implements IFolderClass.CreateIndexField
            Dim f As New HostIndexField(name, fieldType, Me)
            _indexFields.Add(f)
            Return f
        End Function
    End Class

    Public Class HostIndexField
        Inherits HostObject
        Implements IIndexField
        Private _table As HostTableDefinition

        Public Sub New(name As String, fieldType As IFieldType, owner As Object)
            MyBase.New(name)
            If fieldType Is Nothing Then Throw New ArgumentNullException(NameOf(fieldType), "An index field needs a field type.")
            Me.FieldType = fieldType
            Me.Owner = owner
        End Sub

        ''' <summary>The document class or folder class the field belongs to.</summary>
        Public ReadOnly Property Owner As Object
        Public ReadOnly Property FieldType As IFieldType Implements IIndexField.FieldType
        Public Property Verify As Boolean Implements IIndexField.Verify

        Public ReadOnly Property TableDefinition As ITableDefinition Implements IIndexField.TableDefinition
            Get
                Return _table
            End Get
        End Property

        ''' <summary>Makes the field a column of a table of the same document class.</summary>
        Public Sub MoveIndexFieldToTable(table As ITableDefinition, reserved As Object) Implements IIndexField.MoveIndexFieldToTable
            Dim t = TryCast(table, HostTableDefinition)
            If t Is Nothing OrElse t.DocumentClass IsNot Owner Then Throw New ArgumentException("The table must belong to the field's document class.", NameOf(table))
            If _table IsNot Nothing Then _table.Columns.Remove(Me)
            t.Columns.Add(Me)
            _table = t
        End Sub
    End Class

    Public Class HostTableDefinition
        Inherits HostObject
        Implements ITableDefinition
        Friend ReadOnly Columns As New HostIndexFields()

        Public Sub New(name As String, documentClass As HostDocumentClass)
            MyBase.New(name)
            Me.DocumentClass = documentClass
        End Sub

        Public ReadOnly Property DocumentClass As HostDocumentClass

        ''' <summary>The columns, in the order they were moved in.</summary>
        Public ReadOnly Property IndexFields As IIndexFields Implements ITableDefinition.IndexFields
            Get
                Return Columns
            End Get
        End Property
    End Class

    Public Class HostFieldType
        Inherits HostObject
        Implements IFieldType
        Private Shared ReadOnly NumericSqlTypes As Integer() = {2, 3, 4, 5, 6, 7, 8, -5, -6}

        Public Sub New(name As String, Optional sqlType As Integer = 12, Optional length As Integer = 10)
            MyBase.New(name)
            Me.SqlType = sqlType
            Me.Length = length
        End Sub

        ''' <summary>True for the numeric SQL types.</summary>
        Public ReadOnly Property Numeric As Boolean Implements IFieldType.Numeric
            Get
                Return NumericSqlTypes.Contains(SqlType)
            End Get
        End Property

        Public Property Length As Integer Implements IFieldType.Length
        Public Property SqlType As Integer Implements IFieldType.SqlType
    End Class

    Public Class HostQueue
        Inherits HostObject
        Implements IQueue
        Public Sub New(name As String, Optional moduleId As String = "")
            MyBase.New(name)
            Me.ModuleID = moduleId
        End Sub
        Public ReadOnly Property ModuleID As String
    End Class

    Public Class HostBatchField
        Inherits HostObject
        Implements IBatchField
        Public Sub New(name As String, fieldType As IFieldType)
            MyBase.New(name)
            If fieldType Is Nothing Then Throw New ArgumentNullException(NameOf(fieldType), "A batch field needs a field type.")
            Me.FieldType = fieldType
        End Sub
        Public ReadOnly Property FieldType As IFieldType Implements IBatchField.FieldType
    End Class

End Namespace

Namespace Kofax.Capture.AdminModule

    ''' <summary>Holds a host object until disposed; managed objects need no COM release.</summary>
    Public Class ApiObjectWrapper(Of T)
        Implements IDisposable
        Private _obj As T

        Public Sub New(obj As T)
            _obj = obj
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _obj = Nothing
        End Sub
    End Class

End Namespace

Namespace Kofax.Collection

    ''' <summary>The host's ordered collection: 1-based, items optionally keyed.</summary>
    Public Class KfxCollection
        Implements IEnumerable
        Private ReadOnly _items As New List(Of Object)
        Private ReadOnly _keys As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Appends item; a key of Nothing or Missing.Value adds it without a key.</summary>
        Public Sub Add(item As Object, Optional key As Object = Nothing)
            If key IsNot Nothing AndAlso Not TypeOf key Is System.Reflection.Missing Then
                Dim k = CStr(key)
                If _keys.ContainsKey(k) Then Throw New ArgumentException(String.Format("Key '{0}' already exists.", k), NameOf(key))
                _keys.Add(k, item)
            End If
            _items.Add(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace AscentRelease

    ''' <summary>The export connector's stored setup: named settings.</summary>
    Public Class ReleaseSetupData
        Public ReadOnly Property CustomProperties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    End Class

    Public Enum KfxReturnValue
        kfxRetVal_OK = 0
        kfxRetVal_CANCEL = 1
        kfxRetVal_CUSTOMACTIONFAILED = 2
    End Enum

    Public Enum KfxActionValue
        kfxActionNone = 0
    End Enum

End Namespace

Namespace Kofax.Capture.Backend.Interfaces

    Public Interface ICaptureBackend
        ReadOnly Property CaptureInfo As ICaptureInfo
        ReadOnly Property Configuration As ICaptureConfiguration
    End Interface

    Public Interface ICaptureInfo
        Property AppTitle As String
        Property ServerPath As String
    End Interface

    Public Interface ICaptureConfiguration
        Property ActiveConfigurationSet As String
        Property HelpPath As String
    End Interface

End Namespace

Namespace Kofax.Capture.Backend

    ''' <summary>The host's backend. Default is one settable instance, never Nothing.</summary>
    Public NotInheritable Class CaptureBackend
        Implements Interfaces.ICaptureBackend
        Private Shared ReadOnly _instance As New CaptureBackend()
        Private ReadOnly _info As New Info()
        Private ReadOnly _configuration As New Config()

        Private Class Info
            Implements Interfaces.ICaptureInfo
            Public Property AppTitle As String = "Capture Administration" Implements Interfaces.ICaptureInfo.AppTitle
            ''' <summary>
            ''' The server path starts as a fixed folder under the temp directory, where the real
            ''' backend reports the server path of the installation. HostApplication.DataFolder and
            ''' AscentInfo.ServerPath both rest on it until a host or test sets it.
            ''' </summary>
            Public Property ServerPath As String = Path.Combine(Path.GetTempPath(), "CaptureServer") Implements Interfaces.ICaptureInfo.ServerPath
        End Class

        Private Class Config
            Implements Interfaces.ICaptureConfiguration
            Public Property ActiveConfigurationSet As String = "Default" Implements Interfaces.ICaptureConfiguration.ActiveConfigurationSet
            Public Property HelpPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help") Implements Interfaces.ICaptureConfiguration.HelpPath
        End Class

        Public Shared ReadOnly Property [Default] As Interfaces.ICaptureBackend
            Get
                Return _instance
            End Get
        End Property

        Public ReadOnly Property CaptureInfo As Interfaces.ICaptureInfo Implements Interfaces.ICaptureBackend.CaptureInfo
            Get
                Return _info
            End Get
        End Property

        Public ReadOnly Property Configuration As Interfaces.ICaptureConfiguration Implements Interfaces.ICaptureBackend.Configuration
            Get
                Return _configuration
            End Get
        End Property
    End Class

End Namespace

Namespace Kofax.Capture.BatchDef

    ''' <summary>Host information; the server path is the backend's.</summary>
    Public NotInheritable Class AscentInfo
        Private Shared _title As String

        ''' <summary>Set value, else the backend's title without a trailing version number.</summary>
        Public Shared Property AppTitleWithoutVersion As String
            Get
                If _title IsNot Nothing Then Return _title
                Return System.Text.RegularExpressions.Regex.Replace(Global.Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.AppTitle, "\s+v?\d+(\.\d+)*\s*$", "")
            End Get
            Set(value As String)
                _title = value
            End Set
        End Property

        Public Shared Property ServerPath As String
            Get
                Return Global.Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath
            End Get
            Set(value As String)
                Global.Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath = value
            End Set
        End Property
    End Class

    ''' <summary>A server's configuration.</summary>
    Public Class ACConfig
        Private ReadOnly _serverPath As String

        Public Sub New(serverPath As String)
            _serverPath = If(serverPath, "").TrimEnd("\"c, "/"c)
        End Sub

        ''' <summary>The host's own set for the host's server path; "" for any other server.</summary>
        Public ReadOnly Property ActiveConfigurationSet As String
            Get
                Dim backend = Global.Kofax.Capture.Backend.CaptureBackend.Default
                ' Only the host's own server path yields a configuration set; any other server
                ' gives "". The real ACConfig reads the configuration of the server it was created
                ' for.
                If String.Equals(_serverPath, If(backend.CaptureInfo.ServerPath, "").TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then Return backend.Configuration.ActiveConfigurationSet
                Return ""
            End Get
        End Property
    End Class

End Namespace
