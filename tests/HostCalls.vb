Imports System.Runtime.InteropServices
Imports Kofax.Capture.AdminModule.InteropServices

''' <summary>The host's side of the calls: plug-ins created by ProgId and sent events.</summary>
Friend Module HostCalls

    ''' <summary>Creates the plug-in class whose ProgId attribute fits, as the COM registry would.</summary>
    Function CreateByProgId(progId As String) As Object
        Dim type = GetType(SyncTool.CaptureSetupUserControl).Assembly.GetTypes().Single(
            Function(t) t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute)().Any(Function(a) a.Value = progId))
        Return Activator.CreateInstance(type)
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

End Module
