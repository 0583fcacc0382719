' Represents one form type of a document class and the extraction classes assigned to it. It owns
' no mappings: ResultMappings rebuilds a list on every read from the shared batch mapping, keeping
' entries whose FormTypeName equals Name exactly. Changing Name without updating those mappings
' therefore detaches them. The removal methods edit the shared batch mapping directly.
Imports Kofax.Capture.BatchDef
Imports Kofax.Capture.Mailroom.Common

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FormTypeData
  ''= all public operations and properties ====================================
  Public Sub New(batchMappingSetup As BatchMappingSetup, existsInCapture As Boolean, formTypeName As String, docClassName As String)
    _batchMappingSetup = batchMappingSetup
    Me.ExistsInCapture = existsInCapture
    Name = formTypeName
    _DocClassName = docClassName
  End Sub
  Public Property Name() As String
    Set(value As String)
      _Name = value
    End Set
    Get
      Return _Name
    End Get
  End Property
  Public ReadOnly Property DocClassName() As String
    Get
      Return _DocClassName
    End Get
  End Property
  Public Property ExistsInCapture As Boolean
  ''' <summary>
  ''' A fresh list on each read, keyed by lowercased extraction class; adding to or removing from it
  ''' leaves the batch mapping unchanged.
  ''' </summary>
  Public ReadOnly Property ResultMappings As DiagnosticSortedList(Of String, ACResultMapping)
    Get
      Dim result As New DiagnosticSortedList(Of String, ACResultMapping)

      For index As Integer = 0 To _batchMappingSetup.BatchMapping.ResultMappings.Count - 1
        Dim resultMap As ACResultMapping = _batchMappingSetup.BatchMapping.ResultMappings.Values(index)
        If resultMap.FormTypeName = Name Then
          result.Add(resultMap.ExtractionClass.ToLower(), resultMap)
        End If
      Next index
      Return result
    End Get
  End Property
  Public Function ResultMappingExists(classname As String) As Boolean
    Return ResultMappings.ContainsKey(classname.ToLower())
  End Function
  ''' <summary>
  ''' Removes by class key only, whatever form type the mapping belongs to; an absent key is
  ''' ignored.
  ''' </summary>
  Public Sub RemoveResultMapping(classname As String)
    If _batchMappingSetup.BatchMapping.ResultMappings.ContainsKey(classname.ToLower()) Then
      _batchMappingSetup.BatchMapping.ResultMappings.Remove(classname.ToLower())
    End If
  End Sub
  ''' <summary>
  ''' Backward loop so RemoveAt does not skip the entry after a removal.
  ''' </summary>
  Public Sub ClearResultMappings()
    For index As Integer = _batchMappingSetup.BatchMapping.ResultMappings.Count - 1 To 0 Step -1
      If _batchMappingSetup.BatchMapping.ResultMappings.Values(index).FormTypeName = Name Then
        _batchMappingSetup.BatchMapping.ResultMappings.RemoveAt(index)
      End If
    Next
  End Sub
  ''' <summary>
  ''' Joins extraction class names with CSSDelimiter212 in list order and skips empty names: classes
  ''' A and B give A&lt;212&gt;B.
  ''' </summary>
  Public ReadOnly Property CustomStorageString() As String
    Get
      Dim formTypeMappings As DiagnosticSortedList(Of String, ACResultMapping) = ResultMappings
      Dim mappingString As String = ""

      For index As Integer = 0 To formTypeMappings.Count - 1
        If Len(formTypeMappings.Values(index).ExtractionClass) > 0 Then
          mappingString = mappingString & formTypeMappings.Values(index).ExtractionClass
          If index < formTypeMappings.Count - 1 Then
            mappingString = mappingString & ACBatchMapping.CSSDelimiter212
          End If
        End If
      Next index

      Return mappingString
    End Get
  End Property

  ''= member variables ========================================================
  Private ReadOnly _batchMappingSetup As BatchMappingSetup
  Private _Name As String
  Private _DocClassName As String
End Class
