' Stand-in for the extraction project object model (namespace Kofax.Cascade.Project): a project
' is read from a plain XML file (extension .fpr) whose format this stand-in defines:
'
'   <ExtractionProject description="text" validationInstances="1">   (instances >= 1, default 1)
'     <ConfigurationSets active="Default">          active set unless the caller asks for another
'       <ConfigurationSet name="Default"/> ...      defined set (LoadConfiguration /
'     </ConfigurationSets>                          SetActiveConfigurationSet)
'     <GlobalColumns>
'       <GlobalColumn id="1" name="Quantity"/> ...  id unique; name = default display name
'     </GlobalColumns>
'     <TableModels>
'       <TableModel name="LineItems">               name unique
'         <Column globalColumn="1"/> ...            must name a defined global column
'       </TableModel>
'     </TableModels>
'     <Classes>
'       <Class name="Invoice" showInKeyingModules="true"
'              validClassificationResult="true" hasFieldsToCorrect="...">
'         <Field name="Number" type="field|table" tableModel="LineItems"
'                verification="None" showInCorrection="false"/> ...
'         <Class name="SubInvoice"> ... </Class>    subclasses nest; they inherit the fields of
'       </Class>                                    their parents (own fields of the same name win)
'     </Classes>
'     <Foldering enabled="true">
'       <Folder name="Batch">                       level 0 (root); at most one Folder per level
'         <FolderField name="Ref" verification="None" derived="false"/> ...
'         <Folder name="Customer"> ... </Folder>    level 1, and so on down the chain
'       </Folder>
'     </Foldering>
'     <OnlineLearning enabled="false" path="OL" dynamicClassifiersInServer="false"
'                     layoutClassification="None" contentClassification="None"
'                     layoutClassifier="layout.cls" contentClassifier="content.cls"/>
'     <Files><File path="Scripts\a.txt"/></Files>   further files that belong to the project
'   </ExtractionProject>
'
' Class names are unique over the whole project; names are matched case-insensitively. Booleans are
' true/false/1/0. verification: Unknown (-1), Always (0), Conditional (1), None (2), or the number.
' layoutClassification: Default, Trained, None (2); contentClassification: Default, Trained,
' Instructional, None (3); absent means None. Defaults: showInKeyingModules, validClassificationResult
' true; showInCorrection, derived false; hasFieldsToCorrect = any field with
' showInCorrection. Relative paths (also with "\") are relative to the .fpr's folder; a classifier
' attribute left out means "not trained". Copy copies the .fpr, the classifier files and <Files>.

Namespace Kofax.Cascade.Project

    Public Enum CscVerificationMode
        csVrMethodUnknown = -1
        csVrMethodAlways = 0
        csVrMethodConditional = 1
        csVrMethodNone = 2
        CscNone = 2
    End Enum

    Public Enum CscExtractionFieldType
        CscField = 0
        CscTabField = 1
    End Enum

    <Flags>
    Public Enum CscLoadOptions
        cscDisplayErrors = 1
        CSS_LoadOSPsOnDemand = 2
    End Enum

    Public Enum CscLayoutClassificatonType
        CscLayoutDefault = 0
        CscLayoutTrained = 1
        CscLayoutNone = 2
    End Enum

    Public Enum CscContentClassificationType
        CscContentDefault = 0
        CscContentTrained = 1
        CscContentInstructional = 2
        CscContentNone = 3
    End Enum

    Public Interface ICscProject
        ReadOnly Property ClassificationOnlineLearning As CscClassificationOnlineLearning
        ReadOnly Property LayoutClassificationType As CscLayoutClassificatonType
        ReadOnly Property ContentClassificationType As CscContentClassificationType
        Function GetTopLevelLayoutClassifier() As CscClassifier
        Function GetTopLevelContentClassifier() As CscClassifier
        ReadOnly Property FileName As String
        ReadOnly Property Description As String
        ReadOnly Property FolderingEnabled As Boolean
    End Interface

    Public Interface ICscFieldDef
        ReadOnly Property TableModelName As String
    End Interface

    Public Class CscProject
        Implements ICscProject

        Private _c As New CscProjectContent()
        Private _requestedSet As String = ""

        ''' <summary>
        ''' This stub only reads cscDisplayErrors, and only to trace the message before Load
        ''' rethrows. CSS_LoadOSPsOnDemand is accepted but changes nothing here.
        ''' </summary>
        Public Property LoadOptions As CscLoadOptions

        ''' Reads the project file; throws with a readable message when it is missing or malformed
        ''' (the previous contents stay as they were).
        Public Sub Load(fileName As String)
            Try
                _c = New CscProjectReader(fileName).Read()
            Catch ex As Exception
                If (LoadOptions And CscLoadOptions.cscDisplayErrors) <> 0 Then System.Diagnostics.Trace.TraceError(ex.Message)
                Throw
            End Try
        End Sub

        Public Sub LoadConfiguration(fileName As String, configurationSet As String)
            SetActiveConfigurationSet(configurationSet)
            Load(fileName)
        End Sub

        ''' The set becomes active if the project defines it; otherwise the project's own active set stays.
        Public Sub SetActiveConfigurationSet(name As String)
            _requestedSet = If(name, "")
        End Sub

        Public ReadOnly Property ActiveConfigurationSet As String
            Get
                Dim match = _c.ConfigurationSets.FirstOrDefault(Function(s) String.Equals(s, _requestedSet, StringComparison.OrdinalIgnoreCase))
                Return If(match, _c.DefaultConfigurationSet)
            End Get
        End Property

        Public ReadOnly Property FileName As String Implements ICscProject.FileName
            Get
                Return _c.FileName
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ICscProject.Description
            Get
                Return _c.Description
            End Get
        End Property

        Public ReadOnly Property ValidationInstances As Integer
            Get
                Return _c.ValidationInstances
            End Get
        End Property

        ''' <summary>
        ''' In this stub the value is a hash of the file's raw bytes, so any byte change alters it,
        ''' including one in whitespace or attribute order.
        ''' </summary>
        Public ReadOnly Property ProjectCheckSum As Integer
            Get
                Return _c.CheckSum
            End Get
        End Property

        Public Sub Clear()
            _c = New CscProjectContent()
        End Sub

        ''' Copies the project file and the files it names into targetFolder (created if missing).
        ''' Files below the project's folder keep their relative place; others go to the top.
        Public Sub Copy(targetFolder As String)
            If _c.FileName = "" Then Throw New InvalidOperationException("No project is loaded, so there is nothing to copy.")
            If Not File.Exists(_c.FileName) Then Throw New FileNotFoundException(String.Format("The project file '{0}' no longer exists.", _c.FileName), _c.FileName)
            Directory.CreateDirectory(targetFolder)
            Dim baseDir = Path.GetDirectoryName(_c.FileName) & Path.DirectorySeparatorChar
            For Each source In {_c.FileName}.Concat(_c.Files).Distinct()
                If Not File.Exists(source) Then Continue For
                Dim relative = If(source.StartsWith(baseDir, StringComparison.Ordinal), source.Substring(baseDir.Length), Path.GetFileName(source))
                Dim target = Path.Combine(targetFolder, relative)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.Copy(source, target, True)
            Next
        End Sub

        ' Classes
        Public ReadOnly Property ClassCount As Integer
            Get
                Return _c.AllClasses.Count
            End Get
        End Property

        ''' 0-based over all classes, depth first (a class, then its subclasses).
        Public Function ClassByIndex(index As Integer) As CscClass
            Return _c.AllClasses(index)
        End Function

        Public Function ClassByName(name As String) As CscClass
            Return _c.AllClasses.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public ReadOnly Property BaseClasses As CscClasses
            Get
                Return _c.BaseClasses
            End Get
        End Property

        ' Folders
        Public ReadOnly Property FolderingEnabled As Boolean Implements ICscProject.FolderingEnabled
            Get
                Return _c.FolderingEnabled
            End Get
        End Property

        Public ReadOnly Property RootFolder As CscFolderDef
            Get
                Return _c.RootFolder
            End Get
        End Property

        ''' Deepest folder level (root = 0); -1 when the project defines no folders.
        Public Function GetMaxFolderLevel() As Integer
            Dim level = -1
            Dim f = _c.RootFolder
            While f IsNot Nothing
                level += 1
                f = f.ChildFolder
            End While
            Return level
        End Function

        Public Function FolderByLevel(level As Integer) As CscFolderDef
            If level < 0 Then Return Nothing
            Dim f = _c.RootFolder
            For i = 1 To level
                If f Is Nothing Then Exit For
                f = f.ChildFolder
            Next
            Return f
        End Function

        ' Columns and tables
        Public ReadOnly Property GlobalColumns As CscGlobalColumns
            Get
                Return _c.GlobalColumns
            End Get
        End Property

        Public ReadOnly Property TableModels As CscTableModels
            Get
                Return _c.TableModels
            End Get
        End Property

        ' Online learning and classification
        Public ReadOnly Property OLEnabled As Boolean
            Get
                Return _c.OLEnabled
            End Get
        End Property

        Public ReadOnly Property OLPath As String
            Get
                Return _c.OLPath
            End Get
        End Property

        Public ReadOnly Property ClassificationOnlineLearning As CscClassificationOnlineLearning Implements ICscProject.ClassificationOnlineLearning
            Get
                Return _c.OnlineLearning
            End Get
        End Property

        Public ReadOnly Property LayoutClassificationType As CscLayoutClassificatonType Implements ICscProject.LayoutClassificationType
            Get
                Return _c.LayoutType
            End Get
        End Property

        Public ReadOnly Property ContentClassificationType As CscContentClassificationType Implements ICscProject.ContentClassificationType
            Get
                Return _c.ContentType
            End Get
        End Property

        ''' Nothing while untrained (no classifier file named in the project).
        Public Function GetTopLevelLayoutClassifier() As CscClassifier Implements ICscProject.GetTopLevelLayoutClassifier
            Return _c.LayoutClassifier
        End Function

        Public Function GetTopLevelContentClassifier() As CscClassifier Implements ICscProject.GetTopLevelContentClassifier
            Return _c.ContentClassifier
        End Function
    End Class

    Public Class CscProjectClass
        Inherits CscProject
    End Class

    ''' Licensing is not available in the stand-in: every activation is refused.
    Public Class CscProjectLicensing
        ''' <summary>
        ''' This stub never reads licensee, licenseKey, product or options.
        ''' </summary>
        Public Function ActivateLicense(licensee As String, licenseKey As String, product As String, options As Integer) As Boolean
            Return False
        End Function
    End Class

    Public Class CscClassificationOnlineLearning
        Private ReadOnly _dynamicInServer As Boolean
        Friend Sub New(dynamicInServer As Boolean)
            _dynamicInServer = dynamicInServer
        End Sub
        Public Function IsUseDynamicClassifiersInServerActive() As Boolean
            Return _dynamicInServer
        End Function
    End Class

    Public Class CscClassifier
        Friend Sub New(fileName As String)
            ClassifierFilename = fileName
        End Sub
        Public ReadOnly Property ClassifierFilename As String
    End Class

    Public Class CscClasses
        Friend ReadOnly Items As New List(Of CscClass)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' 1-based.
        Public Function ItemByIndex(index As Integer) As CscClass
            If index < 1 OrElse index > Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(index), index, String.Format("Class index must be between 1 and {0}.", Items.Count))
            Return Items(index - 1)
        End Function
    End Class

    Public Class CscClass
        Friend Sub New(name As String, fields As CscFieldDefs, showInKeyingModules As Boolean,
                       hasFieldsToCorrect As Boolean, validClassificationResult As Boolean)
            Me.Name = name
            Me.Fields = fields
            Me.ShowInKeyingModules = showInKeyingModules
            Me.HasFieldsToCorrect = hasFieldsToCorrect
            Me.ValidClassificationResult = validClassificationResult
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property SubClasses As New CscClasses()
        ''' Own fields plus those inherited from the parent classes.
        Public ReadOnly Property Fields As CscFieldDefs
        Public ReadOnly Property ShowInKeyingModules As Boolean
        Public ReadOnly Property HasFieldsToCorrect As Boolean
        Public ReadOnly Property ValidClassificationResult As Boolean
    End Class

    Public Class CscFieldDefs
        Friend ReadOnly Items As New List(Of CscFieldDef)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As CscFieldDef
            Get
                Return Items(index)
            End Get
        End Property
        Public Function ItemByIndex(index As Integer) As CscFieldDef
            Return Items(index)
        End Function
        Public Function ItemExists(name As String) As Boolean
            Return ItemByName(name) IsNot Nothing
        End Function
        ''' Nothing when absent.
        Public Function ItemByName(name As String) As CscFieldDef
            Return Items.FirstOrDefault(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class CscFieldDef
        Implements ICscFieldDef
        Friend Sub New(name As String, fieldType As CscExtractionFieldType, tableModelName As String, verificationMode As CscVerificationMode, showInCorrection As Boolean)
            Me.Name = name
            Me.FieldType = fieldType
            Me.TableModelName = tableModelName
            Me.VerificationMode = verificationMode
            Me.ShowInCorrection = showInCorrection
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property FieldType As CscExtractionFieldType
        ''' "" when none.
        Public ReadOnly Property TableModelName As String Implements ICscFieldDef.TableModelName
        Public ReadOnly Property VerificationMode As CscVerificationMode
        Public ReadOnly Property ShowInCorrection As Boolean
    End Class

    Public Class CscFolderDef
        Friend Sub New(name As String, fields As CscFolderFieldDefs, childFolder As CscFolderDef)
            Me.Name = name
            FolderFields = fields
            Me.ChildFolder = childFolder
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property FolderFields As CscFolderFieldDefs
        ''' The next deeper level, Nothing on the deepest.
        Public ReadOnly Property ChildFolder As CscFolderDef
    End Class

    Public Class CscFolderFieldDefs
        Implements IEnumerable(Of CscFolderFieldDef)
        Friend ReadOnly Items As New List(Of CscFolderFieldDef)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As CscFolderFieldDef
            Get
                Return Items(index)
            End Get
        End Property
        Public Function ItemByIndex(index As Integer) As CscFolderFieldDef
            Return Items(index)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of CscFolderFieldDef) Implements IEnumerable(Of CscFolderFieldDef).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class CscFolderFieldDef
        Friend Sub New(name As String, verificationMode As CscVerificationMode, derived As Boolean)
            Me.Name = name
            Me.VerificationMode = verificationMode
            Me.Derived = derived
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property VerificationMode As CscVerificationMode
        ''' Derived fields are computed, not keyed.
        Public ReadOnly Property Derived As Boolean
    End Class

    Public Class CscGlobalColumns
        Friend ReadOnly Items As New List(Of CscGlobalColumn)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' 0-based.
        Public Function ItemByIndex(index As Integer) As CscGlobalColumn
            Return Items(index)
        End Function
        Public Function ItemExists(id As Integer) As Boolean
            Return Items.Any(Function(c) c.ID = id)
        End Function
        Public Function ItemByID(id As Integer) As CscGlobalColumn
            Dim column = Items.FirstOrDefault(Function(c) c.ID = id)
            If column Is Nothing Then Throw New KeyNotFoundException(String.Format("The project has no global column with ID {0}.", id))
            Return column
        End Function
    End Class

    Public Class CscGlobalColumn
        Friend Sub New(id As Integer, displayName As String)
            Me.ID = id
            DisplayNameLocalizations = New CscDisplayNameLocalizations(displayName)
        End Sub
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property DisplayNameLocalizations As CscDisplayNameLocalizations
    End Class

    Public Class CscDisplayNameLocalizations
        Friend Sub New(defaultName As String)
            [Default] = defaultName
        End Sub
        ''' The display name in the default language.
        Public ReadOnly Property [Default] As String
    End Class

    Public Class CscTableModels
        Friend ReadOnly Items As New List(Of CscTableModel)
        Public Function ItemExists(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        Default Public ReadOnly Property Item(name As String) As CscTableModel
            Get
                Dim model = Find(name)
                If model Is Nothing Then Throw New KeyNotFoundException(String.Format("The project has no table model '{0}'.", name))
                Return model
            End Get
        End Property
        Private Function Find(name As String) As CscTableModel
            Return Items.FirstOrDefault(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class CscTableModel
        Friend ReadOnly Name As String
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property ModelColumns As New CscModelColumns()
    End Class

    Public Class CscModelColumns
        Friend ReadOnly Items As New List(Of CscModelColumn)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' 0-based.
        Public Function ItemByIndex(index As Integer) As CscModelColumn
            Return Items(index)
        End Function
    End Class

    Public Class CscModelColumn
        Friend Sub New(globalColumnId As Integer)
            Me.GlobalColumnID = globalColumnId
        End Sub
        Public ReadOnly Property GlobalColumnID As Integer
    End Class

    ''' Everything a loaded project holds; an empty one stands for "nothing loaded".
    Friend NotInheritable Class CscProjectContent
        Public FileName As String = ""
        Public Description As String = ""
        Public ValidationInstances As Integer = 1
        Public CheckSum As Integer
        Public ConfigurationSets As New List(Of String)
        Public DefaultConfigurationSet As String = ""
        Public AllClasses As New List(Of CscClass)
        Public BaseClasses As New CscClasses()
        Public GlobalColumns As New CscGlobalColumns()
        Public TableModels As New CscTableModels()
        Public FolderingEnabled As Boolean
        Public RootFolder As CscFolderDef
        Public OLEnabled As Boolean
        Public OLPath As String = ""
        Public OnlineLearning As New CscClassificationOnlineLearning(False)
        Public LayoutType As CscLayoutClassificatonType = CscLayoutClassificatonType.CscLayoutNone
        Public ContentType As CscContentClassificationType = CscContentClassificationType.CscContentNone
        Public LayoutClassifier As CscClassifier
        Public ContentClassifier As CscClassifier
        Public Files As New List(Of String)
    End Class

    ''' Reads one .fpr file (format at the top of this file) into a CscProjectContent.
    Friend NotInheritable Class CscProjectReader
        Private ReadOnly _path As String
        Private _baseDir As String
        Private ReadOnly _c As New CscProjectContent()

        Public Sub New(fileName As String)
            _path = fileName
        End Sub

        Public Function Read() As CscProjectContent
            If String.IsNullOrWhiteSpace(_path) Then Throw New ArgumentException("No project file name was given.")
            Dim actual = _path
            ' On a system whose separator is not a backslash, a Windows-style path that is not
            ' found as given is retried with every backslash turned into a slash.
            If Not File.Exists(actual) AndAlso actual.Contains("\") Then actual = actual.Replace("\"c, "/"c)
            If Not File.Exists(actual) Then Throw New FileNotFoundException(String.Format("The project file '{0}' does not exist.", _path), _path)
            actual = Path.GetFullPath(actual)
            _baseDir = Path.GetDirectoryName(actual)
            Dim bytes = File.ReadAllBytes(actual)
            Dim doc As XDocument
            Try
                Using stream As New MemoryStream(bytes)
                    doc = XDocument.Load(stream)
                End Using
            Catch ex As System.Xml.XmlException
                Throw New InvalidDataException(String.Format("The project file '{0}' is not well-formed XML: {1}", _path, ex.Message), ex)
            End Try
            Dim root = doc.Root
            If root.Name.LocalName <> "ExtractionProject" Then Throw New InvalidDataException(String.Format("The file '{0}' is not an extraction project: its root element is <{1}> instead of <ExtractionProject>.", _path, root.Name.LocalName))

            _c.FileName = actual
            _c.CheckSum = CheckSum(bytes)
            _c.Description = Text(root, "description", "")
            _c.ValidationInstances = Whole(root, "validationInstances", 1)
            If _c.ValidationInstances < 1 Then Throw Bad("validationInstances must be 1 or more.")

            Dim sets = root.Element("ConfigurationSets")
            If sets IsNot Nothing Then
                For Each s In sets.Elements("ConfigurationSet")
                    _c.ConfigurationSets.Add(Required(s, "name"))
                Next
                _c.DefaultConfigurationSet = Text(sets, "active", If(_c.ConfigurationSets.FirstOrDefault(), ""))
                If _c.ConfigurationSets.Count > 0 AndAlso Not _c.ConfigurationSets.Contains(_c.DefaultConfigurationSet, StringComparer.OrdinalIgnoreCase) Then
                    Throw Bad(String.Format("the active configuration set '{0}' is not defined.", _c.DefaultConfigurationSet))
                End If
            End If

            For Each e In Children(root, "GlobalColumns", "GlobalColumn")
                Dim id = Whole(e, "id", Nothing)
                If _c.GlobalColumns.ItemExists(id) Then Throw Bad(String.Format("global column ID {0} is used twice.", id))
                _c.GlobalColumns.Items.Add(New CscGlobalColumn(id, Required(e, "name")))
            Next

            For Each e In Children(root, "TableModels", "TableModel")
                Dim model As New CscTableModel(Required(e, "name"))
                If _c.TableModels.ItemExists(model.Name) Then Throw Bad(String.Format("table model '{0}' is defined twice.", model.Name))
                For Each col In e.Elements("Column")
                    Dim id = Whole(col, "globalColumn", Nothing)
                    If Not _c.GlobalColumns.ItemExists(id) Then Throw Bad(String.Format("table model '{0}' uses global column {1}, which is not defined.", model.Name, id))
                    model.ModelColumns.Items.Add(New CscModelColumn(id))
                Next
                _c.TableModels.Items.Add(model)
            Next

            For Each e In Children(root, "Classes", "Class")
                _c.BaseClasses.Items.Add(ReadClass(e, Nothing))
            Next

            Dim foldering = root.Element("Foldering")
            If foldering IsNot Nothing Then
                _c.FolderingEnabled = Bool(foldering, "enabled", True)
                _c.RootFolder = ReadFolder(foldering)
            End If

            Dim ol = root.Element("OnlineLearning")
            If ol IsNot Nothing Then
                _c.OLEnabled = Bool(ol, "enabled", False)
                Dim olPath = Text(ol, "path", "")
                _c.OLPath = If(olPath = "", "", FullPath(olPath))
                _c.OnlineLearning = New CscClassificationOnlineLearning(Bool(ol, "dynamicClassifiersInServer", False))
                _c.LayoutType = EnumValue(ol, "layoutClassification", "CscLayout", CscLayoutClassificatonType.CscLayoutNone)
                _c.ContentType = EnumValue(ol, "contentClassification", "CscContent", CscContentClassificationType.CscContentNone)
                _c.LayoutClassifier = Classifier(ol, "layoutClassifier")
                _c.ContentClassifier = Classifier(ol, "contentClassifier")
            End If

            For Each e In Children(root, "Files", "File")
                _c.Files.Add(FullPath(Required(e, "path")))
            Next
            Return _c
        End Function

        Private Function ReadClass(e As XElement, parent As CscClass) As CscClass
            Dim name = Required(e, "name")
            If _c.AllClasses.Any(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) Then Throw Bad(String.Format("class '{0}' is defined twice.", name))
            Dim fields As New CscFieldDefs()
            If parent IsNot Nothing Then fields.Items.AddRange(parent.Fields.Items)
            For Each f In e.Elements("Field")
                Dim fieldName = Required(f, "name")
                Dim type = Text(f, "type", "field").ToLowerInvariant()
                Dim model = ""
                If type = "table" Then
                    model = Text(f, "tableModel", "")
                    If model <> "" AndAlso Not _c.TableModels.ItemExists(model) Then
                        Throw Bad(String.Format("field '{0}' of class '{1}' uses table model '{2}', which is not defined.", fieldName, name, model))
                    End If
                ElseIf type <> "field" Then
                    Throw Bad(String.Format("field '{0}' of class '{1}' has type '{2}'; expected 'field' or 'table'.", fieldName, name, type))
                End If
                Dim fld As New CscFieldDef(fieldName, If(type = "table", CscExtractionFieldType.CscTabField, CscExtractionFieldType.CscField), model,
                                           EnumValue(f, "verification", "csVrMethod", CscVerificationMode.csVrMethodNone), Bool(f, "showInCorrection", False))
                Dim existing = fields.ItemByName(fieldName)
                If existing Is Nothing Then
                    fields.Items.Add(fld)
                ElseIf parent IsNot Nothing AndAlso parent.Fields.Items.Contains(existing) Then
                    fields.Items(fields.Items.IndexOf(existing)) = fld
                Else
                    Throw Bad(String.Format("class '{0}' defines field '{1}' twice.", name, fieldName))
                End If
            Next
            Dim cls As New CscClass(name, fields, Bool(e, "showInKeyingModules", True),
                                    Bool(e, "hasFieldsToCorrect", fields.Items.Any(Function(f) f.ShowInCorrection)), Bool(e, "validClassificationResult", True))
            _c.AllClasses.Add(cls)
            For Each s In e.Elements("Class")
                cls.SubClasses.Items.Add(ReadClass(s, cls))
            Next
            Return cls
        End Function

        ''' Reads the single <Folder> below parent (and its chain); Nothing when there is none.
        Private Function ReadFolder(parent As XElement) As CscFolderDef
            Dim folders = parent.Elements("Folder").ToList()
            If folders.Count = 0 Then Return Nothing
            Dim name = Required(folders(0), "name")
            If folders.Count > 1 Then Throw Bad(String.Format("<{0}> holds {1} folders; each level holds one folder (the next level goes inside '{2}').", parent.Name.LocalName, folders.Count, name))
            Dim fields As New CscFolderFieldDefs()
            For Each f In folders(0).Elements("FolderField")
                Dim fieldName = Required(f, "name")
                If fields.Items.Any(Function(x) String.Equals(x.Name, fieldName, StringComparison.OrdinalIgnoreCase)) Then Throw Bad(String.Format("folder '{0}' defines field '{1}' twice.", name, fieldName))
                fields.Items.Add(New CscFolderFieldDef(fieldName, EnumValue(f, "verification", "csVrMethod", CscVerificationMode.csVrMethodNone), Bool(f, "derived", False)))
            Next
            Return New CscFolderDef(name, fields, ReadFolder(folders(0)))
        End Function

        Private Function Classifier(e As XElement, name As String) As CscClassifier
            Dim fileName = Text(e, name, "")
            If fileName = "" Then Return Nothing
            Dim full = FullPath(fileName)
            _c.Files.Add(full)
            Return New CscClassifier(full)
        End Function

        Private Function FullPath(p As String) As String
            If Path.DirectorySeparatorChar <> "\"c Then p = p.Replace("\"c, Path.DirectorySeparatorChar)
            Return Path.GetFullPath(Path.Combine(_baseDir, p))
        End Function

        Private Shared Function Children(root As XElement, group As String, item As String) As IEnumerable(Of XElement)
            Dim g = root.Element(group)
            Return If(g Is Nothing, Enumerable.Empty(Of XElement)(), g.Elements(item))
        End Function

        Private Function Bad(detail As String) As Exception
            Return New InvalidDataException(String.Format("The project file '{0}' is not valid: {1}", _path, detail))
        End Function

        Private Shared Function Text(e As XElement, name As String, fallback As String) As String
            Dim a = e.Attribute(name)
            Return If(a Is Nothing, fallback, a.Value)
        End Function

        Private Function Required(e As XElement, name As String) As String
            Dim value = Text(e, name, "").Trim()
            If value = "" Then Throw Bad(String.Format("a <{0}> element has no {1}.", e.Name.LocalName, name))
            Return value
        End Function

        ''' fallback Nothing makes the attribute required.
        Private Function Whole(e As XElement, name As String, fallback As Integer?) As Integer
            Dim a = e.Attribute(name)
            If a Is Nothing AndAlso fallback.HasValue Then Return fallback.Value
            Dim value As Integer
            If a Is Nothing OrElse Not Integer.TryParse(a.Value.Trim(), value) Then
                Throw Bad(String.Format("<{0}> needs a whole number in {1}, found '{2}'.", e.Name.LocalName, name, If(a Is Nothing, "", a.Value)))
            End If
            Return value
        End Function

        Private Function Bool(e As XElement, name As String, fallback As Boolean) As Boolean
            Dim a = e.Attribute(name)
            If a Is Nothing Then Return fallback
            Select Case a.Value.Trim().ToLowerInvariant()
                Case "true", "1" : Return True
                Case "false", "0" : Return False
            End Select
            Throw Bad(String.Format("{0} of <{1}> must be true or false, found '{2}'.", name, e.Name.LocalName, a.Value))
        End Function

        ''' Accepts the number, the member name, or the name without the prefix (e.g. "None").
        Private Function EnumValue(Of T As Structure)(e As XElement, name As String, prefix As String, fallback As T) As T
            Dim a = e.Attribute(name)
            If a Is Nothing Then Return fallback
            Dim raw = a.Value.Trim()
            Dim number As Integer
            If Integer.TryParse(raw, number) AndAlso [Enum].IsDefined(GetType(T), number) Then Return CType([Enum].ToObject(GetType(T), number), T)
            For Each candidate In {raw, prefix & raw}
                Dim member = [Enum].GetNames(GetType(T)).FirstOrDefault(Function(n) String.Equals(n, candidate, StringComparison.OrdinalIgnoreCase))
                If member IsNot Nothing Then Return CType([Enum].Parse(GetType(T), member), T)
            Next
            Dim allowed = String.Join(", ", [Enum].GetNames(GetType(T)).Select(Function(n) If(n.StartsWith(prefix, StringComparison.Ordinal), n.Substring(prefix.Length), n)).Distinct())
            Throw Bad(String.Format("{0} of <{1}> is '{2}'; allowed: {3}.", name, e.Name.LocalName, raw, allowed))
        End Function

        ''' FNV-1a over the file's bytes, kept to 30 bits so differences of two sums never overflow.
        Private Shared Function CheckSum(bytes As Byte()) As Integer
            Dim h As UInteger = 2166136261UI
            For Each b In bytes
                h = CUInt((CULng(h Xor b) * 16777619UL) And &HFFFFFFFFUL)
            Next
            Return CInt(h And &H3FFFFFFFUI)
        End Function
    End Class

End Namespace
