' Holds the assembly and help constants, shared OEM interface references, the capture application
' title, and an assembly resolve handler. The handler serves only the file names listed in
' ASSEMBLY_FILENAMES, loading them from the folder that holds the executing assembly.
Imports System.Reflection
Imports System.IO
Imports Kofax.OEM

Module modMain

#Region " Structs/Consts "
    Public Const ASSEMBLY_NAME As String = "SyncTool"
#Region " Web Help Consts "
    Public Const WEBHELP_MODULENAME As String = "SynchronizationTool"
    Public Const REG_VALUENAME_HelpRootPath As String = "HelpRootPath"
#End Region
#End Region

#Region " Vars. "

#Region " Shared Vars. "
    Public m_IOEMSyncTool As IOEM_SyncTool
    Public m_IOEMValidationSetup As IOEM_Validation
    Public m_IOEMDocumentReviewSetup As IOEM_DocumentReview
    Public m_IOEMCorrectionSetup As IOEM_Correction
    Public m_IOEMVerificationSetup As IOEM_Verification

    Public m_sCaptureAppTitle As String = String.Empty

    ''' <summary>
    ''' Only these files are served by the resolve handler.
    ''' </summary>
    Private ReadOnly ASSEMBLY_FILENAMES As String() = {"Kofax.Shared.WPF.dll"}

    ''' <summary>
    ''' Matches by prefix of the requested full name, so "Kofax.Shared.WPF, Version=..." matches
    ''' "Kofax.Shared.WPF". Returning Nothing leaves resolution of other assemblies alone.
    ''' </summary>
    Friend Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As Assembly
        For Each strAssemblyFilename As String In ASSEMBLY_FILENAMES
            Dim strAssemblyName As String = Path.GetFileNameWithoutExtension(strAssemblyFilename)
            If args.Name.StartsWith(strAssemblyName) Then
                Return LoadAssemblyFromTransformationDir(strAssemblyFilename)
            End If
        Next
        Return Nothing
    End Function

    Private Function LoadAssemblyFromTransformationDir(ByVal assemblyFileName As String) As Assembly
        Dim assemblyDirectory As String
        Dim executingAssemblyPath As String

        executingAssemblyPath = Reflection.Assembly.GetExecutingAssembly().Location
        ' The directory is everything before the last backslash of the assembly's location.
        assemblyDirectory = executingAssemblyPath.Substring(0, executingAssemblyPath.LastIndexOf("\"c))

        Return Reflection.Assembly.LoadFrom(assemblyDirectory & "\" & assemblyFileName)

    End Function

#End Region

#End Region

#Region " private vars "

#End Region

End Module
