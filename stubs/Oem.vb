' Stand-in for the OEM branding library (Kofax.OEM): product and module names in plain neutral words.
' The module names are the queue names of the sample batch class in stubs/sample/.
Namespace Kofax.OEM

    Public Interface IOemSyncTool
        ReadOnly Property ProductName As String
        ReadOnly Property RegSection As String
        ReadOnly Property MsgBoxTitle As String
        ReadOnly Property ProductNameProjectBuilder As String
        ReadOnly Property ModuleName As String
        ReadOnly Property ModuleShortcutName As String
        ReadOnly Property DefaultRootHostedHelp As String
        ReadOnly Property Icon As Icon
        ReadOnly Property BatchClassMenu As String
        ReadOnly Property ServerModule As String
        ReadOnly Property ServerModule2 As String
        ReadOnly Property ValidationModule As String
        ReadOnly Property CorrectionModule As String
        ReadOnly Property VerificationModule As String
        ReadOnly Property KBModule As String
        Sub ShowAbout(owner As IWin32Window)
    End Interface

    Public Interface IOEM_SyncTool
        Inherits IOemSyncTool
    End Interface

    Public Interface IOemValidation
        ReadOnly Property ProductName As String
        ReadOnly Property ServerModule As String
        ReadOnly Property ServerModule2 As String
        ReadOnly Property ValidationModule As String
        ReadOnly Property CorrectionModule As String
    End Interface

    Public Interface IOEM_Validation
        Inherits IOemValidation
    End Interface

    Public Interface IOemCorrection
        ReadOnly Property ProductName As String
        ReadOnly Property ServerModule As String
        ReadOnly Property ServerModule2 As String
        ReadOnly Property ValidationModule As String
        ReadOnly Property CorrectionModule As String
        ReadOnly Property DocumentReviewModule As String
    End Interface

    Public Interface IOEM_Correction
        Inherits IOemCorrection
    End Interface

    Public Interface IOemDocumentReview
        ReadOnly Property ServerModule As String
        ReadOnly Property DocumentReviewModule As String
    End Interface

    Public Interface IOEM_DocumentReview
        Inherits IOemDocumentReview
    End Interface

    Public Interface IOemVerification
        ReadOnly Property VerificationModule As String
    End Interface

    Public Interface IOEM_Verification
        Inherits IOemVerification
    End Interface

    ''' <summary>Hands out the branding of each module, for a plug-in installed in an existing folder.</summary>
    Public Class OemInfo

        Public Function InitSyncToolResources(resourcePath As String, languagePath As String) As IOEM_SyncTool
            Return Load(resourcePath)
        End Function

        Public Function InitValidationResources(resourcePath As String, strict As Boolean) As IOemValidation
            Return Load(resourcePath)
        End Function

        Public Function InitCorrectionResources(resourcePath As String, strict As Boolean) As IOemCorrection
            Return Load(resourcePath)
        End Function

        Public Function InitDocumentReviewResources(resourcePath As String, strict As Boolean) As IOemDocumentReview
            Return Load(resourcePath)
        End Function

        Public Function InitVerificationResources(resourcePath As String, strict As Boolean) As IOemVerification
            Return Load(resourcePath)
        End Function

        Private Shared Function Load(resourcePath As String) As OemResources
            If Not Directory.Exists(resourcePath) Then Throw New DirectoryNotFoundException("OEM resources not found in " & resourcePath)
            Return New OemResources
        End Function
    End Class

    Friend Class OemResources
        Implements IOEM_SyncTool, IOEM_Validation, IOEM_Correction, IOEM_DocumentReview, IOEM_Verification

        Public ReadOnly Property ProductName As String = "Document Extraction" Implements IOemSyncTool.ProductName, IOemValidation.ProductName, IOemCorrection.ProductName
        Public ReadOnly Property RegSection As String = "Transformation" Implements IOemSyncTool.RegSection
        Public ReadOnly Property MsgBoxTitle As String = "Document Extraction" Implements IOemSyncTool.MsgBoxTitle
        Public ReadOnly Property ProductNameProjectBuilder As String = "Project Builder" Implements IOemSyncTool.ProductNameProjectBuilder
        Public ReadOnly Property ModuleName As String = "Synchronization Tool" Implements IOemSyncTool.ModuleName
        Public ReadOnly Property ModuleShortcutName As String = "SynchronizationTool" Implements IOemSyncTool.ModuleShortcutName
        Public ReadOnly Property DefaultRootHostedHelp As String = "http://localhost/help" Implements IOemSyncTool.DefaultRootHostedHelp
        Public ReadOnly Property Icon As Icon = SystemIcons.Application Implements IOemSyncTool.Icon
        Public ReadOnly Property BatchClassMenu As String = "Synchronize Extraction Project..." Implements IOemSyncTool.BatchClassMenu
        Public ReadOnly Property ServerModule As String = "Extraction Server" Implements IOemSyncTool.ServerModule, IOemValidation.ServerModule, IOemCorrection.ServerModule, IOemDocumentReview.ServerModule
        Public ReadOnly Property ServerModule2 As String = "Extraction Server 2" Implements IOemSyncTool.ServerModule2, IOemValidation.ServerModule2, IOemCorrection.ServerModule2
        Public ReadOnly Property ValidationModule As String = "Extraction Validation" Implements IOemSyncTool.ValidationModule, IOemValidation.ValidationModule, IOemCorrection.ValidationModule
        Public ReadOnly Property CorrectionModule As String = "Extraction Correction" Implements IOemSyncTool.CorrectionModule, IOemValidation.CorrectionModule, IOemCorrection.CorrectionModule
        Public ReadOnly Property VerificationModule As String = "Extraction Verification" Implements IOemSyncTool.VerificationModule, IOemVerification.VerificationModule
        Public ReadOnly Property KBModule As String = "Knowledge Base Learning" Implements IOemSyncTool.KBModule
        Public ReadOnly Property DocumentReviewModule As String = "Extraction Document Review" Implements IOemCorrection.DocumentReviewModule, IOemDocumentReview.DocumentReviewModule

        Public Sub ShowAbout(owner As IWin32Window) Implements IOemSyncTool.ShowAbout
            MessageBox.Show(owner, ProductName & vbCrLf & ModuleName, "About " & ModuleName)
        End Sub
    End Class

End Namespace
