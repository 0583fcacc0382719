' Edits the field assignments of one Capture folder class, working on the folder mapping stored in
' the BatchMapping under its lowercased Name. FolderMapping is looked up on every access and is
' Nothing when no mapping exists. The other members use it without a check, so such a mapping must
' exist before they are called. Field entries are keyed by lowercased folder field name.
Imports Kofax.Capture.Mailroom.Common

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FolderClassData
  Private ReadOnly _batchMappingSetup As BatchMappingSetup

  ''= all public operations and properties ====================================
  Public Sub New(batchMappingSetup As BatchMappingSetup, existsInCapture As Boolean, folderClassName As String)
    _batchMappingSetup = batchMappingSetup
    Me.ExistsInCapture = existsInCapture
    _Name = folderClassName
  End Sub
  ''' <summary>
  ''' Walks backward so RemoveAt does not shift entries not yet visited. Entries not existing in
  ''' Capture are dropped; the others are kept with their assignment and display flag cleared.
  ''' </summary>
  Public Sub Clear()
    For index As Integer = FolderMapping.FieldMappings.Count - 1 To 0 Step -1
      Dim ffm As ACFolderFieldMapping = FolderMapping.FieldMappings.Values(index)
      If Not ffm.ExistsInAC Then
        FolderMapping.FieldMappings.RemoveAt(index)
      Else
        ffm.UseAsDisplayField = False
        ffm.XFolderFieldName = ""
      End If
    Next
  End Sub
  Public ReadOnly Property FolderMapping() As ACFolderMapping
    Get
      If _batchMappingSetup.BatchMapping.FolderMappings.ContainsKey(Name.ToLower()) Then
        Return _batchMappingSetup.BatchMapping.FolderMappings(Name.ToLower)
      Else
        Return Nothing
      End If
    End Get
  End Property
  Public ReadOnly Property Name() As String
    Get
      Return _Name
    End Get
  End Property
  ''' <summary>
  ''' Marked folder field names joined with ", " and the trailing separator removed; "" when none is
  ''' marked.
  ''' </summary>
  Public ReadOnly Property DisplayFieldText() As String
    Get
      Dim result As String = ""

      For index As Integer = 0 To FolderMapping.FieldMappings.Count - 1
        Dim fieldMap As ACFolderFieldMapping = FolderMapping.FieldMappings.Values.Item(index)
        If fieldMap.UseAsDisplayField = True Then
          result &= fieldMap.ACFolderFieldName & ", "
        End If
      Next index

      If result.Length > 0 Then
        result = result.Remove(result.Length - Len(", "), Len(", "))
      End If
      Return result
    End Get
  End Property
  Public Property ExistsInCapture As Boolean

  ''= methods for Edit Mappings window ========================================
  Public Function AssignField(extractionFieldName As String, folderFieldName As String) As ACFolderFieldMapping
    Dim fieldMap As ACFolderFieldMapping
    If FolderMapping.FieldMappings.ContainsKey(folderFieldName.ToLower()) Then
      fieldMap = FolderMapping.FieldMappings(folderFieldName.ToLower())
    Else
      fieldMap = New ACFolderFieldMapping(folderFieldName, False)
      FolderMapping.FieldMappings.Add(folderFieldName.ToLower(), fieldMap)
    End If
    fieldMap.XFolderFieldName = extractionFieldName
    fieldMap.UseAsDisplayField = False
    Return fieldMap
  End Function
  ''' <summary>
  ''' The entry must exist; it is kept and only cleared.
  ''' </summary>
  Public Sub UnAssignField(folderFieldName As String)
    Dim fieldMap As ACFolderFieldMapping = FolderMapping.FieldMappings(folderFieldName.ToLower())
    fieldMap.XFolderFieldName = ""
    fieldMap.UseAsDisplayField = False
  End Sub
  ''' <summary>
  ''' Case-sensitive linear search; first match, or Nothing.
  ''' </summary>
  Public Function GetFolderFieldMapping(xFolderFieldName As String) As ACFolderFieldMapping
    For index As Integer = 0 To FolderMapping.FieldMappings.Count - 1
      If FolderMapping.FieldMappings.Values(index).XFolderFieldName = xFolderFieldName Then
        Return FolderMapping.FieldMappings.Values(index)
      End If
    Next index
    Return Nothing
  End Function

  ''= member variables ========================================================
  Private _Name As String
End Class
