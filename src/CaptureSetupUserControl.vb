' An abstract WinForms user control that takes the admin application object through its
' Application setter, sends unhandled UI-thread exceptions to a CustomExceptionHandler, copies
' string arguments into a KfxCollection, and caches one BatchMappingSetup for later callers. That
' setup stays cached until ClearBatchMappingSetup disposes it.
Imports System.Reflection

Imports Kofax.Shared
Imports Kofax.Capture.AdminModule.InteropServices

Public MustInherit Class CaptureSetupUserControl
    Inherits UserControl
    Private _eh As CustomExceptionHandler
    Private _publishBatchMappingSetup As BatchMappingSetup
    Friend PublishErrorsGet As Boolean = False
    Friend AdminApplication As AdminApplication

    Sub New()
        MyBase.New()
        _eh = New CustomExceptionHandler()
        ' Each constructed control adds its own handler, so with several instances alive each
        ' exception reaches several handlers.
        AddHandler System.Windows.Forms.Application.ThreadException, _
                               New System.Threading.ThreadExceptionEventHandler(AddressOf _eh.OnThreadException)
        PublishErrorsGet = False
    End Sub

    Overridable Sub ActionEvent(ByVal eventNumber As Integer, ByRef argument As Object, ByRef cancel As Integer)
        Select Case eventNumber
            Case 29
                ' avoid leaked object references
                Dim adminAppObjectWrapper = New Kofax.Capture.AdminModule.ApiObjectWrapper(Of Kofax.Capture.AdminModule.InteropServices.AdminApplication)(AdminApplication)
                adminAppObjectWrapper.Dispose()
        End Select
    End Sub

    Overridable WriteOnly Property Application() As AdminApplication
        Set(ByVal Value As AdminApplication)
            Try
                ' A culture setup failure is swallowed so the admin application is still stored.
                Try
                    'Initialize Kofax Culture with current culture fetched from registry
                    Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                Catch ex As Exception
                End Try

                AdminApplication = Value
                PublishErrorsGet = False

            Catch ex As Exception
                dlgErrorMessage.ShowErrorEx(ex, "", "")
            End Try
        End Set
    End Property

    Friend Sub AddPublishArgs(ByVal vArgs As List(Of String), ByRef argument As Object)
        If vArgs IsNot Nothing AndAlso vArgs.Count > 0 Then
            Dim col As Kofax.Collection.KfxCollection = TryCast(argument, Kofax.Collection.KfxCollection)
            If col IsNot Nothing Then
                ' A leading 0 goes in before the arguments; for vArgs {"a","b"} the collection
                ' gets 0, "a", "b". A null or empty list, or an argument that is not a
                ' KfxCollection, leaves the argument unchanged.
                col.Add(0, Missing.Value)
                For i As Integer = 0 To vArgs.Count - 1
                    col.Add(vArgs(i), Missing.Value)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' ensure a common instance of BatchMappingSetup as it contains detected Capture modules needed for multiple methods such as publishing and quick start preparaton
    ''' </summary>
    Friend Function GetBatchMappingSetup(batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass) As BatchMappingSetup
        ' batchClass is used only when nothing is cached, so later calls return the first instance
        ' even if they pass a different batch class.
        If _publishBatchMappingSetup Is Nothing Then
            _publishBatchMappingSetup = New BatchMappingSetup(batchClass)
        End If
        Return _publishBatchMappingSetup
    End Function

    ''' <summary>
    ''' clear the common BatchMappingSetup instance when not needed anymore
    ''' </summary>
    Friend Sub ClearBatchMappingSetup()
        If _publishBatchMappingSetup IsNot Nothing Then
            _publishBatchMappingSetup.Dispose()
            _publishBatchMappingSetup = Nothing
            ' Forces a collection and waits for pending finalizers before returning.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

End Class
