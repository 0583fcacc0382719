' Gives a single document class a working view of a batch mapping set up elsewhere. It keeps its
' own list of form type data, keyed by lowercased form type name. Field and table assignments go
' to the document class field mapping, which is looked up again by name on every access. The setup
' reference is Shared, so every instance and both Shared table helpers work against whichever
' setup the most recent constructor call supplied. At least one instance must be constructed
' before any member that reads the mapping is used.
Option Strict On

Imports Kofax.Capture.Mailroom.Common
Imports System.Collections.Generic
Imports Kofax.Shared
Imports Kofax.Capture.Mailroom.Common.Classes
Imports Kofax.Cascade.Project

Public Class clsDocClassData
    Private m_Name As String
    Private m_bExistsInAC As Boolean
    ''' <summary>
    ''' Keys are always the lowercased form type name, and every lookup below lowercases its
    ''' argument first, so form type names match case-insensitively.
    ''' </summary>
    Private m_oFormTypeDatas As New DiagnosticSortedList(Of String, clsFormTypeData)
    ''' <summary>
    ''' Shared across all instances, so constructing a new instance redirects every existing
    ''' instance to the new setup.
    ''' </summary>
    Private Shared m_oACBatchMappingSetup As ACBatchMappingSetup

    ''' <summary>
    ''' Only the result mappings of each form type are cleared; the form type entries themselves
    ''' stay in the list.
    ''' </summary>
    Public Sub Clear()
        For i As Integer = 0 To m_oFormTypeDatas.Count - 1
            Dim oFormTypeData As clsFormTypeData = m_oFormTypeDatas.Values(i)
            oFormTypeData.ClearResultMappings()
        Next
    End Sub

    ''' <summary>
    ''' Fetched from the batch mapping by the current Name on each read, so changing Name changes
    ''' which mapping every later call edits.
    ''' </summary>
    Public ReadOnly Property FieldMapping() As ACDocClassFieldMapping
        Get
            Dim oACDocClassFieldMapping As ACDocClassFieldMapping = m_oACBatchMappingSetup.BatchMapping.GetDocClassFieldMapping(m_Name)
            FieldMapping = oACDocClassFieldMapping
        End Get
    End Property

    Public Sub AddFormTypeData(ByVal oFormTypeData As clsFormTypeData)
        m_oFormTypeDatas.Add(oFormTypeData.Name.ToLower, oFormTypeData)
    End Sub

    Public Function GetFormTypeDataCount() As Integer
        Return m_oFormTypeDatas.Count
    End Function

    Public Function GetFormTypeData(ByVal sFormTypeName As String) As clsFormTypeData
        Return m_oFormTypeDatas.Item(sFormTypeName.ToLower())
    End Function

    ''' <summary>
    ''' Index positions follow the order of the list's Values, which is also the order
    ''' GetCscFieldDef searches.
    ''' </summary>
    Public Function GetFormTypeData(ByVal Index As Integer) As clsFormTypeData
        Return m_oFormTypeDatas.Values(Index)
    End Function

    Public Function FormTypeDataExists(ByVal FTName As String) As Boolean
        Return m_oFormTypeDatas.ContainsKey(FTName.ToLower)
    End Function

    ''' <summary>
    ''' The entry is removed and re-added because its key is derived from the name; renaming
    ''' "Invoice" to "INVOICE" removes and re-adds the same key "invoice".
    ''' </summary>
    Public Sub RenameFormTypeData(ByVal OldName As String, ByVal NewName As String)
        Dim oFormTypeData As clsFormTypeData
        oFormTypeData = m_oFormTypeDatas.Item(OldName.ToLower)
        oFormTypeData.Name = NewName
        m_oFormTypeDatas.Remove(OldName.ToLower)
        m_oFormTypeDatas.Add(NewName.ToLower, oFormTypeData)
    End Sub

    ''' <summary>
    ''' A form type name that is not present is ignored; otherwise its result mappings are cleared
    ''' before the entry is dropped.
    ''' </summary>
    Public Sub RemoveMapping(ByVal sACFormTypeName As String)
        If m_oFormTypeDatas.ContainsKey(sACFormTypeName.ToLower) Then
            Dim oFormTypeData As clsFormTypeData = m_oFormTypeDatas.Item(sACFormTypeName.ToLower)
            oFormTypeData.ClearResultMappings()
            m_oFormTypeDatas.Remove(sACFormTypeName.ToLower)
        End If

    End Sub

    ''' <summary>
    ''' Checks two places: first a standalone index field keyed by the lowercased name, then the
    ''' columns of every mapped table, so a name counts as taken if either kind uses it.
    ''' </summary>
    Public Function FieldExistsOverall(ByVal sACFieldName As String) As Boolean

        'First lookup if it is a standalone index field
        Dim oFieldMapping As ACFieldMapping = Nothing
        If FieldMapping.FieldMappings.ContainsKey(sACFieldName.ToLower) Then
            oFieldMapping = FieldMapping.FieldMappings.Item(sACFieldName.ToLower)
        End If
        If oFieldMapping IsNot Nothing Then
            Return True
        End If

        'Check if it is a table column
        If FieldMapping.GetTableFieldCount() > 0 Then
            For i As Integer = 0 To FieldMapping.FieldMappings.Count - 1
                oFieldMapping = FieldMapping.FieldMappings.Values(i)
                If oFieldMapping.IsTable Then
                    Dim oTableMapping As ACTableMapping = oFieldMapping.GetTableMapping
                    If oTableMapping IsNot Nothing Then
                        ' The column lookup receives the name as given, not lowercased, so case
                        ' handling here rests on GetColumnByACColumnName.
                        Dim oColInfo As ColInfo = oTableMapping.GetColumnByACColumnName(sACFieldName)
                        If oColInfo IsNot Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Expects the form type to be present; only the result mapping for that class is removed, and
    ''' the form type entry stays.
    ''' </summary>
    Public Sub RemoveClassFromMapping(ByVal sACFormTypeName As String, ByVal sCscClassName As String)

        Dim oFormTypeData As clsFormTypeData = m_oFormTypeDatas.Item(sACFormTypeName.ToLower)
        oFormTypeData.RemoveResultMapping(sCscClassName)

    End Sub

    ''' <summary>
    ''' The new result mapping is added to the batch mapping's own ResultMappings, keyed by the
    ''' lowercased class name, not to any form type in this object.
    ''' </summary>
    Public Sub AddResultMappingForClass(ByVal sACFormTypeName As String, ByVal sCscClassName As String)

        Dim oResultMapping As New ACResultMapping(m_oACBatchMappingSetup.BatchMapping)
        oResultMapping.DocumentClassName = m_Name
        oResultMapping.FormTypeName = sACFormTypeName
        oResultMapping.ExtractionClass = sCscClassName
        m_oACBatchMappingSetup.BatchMapping.ResultMappings.Add(sCscClassName.ToLower, oResultMapping)
    End Sub

    ''' <summary>
    ''' Compares the extraction field name exactly, including case, and returns the first match in
    ''' Values order, or Nothing when no mapping uses that name.
    ''' </summary>
    Public Function GetFieldMapping(ByVal sXDocFieldName As String) As ACFieldMapping
        For i As Integer = 0 To FieldMapping.FieldMappings.Count - 1
            If FieldMapping.FieldMappings.Values(i).XDocFieldName = sXDocFieldName Then Return FieldMapping.FieldMappings.Values(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes the table list stored on the document class. Rows are split by CSSDelimiter213 and
    ''' fields within a row by CSSDelimiter212, with the table name in the first field. For a row
    ''' "T1", "X", "Y" and TableName "T1", this returns "Y", while GetExtractionTable returns "X".
    ''' Any failure while reading or decoding, including no instance having set the shared setup,
    ''' returns "".
    ''' </summary>
    Public Shared Function GetTableMapping(ByVal oDC As AscentCaptureAdminMod.DocumentClass, ByVal TableName As String) As String
        Dim listStr As String
        Dim Fields() As String
        Dim atlines() As String
        Try

            listStr = Kofax.Capture.Mailroom.Common.[Global].DecodeCSS(oDC.CustomStorageString(m_oACBatchMappingSetup.BatchMapping.GUID_CSS_DC_TABLEFIELDS))
        Catch
            Return ""
        End Try

        atlines = listStr.Split(ACBatchMapping.CSSDelimiter213)
        Dim i As Integer
        For i = 0 To atlines.GetUpperBound(0)
            Fields = atlines(i).Split(ACBatchMapping.CSSDelimiter212)
            If Fields(0) = TableName Then
                Return Fields(2)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Reads the same stored rows as GetTableMapping but returns the second field of the first row
    ''' whose first field equals TableName.
    ''' </summary>
    Public Shared Function GetExtractionTable(ByVal oDC As AscentCaptureAdminMod.DocumentClass, ByVal TableName As String) As String
        Dim listStr As String
        Dim Fields() As String
        Dim atlines() As String
        Try

            listStr = Kofax.Capture.Mailroom.Common.[Global].DecodeCSS(oDC.CustomStorageString(m_oACBatchMappingSetup.BatchMapping.GUID_CSS_DC_TABLEFIELDS))
        Catch
            Return ""
        End Try

        atlines = listStr.Split(ACBatchMapping.CSSDelimiter213)
        Dim i As Integer
        For i = 0 To atlines.GetUpperBound(0)
            Fields = atlines(i).Split(ACBatchMapping.CSSDelimiter212)
            If Fields(0) = TableName Then
                Return Fields(1)
            End If
        Next
        Return ""
    End Function

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property ExistsInAC() As Boolean
        Get
            ExistsInAC = m_bExistsInAC
        End Get
        Set(ByVal Value As Boolean)
            m_bExistsInAC = Value
        End Set
    End Property

    ''' <summary>
    ''' Expects an index field mapping to already exist under the lowercased name.
    ''' </summary>
    Public Sub SetIndexFieldExistsInAC(ByVal Name As String, ByVal b As Boolean)
        Dim oACFieldMapping As ACFieldMapping
        oACFieldMapping = FieldMapping.FieldMappings.Item(Name.ToLower)
        oACFieldMapping.ExistsInAC = b
    End Sub

    ''' <summary>
    ''' Reuses the existing mapping for the index field, or creates one marked as not existing in
    ''' AC. If the extraction field is the localized classification result text, the index field is
    ''' also recorded as the class's ClsResultField.
    ''' </summary>
    Public Function AssignField(ByVal ExtractionFieldName As String, ByVal IndexFieldName As String) As ACFieldMapping
        Dim oACFieldMapping As ACFieldMapping

        If FieldMapping.FieldMappings.ContainsKey(IndexFieldName.ToLower) Then
            oACFieldMapping = FieldMapping.FieldMappings.Item(IndexFieldName.ToLower)
        Else
            oACFieldMapping = New ACFieldMapping
            oACFieldMapping.ACFieldName = IndexFieldName
            oACFieldMapping.ExistsInAC = False
            FieldMapping.FieldMappings.Add(IndexFieldName.ToLower, oACFieldMapping)
        End If

        oACFieldMapping.XDocFieldName = ExtractionFieldName
        If ExtractionFieldName = My.Resources.frmMain2_lng.Classification_Result Then
            FieldMapping.ClsResultField = IndexFieldName
        End If
        Return oACFieldMapping
    End Function

    ''' <summary>
    ''' Works like AssignField but marks the mapping as a table, and it never sets ClsResultField.
    ''' </summary>
    Public Function AssignTable(ByVal ExtractionTableName As String, ByVal ACTableDefName As String) As ACFieldMapping
        Dim oACFieldMapping As ACFieldMapping
        If FieldMapping.FieldMappings.ContainsKey(ACTableDefName.ToLower) Then
            oACFieldMapping = FieldMapping.FieldMappings.Item(ACTableDefName.ToLower)
            oACFieldMapping.XDocFieldName = ExtractionTableName
            oACFieldMapping.IsTable = True
        Else
            oACFieldMapping = New ACFieldMapping
            oACFieldMapping.ACFieldName = ACTableDefName
            oACFieldMapping.XDocFieldName = ExtractionTableName
            oACFieldMapping.IsTable = True
            FieldMapping.FieldMappings.Add(ACTableDefName.ToLower, oACFieldMapping)

        End If
        Return oACFieldMapping
    End Function

    ''' <summary>
    ''' Clears ClsResultField only when it names this field (exact, case-sensitive match). The
    ''' mapping entry stays, with its extraction name, display flag and verify flag reset.
    ''' </summary>
    Public Sub UnAssignField(ByVal IndexFieldName As String)
        Dim oACFieldMapping As ACFieldMapping
        If FieldMapping.ClsResultField = IndexFieldName Then FieldMapping.ClsResultField = ""
        oACFieldMapping = FieldMapping.FieldMappings.Item(IndexFieldName.ToLower)
        oACFieldMapping.XDocFieldName = ""
        oACFieldMapping.UseAsDisplayField = False
        oACFieldMapping.Verify = False
    End Sub

    ''' <summary>
    ''' Only the extraction table name is cleared; the table entry and its IsTable flag remain.
    ''' </summary>
    Public Sub UnAssignTable(ByVal TableFieldName As String)
        Dim oACFieldMapping As ACFieldMapping
        oACFieldMapping = FieldMapping.FieldMappings.Item(TableFieldName.ToLower)
        oACFieldMapping.XDocFieldName = ""
    End Sub

    ''' <summary>
    ''' Walks each form type, then each of its result mappings, and asks the project for that
    ''' extraction class. The first class that defines the field supplies the definition; Nothing is
    ''' returned if none do.
    ''' </summary>
    Public Function GetCscFieldDef(ByVal sExtractionFieldName As String) As CscFieldDef
        For i As Integer = 0 To Me.GetFormTypeDataCount - 1
            Dim oFormTypeData As clsFormTypeData = Me.GetFormTypeData(i)

            Dim oResultMappings As DiagnosticSortedList(Of String, ACResultMapping) = oFormTypeData.ResultMappings
            For k As Integer = 0 To oResultMappings.Count - 1
                Dim sClassName As String = oResultMappings.Values(k).ExtractionClass
                Dim oCscClass As CscClass = m_oACBatchMappingSetup.Project.ClassByName(sClassName)
                If oCscClass.Fields.ItemExists(sExtractionFieldName) Then
                    Return oCscClass.Fields.ItemByName(sExtractionFieldName)
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins the display field names with ", " and then strips the trailing separator, so fields A
    ''' and B give "A, B", and no display fields give "".
    ''' </summary>
    Public ReadOnly Property DisplayFieldText() As String
        Get
            Dim sRet As String
            sRet = ""
            For i As Integer = 0 To FieldMapping.FieldMappings.Count - 1
                Dim oField As ACFieldMapping = FieldMapping.FieldMappings.Values(i)
                If oField.UseAsDisplayField Then
                    sRet = sRet & oField.ACFieldName & ", "
                End If
            Next
            If sRet.Length > 0 Then
                sRet = sRet.Remove(sRet.Length - Len(", "), Len(", "))
            End If
            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Names longer than 32 characters are cut to 32 and trimmed first. A name already taken is
    ''' passed with counter 1, 2 and so on to GetObjectNameWithMaxLength32 until a result is not a
    ''' key in FieldMappings. Only mapping keys are checked, not table columns.
    ''' </summary>
    Public Function GetNextUniqueTableDefName(ByVal TableDefName As String) As String
        Dim i As Integer = 1
        Dim TableDefNameNew As String
        If Len(TableDefName) > 32 Then TableDefName = TableDefName.Substring(0, 32).Trim
        If FieldMapping.FieldMappings.ContainsKey(TableDefName.ToLower) Then
            Dim NewTableName As String = GetObjectNameWithMaxLength32(TableDefName, i)
            While FieldMapping.FieldMappings.ContainsKey(NewTableName.ToLower)
                i += 1
                NewTableName = GetObjectNameWithMaxLength32(TableDefName, i)
            End While
            TableDefNameNew = NewTableName
        Else
            TableDefNameNew = TableDefName
        End If
        Return TableDefNameNew
    End Function

    ''' <summary>
    ''' Same search as GetNextUniqueTableDefName, but it tests names with FieldExistsOverall, so a
    ''' name used by a table column also counts as taken.
    ''' </summary>
    Public Function GetNextUniqueFieldName(ByVal FieldName As String) As String
        Dim i As Integer = 1
        Dim FieldNameNew As String
        If Len(FieldName) > 32 Then FieldName = FieldName.Substring(0, 32).Trim
        If FieldExistsOverall(FieldName) Then
            Dim NewFieldName As String = GetObjectNameWithMaxLength32(FieldName, i)
            While FieldExistsOverall(NewFieldName)
                i += 1
                NewFieldName = GetObjectNameWithMaxLength32(FieldName, i)
            End While
            FieldNameNew = NewFieldName
        Else
            FieldNameNew = FieldName
        End If
        Return FieldNameNew
    End Function

    ''' <summary>
    ''' Sets the Shared setup reference, so this affects every other instance as well.
    ''' </summary>
    Public Sub New(ByVal bExistsInAC As Boolean, ByVal sDocClassName As String, ByVal oACBatchMappingSetup As ACBatchMappingSetup)
        m_oACBatchMappingSetup = oACBatchMappingSetup
        m_bExistsInAC = bExistsInAC
        m_Name = sDocClassName
    End Sub

End Class
