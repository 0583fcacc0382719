''' <summary>
''' Represents one form type of a document class and exposes its result mappings as a filtered view
''' over the batch mapping held by the ACBatchMappingSetup given to the constructor. ResultMappings
''' builds a new list on every read from the batch-level mappings whose FormTypeName equals Name.
''' ResultMappingExists and CSS read through that list, while RemoveResultMapping and
''' ClearResultMappings change the batch-level collection directly, so changes show on the next
''' read.
''' </summary>
Public Class clsFormTypeData

    Private m_Name As String
    Private m_bExistsInAC As Boolean

    Private m_DocClassName As String
    Private m_oACBatchMappingSetup As ACBatchMappingSetup

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public ReadOnly Property DocClassName() As String
        Get
            Return m_DocClassName
        End Get
    End Property

    Public Property ExistsInAC() As Boolean
        Get
            ExistsInAC = m_bExistsInAC
        End Get
        Set(ByVal value As Boolean)
            m_bExistsInAC = value
        End Set
    End Property

    Public ReadOnly Property ResultMappings() As Kofax.Shared.DiagnosticSortedList(Of String, Kofax.Capture.Mailroom.Common.ACResultMapping)
        Get
            Dim ACResultMapping As Kofax.Capture.Mailroom.Common.ACResultMapping
            Dim clsResultMapping As New Kofax.Shared.DiagnosticSortedList(Of String, Kofax.Capture.Mailroom.Common.ACResultMapping)
            For L As Integer = 0 To m_oACBatchMappingSetup.BatchMapping.ResultMappings.Count - 1
                ACResultMapping = m_oACBatchMappingSetup.BatchMapping.ResultMappings.Values(L)
                If ACResultMapping.FormTypeName = Me.m_Name Then
                    ' Keys are lowercased extraction class names, which is why ResultMappingExists
                    ' lowercases its argument.
                    clsResultMapping.Add(ACResultMapping.ExtractionClass.ToLower, ACResultMapping)
                End If
            Next
            Return clsResultMapping
        End Get
    End Property

    Public Function ResultMappingExists(ByVal Classname As String) As Boolean
        Return ResultMappings.ContainsKey(Classname.ToLower)
    End Function

    Public Sub RemoveResultMapping(ByVal Classname As String)
        ' Looks up the batch-level collection by the lowercased class name and does nothing when
        ' there is no such key.
        If m_oACBatchMappingSetup.BatchMapping.ResultMappings.ContainsKey(Classname.ToLower) Then
            m_oACBatchMappingSetup.BatchMapping.ResultMappings.Remove(Classname.ToLower)
        End If
    End Sub

    Public Sub ClearResultMappings()
        ' Walks backwards so that RemoveAt does not shift the indices of entries still to be
        ' visited.
        For L As Integer = m_oACBatchMappingSetup.BatchMapping.ResultMappings.Count - 1 To 0 Step -1
            Dim ACResultMapping As Kofax.Capture.Mailroom.Common.ACResultMapping = m_oACBatchMappingSetup.BatchMapping.ResultMappings.Values(L)
            If ACResultMapping.FormTypeName = Me.m_Name Then
                m_oACBatchMappingSetup.BatchMapping.ResultMappings.RemoveAt(L)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins the non-empty extraction classes in key order with the 212 delimiter; for classes "a"
    ''' and "b" the result is "a", then the delimiter, then "b".
    ''' </summary>
    Public ReadOnly Property CSS() As String
        Get
            Dim sCSS As String = ""
            Dim clsResultMappings As Kofax.Shared.DiagnosticSortedList(Of String, Kofax.Capture.Mailroom.Common.ACResultMapping) = ResultMappings
            For I As Integer = 0 To clsResultMappings.Count - 1
                If Len(clsResultMappings.Values(I).ExtractionClass) > 0 Then
                    sCSS &= clsResultMappings.Values(I).ExtractionClass
                    If I < clsResultMappings.Count - 1 Then sCSS &= Kofax.Capture.Mailroom.Common.ACBatchMapping.CSSDelimiter212
                End If
            Next
            Return sCSS
        End Get
    End Property

    Sub New(ByVal oBatchMappingSetup As ACBatchMappingSetup, ByVal bExistsInAC As Boolean, ByVal sFormTypeName As String, ByVal sDocClassName As String)
        m_oACBatchMappingSetup = oBatchMappingSetup
        m_bExistsInAC = bExistsInAC
        m_Name = sFormTypeName
        m_DocClassName = sDocClassName
    End Sub
End Class
