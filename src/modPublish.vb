Imports AscentCaptureAdminMod
Imports System.Collections.Generic
Imports System.Reflection
Imports System.IO

Module modPublish

#Region " Private Structs/Consts "

#End Region

#Region " Vars. "

#Region " Shared Vars. "

#End Region

#Region " Private Vars. "
    Private m_oPublishACBatchMappingSetup As ACBatchMappingSetup
#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Keeps one instance for the whole module. oACBatchClass is used only when that instance is
    ''' first created. Until ClearACBatchMappingSetup runs, later calls return the cached setup
    ''' whatever batch class they pass.
    ''' </summary>
    Friend Function GetACBatchMappingSetup(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass) As ACBatchMappingSetup
        If m_oPublishACBatchMappingSetup Is Nothing Then
            ' create a new instance
            m_oPublishACBatchMappingSetup = New ACBatchMappingSetup(oACBatchClass)
        End If

        Return m_oPublishACBatchMappingSetup
    End Function

    Friend Sub ClearACBatchMappingSetup()
        If Not m_oPublishACBatchMappingSetup Is Nothing Then
            m_oPublishACBatchMappingSetup.Dispose()
            m_oPublishACBatchMappingSetup = Nothing
            ' Runs a collection and pending finalizers now, after Dispose, instead of at some
            ' later point.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

    ''' <summary>
    ''' Slots 0 and 1 hold X and Internal, and the publishing arguments follow them. For example,
    ''' with Argument Nothing and three arguments, the array becomes 0..4 with "0","0" and then the
    ''' arguments at 2..4. With an existing upper bound of 4, the arguments go to 5..7. A Nothing or
    ''' empty vArgs leaves Argument unchanged. An existing array with upper bound 1 also has both
    ''' slots reset to "0".
    ''' </summary>
    Friend Sub AddPublishArgs(ByVal vArgs As List(Of String), ByRef Argument() As Object)
        Dim nLen As Integer
        Dim nCount As Integer = 0
        Dim X As Integer

        ' add publishing command line arguments
        If Not (vArgs Is Nothing) Then
            If vArgs.Count > 0 Then
                ' values already available for X and Internal
                If Not (Argument Is Nothing) Then
                    nCount = UBound(Argument)
                Else
                    ' values not available for X and Internal
                    nCount = 1
                End If

                ' connectors args collection has a 0-based index
                ReDim Preserve Argument(nCount + vArgs.Count)

                If nCount = 1 Then
                    ' first array slot has to represent the dummy values for X and Internal
                    Argument(0) = "0"
                    Argument(1) = "0"
                End If

                ' store the arguments which have been used for all connectors to the publish info file
                For X = 0 To vArgs.Count - 1
                    Argument(nCount + 1 + X) = vArgs(X)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Determines if the GUID of the given batch class has already been used by another batch class.
    ''' </summary>
    ''' <param name="adminApplication">the kernel object; its Batchclasses collection will be searched</param>
    ''' <param name="guidOfActiveBatchClass">the GUID to be found in the Batchclasses collection</param>
    ''' <returns>true if the GUID is still unique</returns>
    Public Function IsBatchClassGuidUnique(ByVal adminApplication As AdminApplication, ByVal guidOfActiveBatchClass As String) As Boolean
        Dim countEqualBatchClassGuids As Integer = 0

        If IsNothing(guidOfActiveBatchClass) OrElse guidOfActiveBatchClass.Length = 0 Then
            Return False
        End If

        For iBatchClass As Integer = 1 To adminApplication.BatchClasses.Count
            Dim batchClass As BatchClass = adminApplication.BatchClasses(iBatchClass)

            Dim guid As String
            Try
                ' Batch classes without this entry are skipped rather than treated as duplicates.
                guid = batchClass.CustomStorageString("TM.GUID")
            Catch ex As Exception
                ' last used GUID is not available
                Runtime.InteropServices.Marshal.ReleaseComObject(batchClass)
                Continue For
            End Try

            If guid = guidOfActiveBatchClass Then
                ' batch class was found - as this can only happen once for each batch class (at most):
                countEqualBatchClassGuids = countEqualBatchClassGuids + 1

                If countEqualBatchClassGuids > 1 Then
                    ' batch class was already found
                    Runtime.InteropServices.Marshal.ReleaseComObject(batchClass)
                    Return False
                End If
            End If

            Runtime.InteropServices.Marshal.ReleaseComObject(batchClass)
        Next	'next	batch	class

        Return True
    End Function

#End Region

End Module
