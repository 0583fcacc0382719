' Host stand-in: the administration program's window, doing the host's part and no more. It creates
' the setup class of each module in the active batch class's queue by its ProgId, sets Application
' with that module's ID, and sends the plug-ins the host's events from its Batch Class menu.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Kofax.Capture.AdminModule.InteropServices

Public Class MainForm
    Inherits Form

    Private ReadOnly _app As New HostApplication()
    Private ReadOnly _setups As New List(Of Tuple(Of String, Object))
    Private ReadOnly _releaseData As New AscentRelease.ReleaseSetupData()
    Private ReadOnly _plugIns As Assembly
    Private ReadOnly _tree As New TreeView With {.Dock = DockStyle.Fill}
    Private ReadOnly _storage As New ListView With {.Dock = DockStyle.Right, .Width = 420, .View = View.Details, .FullRowSelect = True}
    Private ReadOnly _batchMenu As New ToolStripMenuItem("&Batch Class")

    Public Sub New(dataFile As String)
        Dim modules = AdminData.Load(dataFile, _app)
        Text = Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.AppTitle
        Size = New Size(900, 600)
        KeyPreview = True
        _storage.Columns.Add("Custom storage string", 200)
        _storage.Columns.Add("Value", 200)
        Dim menu As New MenuStrip
        menu.Items.Add(_batchMenu)
        Controls.AddRange({_tree, _storage, menu})
        MainMenuStrip = menu

        ' Setup classes are looked up only among the types of SyncTool.dll beside the executable,
        ' not through COM registration as the comment on CreateByProgId describes. A module whose
        ' ProgId matches no type there makes Single throw, and so does a ProgId that two types
        ' share.
        _plugIns = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SyncTool.dll"))
        For Each q As IQueue In _app.ActiveBatchClass.AssignedQueues
            For Each m In modules.Where(Function(x) x.Queue = q.Name)
                Dim setup = CreateByProgId(m.ProgId)
                setup.Application = _app.ForModule(m.ID)
                _setups.Add(Tuple.Create(m.ID, setup))
            Next
        Next
        For Each entry In _app.Menus
            Dim owner = _setups.First(Function(s) s.Item1 = entry.ModuleID).Item2
            Dim caption = entry.Text
            _batchMenu.DropDownItems.Add(caption, Nothing, Sub() Send(owner, 15, caption))
        Next
        _batchMenu.DropDownItems.Add(New ToolStripSeparator)
        _batchMenu.DropDownItems.Add("&Publish", Nothing, Sub() Publish())
        _batchMenu.DropDownItems.Add("&Export...", Nothing, Sub() ExportBatchClass())
        _batchMenu.DropDownItems.Add("&Import...", Nothing, Sub() ImportBatchClass())
        _batchMenu.DropDownItems.Add("Export &connector setup...", Nothing, Sub() SetupExportConnector())
        _batchMenu.DropDownItems.Add(New ToolStripMenuItem("&Refresh", Nothing, Sub() ShowBatchClass()) With {.ShortcutKeyDisplayString = "F5"})
        AddHandler KeyDown, Sub(sender, e) If e.KeyCode = Keys.F5 Then ShowBatchClass()
        ShowBatchClass()
    End Sub

    ''' <summary>Creates the plug-in class whose ProgId, or full name where it has none, fits, as the COM registry would.</summary>
    Private Function CreateByProgId(progId As String) As Object
        Return Activator.CreateInstance(_plugIns.GetTypes().Single(Function(t) If(t.GetCustomAttribute(Of ProgIdAttribute)()?.Value, t.FullName) = progId))
    End Function

    Private Function Send(setup As Object, eventNumber As Integer, argument As Object) As Integer
        Dim cancel As Integer = 0
        setup.ActionEvent(eventNumber, argument, cancel)
        Return cancel
    End Function

    ''' <summary>The messages a plug-in put in the collection, without the leading count item.</summary>
    Private Function SendForMessages(eventNumber As Integer) As List(Of String)
        Dim messages As New List(Of String)
        For Each s In _setups
            Dim collection As Object = New Kofax.Collection.KfxCollection()
            Send(s.Item2, eventNumber, collection)
            messages.AddRange(DirectCast(collection, Kofax.Collection.KfxCollection).OfType(Of String)())
        Next
        Return messages
    End Function

    Private Sub Publish()
        Dim warnings = SendForMessages(1000)
        Dim errors = SendForMessages(1001)
        errors.AddRange(SendForMessages(1001))
        For Each s In _setups
            Send(s.Item2, 7, Nothing)
        Next
        MessageBox.Show(Me, "Warnings:" & vbCrLf & String.Join(vbCrLf, warnings) & vbCrLf & vbCrLf & "Errors:" & vbCrLf & String.Join(vbCrLf, errors) &
                        vbCrLf & vbCrLf & If(errors.Count = 0, "The batch class was published.", "The batch class was not published."), "Publish")
        ShowBatchClass()
    End Sub

    Private Function AskFolder(title As String) As String
        Dim folder = Interaction.InputBox("Folder:", title, Path.Combine(Path.GetTempPath(), "BatchClassExport"))
        Return If(folder = "", Nothing, Directory.CreateDirectory(folder).FullName)
    End Function

    ''' <summary>Writes the batch class into the folder, then lets every plug-in add its part (1017).</summary>
    Private Sub ExportBatchClass()
        Dim folder = AskFolder("Export")
        If folder Is Nothing Then Return
        Dim batchClass = DirectCast(_app.ActiveBatchClass, HostBatchClass)
        AdminData.WriteBatchClass(batchClass).Save(Path.Combine(folder, "BatchClass.xml"))
        For Each s In _setups
            If Send(s.Item2, 1017, New ExportEventArgs(batchClass, folder)) <> 0 Then
                MessageBox.Show(Me, s.Item1 & " refused the export.", "Export")
                Return
            End If
        Next
        MessageBox.Show(Me, "The batch class was exported to " & folder & ".", "Export")
    End Sub

    ''' <summary>Reads a batch class from the folder, makes it active, then lets every plug-in import its part (1016).</summary>
    Private Sub ImportBatchClass()
        Dim folder = AskFolder("Import")
        If folder Is Nothing Then Return
        Dim batchClass = AdminData.ReadBatchClass(XDocument.Load(Path.Combine(folder, "BatchClass.xml")).Root, _app)
        _app.ActiveBatchClass = batchClass
        For Each s In _setups
            Send(s.Item2, 1016, New ImportEventArgs(batchClass, folder))
        Next
        ShowBatchClass()
    End Sub

    Private Sub SetupExportConnector()
        Dim setup = CreateByProgId("SyncTool.ReleaseSetup")
        setup.SetupData = _releaseData
        setup.OpenScript()
        Dim result = setup.RunUI()
        setup.CloseScript()
        ' the statistics UI's part: it asks the server setup for the active batch class's project
        Dim projectPath = Kofax.Capture.Statistic.Release.Ui.ProjectPathHandler.RequestPath()
        MessageBox.Show(Me, "Result: " & result.ToString() & vbCrLf & "Project: " & projectPath & vbCrLf & String.Join(vbCrLf, _releaseData.CustomProperties.Select(Function(p) p.Key & " = " & p.Value)), "Export connector setup")
    End Sub

    Private Sub ShowBatchClass()
        Dim batchClass = DirectCast(_app.ActiveBatchClass, HostBatchClass)
        _tree.BeginUpdate()
        _tree.Nodes.Clear()
        Dim root = _tree.Nodes.Add(batchClass.Name)
        For Each d As IDocumentClass In batchClass.DocumentClasses
            Dim node = root.Nodes.Add("Document class: " & d.Name)
            For Each f As IFormType In d.FormTypes
                node.Nodes.Add("Form type: " & f.Name)
            Next
            For Each f As IIndexField In d.IndexFields
                node.Nodes.Add(If(f.TableDefinition Is Nothing, "Index field: ", "Table " & DirectCast(f.TableDefinition, IHostNamed).Name & ", column: ") & f.Name)
            Next
        Next
        For Each d As IFolderClass In batchClass.FolderClasses
            Dim node = root.Nodes.Add("Folder class: " & d.Name)
            For Each f As IIndexField In d.IndexFields
                node.Nodes.Add("Index field: " & f.Name)
            Next
        Next
        For Each f As IBatchField In batchClass.BatchFields
            root.Nodes.Add("Batch field: " & f.Name)
        Next
        root.Nodes.Add("Queue: " & String.Join(", ", batchClass.AssignedQueues.Cast(Of IQueue)().Select(Function(q) q.Name)))
        _tree.ExpandAll()
        _tree.EndUpdate()
        _storage.Items.Clear()
        For Each c In batchClass.CustomStorage.OrderBy(Function(x) x.Key)
            _storage.Items.Add(New ListViewItem({c.Key, c.Value}))
        Next
    End Sub

End Class

Public Module Program
    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.Run(New MainForm(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Administration.xml"))))
    End Sub
End Module
