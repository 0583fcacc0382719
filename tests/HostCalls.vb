Imports System.Runtime.InteropServices
Imports Kofax.Capture.AdminModule.InteropServices

''' <summary>The host's side of the calls: plug-ins created by ProgId and sent events.</summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module HostCalls

    ''' <summary>Creates the plug-in class whose ProgId, or full name where it has none, fits, as the COM registry would.</summary>
    Function CreateByProgId(progId As String) As Object
        Return Activator.CreateInstance(GetType(SyncTool.CaptureSetupUserControl).Assembly.GetTypes().Single(
            Function(t) If(CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)?.Value, t.FullName) = progId))
    End Function

    ''' <summary>A new empty folder under the temporary folder.</summary>
    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "synctool-tests", Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>Points the host's server at a fresh folder.</summary>
    Sub NewServer()
        Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath = NewFolder()
    End Sub

    ''' <summary>A copy of the sample project in a new folder; returns the project file.</summary>
    Function CopySampleProject() As String
        Dim file = Path.Combine(NewFolder(), "Sample.fpr")
        System.IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.fpr"), file)
        Return file
    End Function

    ''' <summary>An application for the module with one batch class whose queue holds the given modules.</summary>
    Function NewApplication(moduleId As String, ParamArray queues As String()) As HostApplication
        Dim app As New HostApplication(moduleId)
        Dim batchClass = app.CreateBatchClass("Invoices")
        For Each queue In queues
            batchClass.AddQueue(queue)
        Next
        app.ActiveBatchClass = batchClass
        Return app
    End Function

    ''' <summary>Sends the event with a fresh collection and returns what came back in it.</summary>
    Function Send(setup As Object, eventNumber As Integer) As List(Of Object)
        Dim argument As Object = New Kofax.Collection.KfxCollection()
        setup.ActionEvent(eventNumber, argument, 0)
        Return DirectCast(argument, Kofax.Collection.KfxCollection).Cast(Of Object)().ToList()
    End Function

    ''' <summary>Sends the event with the argument, as a menu click (15) does.</summary>
    Sub Send(setup As Object, eventNumber As Integer, argument As Object)
        setup.ActionEvent(eventNumber, argument, 0)
    End Sub

End Module
