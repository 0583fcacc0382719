' Gives one folder class a working view of the folder mapping that the batch mapping holds under
' the folder class's lowercased name. Unlike the document class wrapper, it keeps its setup
' reference per instance. The mapping is looked up on every access and is Nothing when the name is
' absent; members that use it then throw a NullReferenceException.
Option Strict On

Imports System.Collections.Generic
Imports Kofax.Capture.Mailroom.Common

Public Class clsFolderClassData
    Private m_Name As String
    Private m_bExistsInAC As Boolean
    Private m_oACBatchMappingSetup As ACBatchMappingSetup

    Public Sub Clear()
        ' Walks backwards because RemoveAt shifts later indices down. Fields not in AC are
        ' removed; fields that exist in AC are kept, with their assignment and display flag reset.
        For i As Integer = FolderMapping.FieldMappings.Count - 1 To 0 Step -1
            Dim oFieldMapping As ACFolderFieldMapping = FolderMapping.FieldMappings.Values(i)
            If Not oFieldMapping.ExistsInAC Then
                FolderMapping.FieldMappings.RemoveAt(i)
            Else
                oFieldMapping.UseAsDisplayField = False
                oFieldMapping.XFolderFieldName = ""
            End If
        Next
    End Sub


    Public Sub New(ByVal oBatchMappingSetup As ACBatchMappingSetup, ByVal bExistsInAC As Boolean, ByVal strName As String)
        m_oACBatchMappingSetup = oBatchMappingSetup
        m_bExistsInAC = bExistsInAC
        m_Name = strName
    End Sub

    Public ReadOnly Property FolderMapping() As ACFolderMapping
        Get
            If m_oACBatchMappingSetup.BatchMapping.FolderMappings.ContainsKey(m_Name.ToLower) Then
                Return m_oACBatchMappingSetup.BatchMapping.FolderMappings.Item(m_Name.ToLower)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Name = m_Name
        End Get
    End Property

    Public ReadOnly Property DisplayFieldText() As String
        Get
            Dim sRet As String
            sRet = ""
            For i As Integer = 0 To FolderMapping.FieldMappings.Count - 1
                Dim oField As ACFolderFieldMapping = FolderMapping.FieldMappings.Values(i)
                If oField.UseAsDisplayField Then
                    sRet = sRet & oField.ACFolderFieldName & ", "
                End If
            Next
            If sRet.Length > 0 Then
                sRet = sRet.Remove(sRet.Length - Len(", "), Len(", "))
            End If
            Return sRet
        End Get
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
    ''' Creates the field mapping with its AC-existence flag False when it is missing. Every
    ''' assignment resets UseAsDisplayField to False, even for an existing mapping.
    ''' </summary>
    Public Function AssignField(ByVal ExtractionFieldName As String, ByVal ACFolderFieldName As String) As ACFolderFieldMapping
        Dim oACFieldMapping As ACFolderFieldMapping

        If FolderMapping.FieldMappings.ContainsKey(ACFolderFieldName.ToLower) Then
            oACFieldMapping = FolderMapping.FieldMappings.Item(ACFolderFieldName.ToLower)
        Else
            oACFieldMapping = New ACFolderFieldMapping(ACFolderFieldName, False)
            FolderMapping.FieldMappings.Add(ACFolderFieldName.ToLower, oACFieldMapping)
        End If

        oACFieldMapping.XFolderFieldName = ExtractionFieldName
        oACFieldMapping.UseAsDisplayField = False
        Return oACFieldMapping
    End Function

    Public Sub UnAssignField(ByVal ACFolderFieldName As String)
        Dim oACFieldMapping As ACFolderFieldMapping
        oACFieldMapping = FolderMapping.FieldMappings.Item(ACFolderFieldName.ToLower)
        oACFieldMapping.XFolderFieldName = ""
        oACFieldMapping.UseAsDisplayField = False
    End Sub

    ''' <summary>
    ''' Compares exactly, including case, and returns the first match in Values order, or Nothing.
    ''' </summary>
    Public Function GetFolderFieldMapping(ByVal sXFolderFieldName As String) As ACFolderFieldMapping
        For i As Integer = 0 To FolderMapping.FieldMappings.Count - 1
            If FolderMapping.FieldMappings.Values(i).XFolderFieldName = sXFolderFieldName Then Return FolderMapping.FieldMappings.Values(i)
        Next
        Return Nothing
    End Function

End Class
