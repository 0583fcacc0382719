''' <summary>
''' Same ActionEvent contract as the other setups, with an additional untyped Application property.
''' </summary>
Public Interface IMailroomVerificationSetup

#Region " Methods "
    Sub ActionEvent(ByVal EventNumber As Integer, ByRef Argument As Object, ByRef Cancel As Integer)

    Property Application() As Object

#End Region

End Interface
