' Stand-in for the shared helper libraries the plug-ins call (Kofax.Shared, Kofax.Transformation.Shared,
' Kofax.Capture.Modules, Kofax.Mailroom.Statistic, Kofax.Capture.Statistic.Release.Ui): small working
' replacements written from their callers in src/. Settings live in this machine's registry (Mono's).
Imports Microsoft.Win32

Namespace Kofax.Shared

    ''' <summary>Sets the thread's UI culture from the "Language" value under HKCU\key and restores it.</summary>
    Public NotInheritable Class Culture
        Private Shared ReadOnly _saved As New Stack(Of Globalization.CultureInfo)

        Public Shared Sub InitializeCulture(registryKey As String)
            _saved.Push(Threading.Thread.CurrentThread.CurrentUICulture)
            Try
                Using key = Registry.CurrentUser.OpenSubKey(registryKey)
                    Dim name = If(key Is Nothing, Nothing, TryCast(key.GetValue("Language"), String))
                    If Not String.IsNullOrEmpty(name) Then Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(name)
                End Using
            Catch ex As Exception
                ' an unreadable or unknown language keeps the current culture
            End Try
        End Sub

        Public Shared Sub UninitializeCulture()
            If _saved.Count > 0 Then Threading.Thread.CurrentThread.CurrentUICulture = _saved.Pop()
        End Sub
    End Class

    ''' <summary>An error dialog: the message, the extra information and the details of the exception.</summary>
    Public Class dlgErrorMessage
        Inherits Form

        Private ReadOnly _text As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}

        Public Sub New()
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.Add(_text)
            Controls.Add(ok)
            AcceptButton = ok
            Size = New Size(520, 320)
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Public Function ShowError(ex As Exception, source As String, info As String) As DialogResult
            Text = If(String.IsNullOrEmpty(source), "Error", source)
            _text.Text = ex.Message & vbCrLf & info & vbCrLf & vbCrLf & ex.ToString()
            Return ShowDialog()
        End Function

        Public Shared Function ShowErrorEx(ex As Exception, title As String, info As String) As DialogResult
            Using dlg As New dlgErrorMessage
                Return dlg.ShowError(ex, title, info)
            End Using
        End Function
    End Class

    ''' <summary>A sorted list whose missing-key error names the key.</summary>
    Public Class DiagnosticSortedList(Of TKey, TValue)
        Inherits SortedList(Of TKey, TValue)

        Default Public Shadows Property Item(key As TKey) As TValue
            Get
                Dim value As TValue
                If Not TryGetValue(key, value) Then Throw New KeyNotFoundException("Key not found: " & key.ToString())
                Return value
            End Get
            Set(value As TValue)
                MyBase.Item(key) = value
            End Set
        End Property
    End Class

    Public NotInheritable Class BoolConverter
        Public Shared Function Convert(value As String) As Boolean
            Return value = "1"
        End Function

        Public Shared Function ConvertBack(value As Boolean) As String
            Return If(value, "1", "0")
        End Function
    End Class

    Public NotInheritable Class InputDialog
        Public Shared Function InputBox(prompt As String, title As String, defaultText As String) As String
            Return Interaction.InputBox(prompt, title, defaultText)
        End Function
    End Class

    Public Module WindowFunctions
        ''' <summary>True when the form's bounds meet a screen's working area.</summary>
        Public Function IsWindowVisible(form As Form) As Boolean
            Return Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(form.Bounds))
        End Function

        ''' <summary>
        ''' Applies per-language accelerator keys from the registry. The stand-in has no language
        ''' tables, so the designer's shortcuts stay.
        ''' </summary>
        Public Sub DefineAcceleratorKeys(toolbarsManager As Object, languagesRegistryKey As String)
        End Sub
    End Module

    Public Module modHelp
        ''' <summary>Shows the topic under the help root read from HKCU\registryPath\valueName.</summary>
        Public Sub ShowWebHelp(contextId As Integer, moduleName As String, registryPath As String, valueName As String, title As String)
            Dim root = TryCast(Registry.GetValue("HKEY_CURRENT_USER\" & registryPath, valueName, Nothing), String)
            If String.IsNullOrEmpty(root) Then
                MessageBox.Show("No help is installed.", title)
                Return
            End If
            OpenTopic(root, moduleName, contextId, title)
        End Sub

        ''' <summary>Opens root/moduleName/default.htm at the topic; shows the address when nothing opens it.</summary>
        Friend Sub OpenTopic(root As String, moduleName As String, contextId As Integer, title As String)
            Dim address = root.TrimEnd("/"c, "\"c) & "/" & moduleName & "/default.htm#context=" & contextId
            Try
                Process.Start(address)
            Catch ex As Exception
                MessageBox.Show(address & vbCrLf & ex.Message, title)
            End Try
        End Sub
    End Module

End Namespace

Namespace Kofax.Transformation.Shared

    ''' <summary>Opens a module's help topic under the configured help path or the hosted default.</summary>
    Public Class Help
        Private ReadOnly _module As String
        Private ReadOnly _defaultRoot As String
        Private ReadOnly _helpPath As Func(Of String)

        Public Sub New(moduleShortcutName As String, defaultRootHostedHelp As String, helpPath As Func(Of String))
            _module = moduleShortcutName
            _defaultRoot = defaultRootHostedHelp
            _helpPath = helpPath
        End Sub

        Public Sub Show(contextId As Integer)
            Dim root = _helpPath()
            If String.IsNullOrEmpty(root) Then root = _defaultRoot
            Global.Kofax.Shared.modHelp.OpenTopic(root, _module, contextId, _module)
        End Sub
    End Class

End Namespace

Namespace Kofax.Transformation.Shared.Registry

    ''' <summary>Reads and writes string values under HKEY_CURRENT_USER.</summary>
    Public Class RegistryAccessor
        Public Shared ReadOnly Property Instance As New RegistryAccessor

        Public Function GetValue(keyPath As String, valueName As String, defaultValue As String) As String
            Dim value = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & keyPath, valueName, Nothing)
            Return If(value Is Nothing, defaultValue, value.ToString())
        End Function

        Public Sub SetValue(keyPath As String, valueName As String, value As String)
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & keyPath, valueName, value)
        End Sub
    End Class

End Namespace

Namespace Kofax.Capture.Modules

    ''' <summary>Resolves assemblies that are not found elsewhere from the folder of this stand-in's assembly.</summary>
    Public Class ModulesAssemblyResolver
        Public Sub New()
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf Resolve
        End Sub

        Private Function Resolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
            Dim file = Path.Combine(Path.GetDirectoryName(GetType(ModulesAssemblyResolver).Assembly.Location), New Reflection.AssemblyName(args.Name).Name & ".dll")
            Return If(System.IO.File.Exists(file), Reflection.Assembly.LoadFrom(file), Nothing)
        End Function
    End Class

End Namespace

Namespace Kofax.Mailroom.Statistic

    ''' <summary>Edits an SQL Server connection string field by field.</summary>
    Public Class dlgSqlConStr
        Inherits Form

        Private ReadOnly _builder As New Data.SqlClient.SqlConnectionStringBuilder
        Private ReadOnly _grid As New PropertyGrid With {.Dock = DockStyle.Fill}

        Public Sub New()
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({cancel, ok})
            Controls.Add(_grid)
            Controls.Add(buttons)
            AcceptButton = ok
            CancelButton = cancel
            Text = "Connection string"
            Size = New Size(420, 480)
            _grid.SelectedObject = _builder
        End Sub

        ''' <summary>The connection string; setting an unparsable one throws.</summary>
        Public Property ConnectionString As String
            Get
                Return _builder.ConnectionString
            End Get
            Set(value As String)
                _builder.ConnectionString = value
                _grid.Refresh()
            End Set
        End Property
    End Class

End Namespace

Namespace Kofax.Capture.Statistic.Release.Ui

    Public Delegate Sub ProjectPathEventHandler(ByRef path As String)

    ''' <summary>Lets the statistics export UI ask the administration plug-in for the active batch class's project.</summary>
    Public NotInheritable Class ProjectPathHandler
        Public Shared Event GetProjectPathForActiveBatchClass As ProjectPathEventHandler

        ''' <summary>Asks each subscriber for the path; the last one that answers wins, "" when none does.</summary>
        Public Shared Function RequestPath() As String
            Dim result As String = ""
            If GetProjectPathForActiveBatchClassEvent Is Nothing Then Return result
            For Each handler As ProjectPathEventHandler In GetProjectPathForActiveBatchClassEvent.GetInvocationList()
                Try
                    Dim path As String = ""
                    handler(path)
                    result = path
                Catch ex As Exception
                    ' a subscriber without an answer
                End Try
            Next
            Return result
        End Function
    End Class

End Namespace
