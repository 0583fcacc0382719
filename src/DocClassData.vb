' Edits how one document class maps between the extraction system and Capture: its form types, the
' extraction classes assigned to them, and its index and table field assignments. Form types are
' kept locally, keyed by lowercased name. Result mappings and field mappings live in the
' BatchMapping of the shared BatchMappingSetup. Result mappings reach a form type only through
' their FormTypeName, so FormTypeData finds them by filtering. The shared functions parse custom
' storage of a Capture document class and rely on a constructor having set the shared setup first.
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Capture.BatchDef
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Cascade.Project

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class DocClassData
  ''' <summary>
  ''' Shared by all instances and replaced on each constructor call, so every instance and both
  ''' shared functions use the setup passed most recently.
  ''' </summary>
  Private Shared _batchMappingSetup As BatchMappingSetup
  ''' <summary>
  ''' Keys are lowercased form type names, so lookups ignore case and names differing only in case
  ''' share one key.
  ''' </summary>
  Private ReadOnly _formTypeData As New DiagnosticSortedList(Of String, FormTypeData)

  ''= all public operations and properties ====================================
  Public Sub New(existsInCapture As Boolean, docClassName As String, batchMappingSetup As BatchMappingSetup)
    _batchMappingSetup = batchMappingSetup
    Me.ExistsInCapture = existsInCapture
    Name = docClassName
  End Sub
  ''' <summary>
  ''' Removes each form type's result mappings from the batch mapping but keeps the form type
  ''' entries themselves.
  ''' </summary>
  Public Sub Clear()
    For index As Integer = 0 To _formTypeData.Count - 1
      _formTypeData.Values(index).ClearResultMappings()
    Next
  End Sub
  ''' <summary>
  ''' Not cached: each access looks the mapping up again by the current Name, so every field member
  ''' works on whatever mapping that name selects.
  ''' </summary>
  Public ReadOnly Property FieldMapping As ACDocClassFieldMapping
    Get
      Return _batchMappingSetup.BatchMapping.GetDocClassFieldMapping(Name)
    End Get
  End Property
  Public Sub AddFormTypeData(formTypeData As FormTypeData)
    _formTypeData.Add(formTypeData.Name.ToLower, formTypeData)
  End Sub
  Public Function GetFormTypeDataCount() As Integer
    Return _formTypeData.Count
  End Function
  Public Function GetFormTypeData(formTypeName As String) As FormTypeData
    Return _formTypeData(formTypeName.ToLower())
  End Function
  Public Function GetFormTypeData(index As Integer) As FormTypeData
    Return _formTypeData.Values(index)
  End Function
  Public Function FormTypeDataExists(formTypeName As String) As Boolean
    Return _formTypeData.ContainsKey(formTypeName.ToLower())
  End Function
  ''' <summary>
  ''' Rename a form type. The new name is assumed to be not yet present.
  ''' </summary>
  Public Sub RenameFormTypeData(oldName As String, newName As String)
    Dim data As FormTypeData = _formTypeData(oldName.ToLower)
    ' Its classes stay assigned: their result mappings follow the new name.
    For Each mapping As ACResultMapping In data.ResultMappings.Values
      mapping.FormTypeName = newName
    Next
    ' Name changes only after the loop, because ResultMappings selects mappings whose FormTypeName
    ' equals Name, and renaming first would leave the loop nothing to update. The entry is then
    ' re-keyed: renaming "Invoice" to "Bill" removes key "invoice" and adds "bill".
    data.Name = newName
    _formTypeData.Remove(oldName.ToLower)
    _formTypeData.Add(newName.ToLower, data)
  End Sub
  ''' <summary>
  ''' Removes a formtype mapping from the batchclass. Any associatons of its resultmapping
  ''' entries and the associated fields are omitted.
  ''' </summary>
  Public Sub RemoveMapping(formTypeName As String)
    ' A name not present is ignored. Result mappings are cleared before the entry goes, since
    ' afterwards no FormTypeData would be left to find them by name.
    If _formTypeData.ContainsKey(formTypeName.ToLower()) Then
      _formTypeData(formTypeName.ToLower()).ClearResultMappings()
      _formTypeData.Remove(formTypeName.ToLower())
    End If
  End Sub
  ''' <summary>
  ''' True when the name is a field mapping key (case ignored) or, if the class has table fields,
  ''' the AC column name of a column in any table field's table mapping. GetNextUniqueFieldName
  ''' relies on this so a new name clashes with neither.
  ''' </summary>
  Public Function FieldExistsOverall(fieldName As String) As Boolean
    Dim matchingField As ACFieldMapping = Nothing

    If FieldMapping.FieldMappings.ContainsKey(fieldName.ToLower) Then
      matchingField = FieldMapping.FieldMappings(fieldName.ToLower)
    End If

    If Nothing IsNot matchingField Then
      Return True
    Else
      If FieldMapping.GetTableFieldCount > 0 Then
        For index As Integer = 0 To FieldMapping.FieldMappings.Count - 1
          matchingField = FieldMapping.FieldMappings.Values(index)
          If matchingField.IsTable Then
            Dim tableMapping As ACTableMapping = matchingField.GetTableMapping
            If Nothing IsNot tableMapping Then
              If Nothing IsNot tableMapping.GetColumnByACColumnName(fieldName) Then
                Return True
              End If
            End If
          End If
        Next
      End If
      Return False
    End If
  End Function
  Public Sub RemoveClassFromMapping(formTypeName As String, cscClassName As String)
    _formTypeData(formTypeName.ToLower()).RemoveResultMapping(cscClassName)
  End Sub
  ''' <summary>
  ''' Adds the mapping straight to the batch mapping, keyed by lowercased extraction class name, and
  ''' the form type sees it only through FormTypeName. With that key, one extraction class can map
  ''' to only one form type in the batch mapping.
  ''' </summary>
  Public Sub AddResultMappingForClass(formTypeName As String, cscClassName As String)
    Dim mapping As New ACResultMapping(_batchMappingSetup.BatchMapping)
    mapping.DocumentClassName = Name
    mapping.FormTypeName = formTypeName
    mapping.ExtractionClass = cscClassName
    _batchMappingSetup.BatchMapping.ResultMappings.Add(cscClassName.ToLower(), mapping)
  End Sub
  ''' <summary>
  ''' Linear search with case-sensitive comparison; returns the first match, or Nothing when no
  ''' index field is assigned to that extraction field.
  ''' </summary>
  Public Function GetFieldMapping(xDocFieldName As String) As ACFieldMapping
    For index As Integer = 0 To FieldMapping.FieldMappings.Count - 1
      If FieldMapping.FieldMappings.Values(index).XDocFieldName = xDocFieldName Then
        Return FieldMapping.FieldMappings.Values(index)
      End If
    Next
    Return Nothing
  End Function
  ''' <summary>
  ''' UTF-7 decodes the document class's table-field custom storage string, splits it into records
  ''' by CSSDelimiter213 and each record into values by CSSDelimiter212. It returns the third value
  ''' of the first record whose first value equals tableName exactly. It returns "" when nothing
  ''' matches or reading throws. For record T&lt;212&gt;X&lt;212&gt;Y, "T" gives "Y".
  ''' </summary>
  Public Shared Function GetTableMapping(documentClass As IDocumentClass, tableName As String) As String
    Dim tableMappings As String
    Try
      tableMappings = DoUTF7Decoding(documentClass.CustomStorageString(_batchMappingSetup.BatchMapping.GUID_CSS_DC_TABLEFIELDS))
    Catch
      Return ""
    End Try

    Dim records As String() = tableMappings.Split(New [Char]() {ACBatchMapping.CSSDelimiter213})
    For i As Integer = 0 To records.GetUpperBound(0)
      Dim parsedValues As String() = records(i).Split(New [Char]() {ACBatchMapping.CSSDelimiter212})
      If parsedValues(0) = tableName Then
        Return parsedValues(2)
      End If
    Next
    Return ""
  End Function
  ''' <summary>
  ''' Same parsing as GetTableMapping, but returns the second value, so record
  ''' T&lt;212&gt;X&lt;212&gt;Y gives "X" for "T".
  ''' </summary>
  Public Shared Function GetExtractionTable(documentClass As DocumentClass, tableName As String) As String
    Dim tableMappings As String
    Try
      tableMappings = DoUTF7Decoding(documentClass.CustomStorageString(_batchMappingSetup.BatchMapping.GUID_CSS_DC_TABLEFIELDS))
    Catch
      Return ""
    End Try

    Dim records As String() = tableMappings.Split(New [Char]() {ACBatchMapping.CSSDelimiter213})
    For i As Integer = 0 To records.GetUpperBound(0)
      Dim parsedValues As String() = records(i).Split(New [Char]() {ACBatchMapping.CSSDelimiter212})
      If parsedValues(0) = tableName Then
        Return parsedValues(1)
      End If
    Next
    Return ""
  End Function

  ''= properties ==============================================================
  ''' <summary>
  ''' Name of document class in extraction system.
  ''' </summary>
  Public Property Name() As String
    Set(value As String)
      _Name = value
    End Set
    Get
      Return _Name
    End Get
  End Property
  ''' <summary>
  ''' True if the document class exists in Capture.
  ''' False if not.
  ''' </summary>
  Public Property ExistsInCapture As Boolean

  ''= methods for Edit Mappings window ========================================
  Public Sub SetIndexFieldExistsInCapture(fieldName As String, flag As Boolean)
    FieldMapping.FieldMappings(fieldName.ToLower()).ExistsInAC = flag
  End Sub

  ''' <summary>
  ''' Reuses the index field's entry or adds one marked as not existing in Capture, then points it
  ''' at the extraction field. Assigning the localized Classification_Result entry also makes this
  ''' index field the classification result field.
  ''' </summary>
  Public Function AssignField(extractionFieldName As String, indexFieldName As String) As ACFieldMapping
    Dim fieldMap As ACFieldMapping
    If FieldMapping.FieldMappings.ContainsKey(indexFieldName.ToLower()) Then
      fieldMap = FieldMapping.FieldMappings(indexFieldName.ToLower())
    Else
      fieldMap = New ACFieldMapping()
      fieldMap.ACFieldName = indexFieldName
      fieldMap.ExistsInAC = False
      FieldMapping.FieldMappings.Add(indexFieldName.ToLower(), fieldMap)
    End If
    fieldMap.XDocFieldName = extractionFieldName

    If extractionFieldName = My.Resources.frmMain2_lng.Classification_Result Then
      FieldMapping.ClsResultField = indexFieldName
    End If
    Return fieldMap
  End Function
  ''' <summary>
  ''' Like AssignField but flags the entry as a table; an existing entry keeps its other settings.
  ''' </summary>
  Public Function AssignTable(extractionTableName As String, tableDefName As String) As ACFieldMapping
    Dim fieldMap As ACFieldMapping
    If FieldMapping.FieldMappings.ContainsKey(tableDefName.ToLower()) Then
      fieldMap = FieldMapping.FieldMappings(tableDefName.ToLower())
      fieldMap.XDocFieldName = extractionTableName
      fieldMap.IsTable = True
    Else
      fieldMap = New ACFieldMapping()
      fieldMap.ACFieldName = tableDefName
      fieldMap.XDocFieldName = extractionTableName
      fieldMap.IsTable = True
      FieldMapping.FieldMappings.Add(tableDefName.ToLower(), fieldMap)
    End If
    Return fieldMap
  End Function
  ''' <summary>
  ''' Keeps the entry but empties its extraction name and resets the display and verify flags. The
  ''' classification result field is cleared only when it names this field in the same case. The
  ''' entry must exist.
  ''' </summary>
  Public Sub UnAssignField(indexFieldName As String)
    If FieldMapping.ClsResultField = indexFieldName Then
      FieldMapping.ClsResultField = ""
    End If
    Dim fMap As ACFieldMapping = FieldMapping.FieldMappings(indexFieldName.ToLower())
    fMap.XDocFieldName = ""
    fMap.UseAsDisplayField = False
    fMap.Verify = False
  End Sub
  Public Sub UnAssignTable(tableFieldName As String)
    FieldMapping.FieldMappings(tableFieldName.ToLower()).XDocFieldName = ""
  End Sub
  ''' <summary>
  ''' Checks the extraction classes of every result mapping of every form type, in list order, and
  ''' returns the first project field definition with that name, or Nothing.
  ''' </summary>
  Public Function GetCscFieldDef(extractionFieldName As String) As CscFieldDef
    For index As Integer = 0 To GetFormTypeDataCount() - 1
      For index2 As Integer = 0 To GetFormTypeData(index).ResultMappings.Count - 1
        Dim className As String = GetFormTypeData(index).ResultMappings.Values(index2).ExtractionClass
        Dim cscClass As CscClass = _batchMappingSetup.Project.ClassByName(className)
        If cscClass.Fields.ItemExists(extractionFieldName) Then
          Return cscClass.Fields.ItemByName(extractionFieldName)
        End If
      Next index2
    Next index
    Return Nothing
  End Function
  ''' <summary>
  ''' Joins the Capture names of display fields with ", " and drops the trailing separator: A and C
  ''' marked, B not, give "A, C"; none marked gives "".
  ''' </summary>
  Public ReadOnly Property DisplayFieldText() As String
    Get
      Dim result As String = ""

      For index As Integer = 0 To FieldMapping.FieldMappings.Count - 1
        Dim fieldMap As ACFieldMapping = FieldMapping.FieldMappings.Values.Item(index)
        If fieldMap.UseAsDisplayField = True Then
          result &= fieldMap.ACFieldName & ", "
        End If
      Next index

      If result.Length > 0 Then
        result = result.Remove(result.Length - Len(", "), Len(", "))
      End If
      Return result
    End Get
  End Property
  ''' <summary>
  ''' Cuts the name to 32 characters and trims it. If that name is already a field mapping key, it
  ''' tries GetObjectNameWithMaxLength32 with index 1, 2, ... until a candidate is free. Only field
  ''' mapping keys are checked, not table columns.
  ''' </summary>
  Public Function GetNextUniqueTableDefName(tableDefName As String) As String
    If Len(tableDefName) > 32 Then
      tableDefName = tableDefName.Substring(0, 32).Trim()
    End If

    If FieldMapping.FieldMappings.ContainsKey(tableDefName.ToLower) Then
      Dim index As Integer = 1
      Dim newTableDefName As String = BatchMappingSetup.GetObjectNameWithMaxLength32(tableDefName, index)
      While FieldMapping.FieldMappings.ContainsKey(newTableDefName.ToLower)
        index = index + 1
        newTableDefName = BatchMappingSetup.GetObjectNameWithMaxLength32(tableDefName, index)
      End While
      Return newTableDefName
    Else
      Return tableDefName
    End If
  End Function
  ''' <summary>
  ''' Same search as GetNextUniqueTableDefName, but a candidate is accepted only when
  ''' FieldExistsOverall is false, so table column names are avoided too.
  ''' </summary>
  Public Function GetNextUniqueFieldName(fieldName As String) As String
    If Len(fieldName) > 32 Then
      fieldName = fieldName.Substring(0, 32).Trim()
    End If

    If FieldExistsOverall(fieldName) Then
      Dim index As Integer = 1
      Dim newFieldName As String = BatchMappingSetup.GetObjectNameWithMaxLength32(fieldName, index)
      While FieldExistsOverall(newFieldName)
        index = index + 1
        newFieldName = BatchMappingSetup.GetObjectNameWithMaxLength32(fieldName, index)
      End While
      Return newFieldName
    Else
      Return fieldName
    End If
  End Function

  ''= member variables ========================================================
  Private _Name As String
End Class
