Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class MailroomServerSetup_lng
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.MailroomServerSetup_lng", GetType(MailroomServerSetup_lng).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property ContentCTSPublishFailed() As String
            Get
                Return ResourceManager.GetString("ContentCTSPublishFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErroNoProject() As String
            Get
                Return ResourceManager.GetString("ErroNoProject", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Error2ndSvrMissing() As String
            Get
                Return ResourceManager.GetString("Error2ndSvrMissing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorApplicationVersion() As String
            Get
                Return ResourceManager.GetString("ErrorApplicationVersion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDuplicateBatchClassGuid() As String
            Get
                Return ResourceManager.GetString("ErrorDuplicateBatchClassGuid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDuringProjectLoad() As String
            Get
                Return ResourceManager.GetString("ErrorDuringProjectLoad", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorFieldType() As String
            Get
                Return ResourceManager.GetString("ErrorFieldType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorInvalidProjectFile() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidProjectFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorModuleBeforeOtherModule() As String
            Get
                Return ResourceManager.GetString("ErrorModuleBeforeOtherModule", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorModuleMissing() As String
            Get
                Return ResourceManager.GetString("ErrorModuleMissing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOLPathNotAvailable() As String
            Get
                Return ResourceManager.GetString("ErrorOLPathNotAvailable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOLPathNotWritable() As String
            Get
                Return ResourceManager.GetString("ErrorOLPathNotWritable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorProjectChanged() As String
            Get
                Return ResourceManager.GetString("ErrorProjectChanged", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorProjectFileNotExistingForExport() As String
            Get
                Return ResourceManager.GetString("ErrorProjectFileNotExistingForExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorProjectFileNotExistingForExport_NotSynchronized() As String
            Get
                Return ResourceManager.GetString("ErrorProjectFileNotExistingForExport_NotSynchronized", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorProjectNotTrainedForClassificationOnlineLearning() As String
            Get
                Return ResourceManager.GetString("ErrorProjectNotTrainedForClassificationOnlineLearning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuExtendedSynchonizationSettings() As String
            Get
                Return ResourceManager.GetString("MenuExtendedSynchonizationSettings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningCorrectionFieldsInProject_NoCorrectionInQueue() As String
            Get
                Return ResourceManager.GetString("WarningCorrectionFieldsInProject_NoCorrectionInQueue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningFieldTypeProperties() As String
            Get
                Return ResourceManager.GetString("WarningFieldTypeProperties", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningKBModuleInQueueButOLNotActive() As String
            Get
                Return ResourceManager.GetString("WarningKBModuleInQueueButOLNotActive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningModuleForOnlineLearningNotInQueue() As String
            Get
                Return ResourceManager.GetString("WarningModuleForOnlineLearningNotInQueue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningNoCorrectionFieldsInProject() As String
            Get
                Return ResourceManager.GetString("WarningNoCorrectionFieldsInProject", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningNoVerificationFieldsInProject() As String
            Get
                Return ResourceManager.GetString("WarningNoVerificationFieldsInProject", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningVerificationFieldsInProject_NoVerificationInQueue() As String
            Get
                Return ResourceManager.GetString("WarningVerificationFieldsInProject_NoVerificationInQueue", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
