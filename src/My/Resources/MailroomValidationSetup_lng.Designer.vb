Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class MailroomValidationSetup_lng
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.MailroomValidationSetup_lng", GetType(MailroomValidationSetup_lng).Assembly)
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
        
        Friend Shared ReadOnly Property ErrorFirstInstanceMustBeAddedToQueue() As String
            Get
                Return ResourceManager.GetString("ErrorFirstInstanceMustBeAddedToQueue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorNoIntegrationModuleDefined() As String
            Get
                Return ResourceManager.GetString("ErrorNoIntegrationModuleDefined", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorNoProjectLoaded() As String
            Get
                Return ResourceManager.GetString("ErrorNoProjectLoaded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorNumberOfInstancesDoNotFit() As String
            Get
                Return ResourceManager.GetString("ErrorNumberOfInstancesDoNotFit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorValidationModulesMustBeInTheRightOrder() As String
            Get
                Return ResourceManager.GetString("ErrorValidationModulesMustBeInTheRightOrder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningClassNotMappedButVisible() As String
            Get
                Return ResourceManager.GetString("WarningClassNotMappedButVisible", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningExternalExtractionDefinedMoreClasses() As String
            Get
                Return ResourceManager.GetString("WarningExternalExtractionDefinedMoreClasses", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningExternalExtractionDefinedOneClass() As String
            Get
                Return ResourceManager.GetString("WarningExternalExtractionDefinedOneClass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WarningModuleQueue() As String
            Get
                Return ResourceManager.GetString("WarningModuleQueue", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
