Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")>  _
    Friend Class clsACBatchClass_lng
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.clsACBatchClass_lng", GetType(clsACBatchClass_lng).Assembly)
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
        
        Friend Shared ReadOnly Property ACFolderNotMapped() As String
            Get
                Return ResourceManager.GetString("ACFolderNotMapped", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EnableFoldering() As String
            Get
                Return ResourceManager.GetString("EnableFoldering", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProjectFolderNotMapped() As String
            Get
                Return ResourceManager.GetString("ProjectFolderNotMapped", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnSupportedCharsInColumnName() As String
            Get
                Return ResourceManager.GetString("UnSupportedCharsInColumnName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnSupportedCharsInDCName() As String
            Get
                Return ResourceManager.GetString("UnSupportedCharsInDCName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnSupportedCharsInFCName() As String
            Get
                Return ResourceManager.GetString("UnSupportedCharsInFCName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnSupportedCharsInFTName() As String
            Get
                Return ResourceManager.GetString("UnSupportedCharsInFTName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnSupportedCharsInIFName() As String
            Get
                Return ResourceManager.GetString("UnSupportedCharsInIFName", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
