''' <summary>
''' Argument and Cancel are ByRef, so implementations can change both for the caller.
''' </summary>
Public Interface AxMailroomAdm
    Sub ActionEvent(ByVal EventNumber As Integer, ByRef Argument As Object, ByRef Cancel As Integer)
    Property Application() As Object


End Interface
