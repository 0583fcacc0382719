''' <summary>
''' Argument and Cancel are ByRef, so the handler may alter or cancel the event.
''' </summary>
Public Interface IMailroomValidationSetup

#Region " Methods "
    Sub ActionEvent(ByVal EventNumber As Integer, ByRef Argument As Object, ByRef Cancel As Integer)
#End Region

End Interface
