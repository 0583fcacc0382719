Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
    Friend Class frmSetup_lng

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.frmSetup_lng", GetType(frmSetup_lng).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property cannot_find_project() As String
            Get
                Return ResourceManager.GetString("cannot find project", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property cannot_load_project() As String
            Get
                Return ResourceManager.GetString("cannot load project", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DirectoryDoesNotExist() As String
            Get
                Return ResourceManager.GetString("DirectoryDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyConnectionString() As String
            Get
                Return ResourceManager.GetString("EmptyConnectionString", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyPath() As String
            Get
                Return ResourceManager.GetString("EmptyPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property loading_project() As String
            Get
                Return ResourceManager.GetString("loading project", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property project_loaded() As String
            Get
                Return ResourceManager.GetString("project loaded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property server_module_not_referenced() As String
            Get
                Return ResourceManager.GetString("server module not referenced", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property sync_but_cannot_find_project() As String
            Get
                Return ResourceManager.GetString("sync but cannot find project", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updateWarning3dot5() As String
            Get
                Return ResourceManager.GetString("updateWarning3dot5", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
