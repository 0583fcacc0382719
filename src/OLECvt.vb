''' <summary>
''' Turns a .NET image into the OLE picture (IPictureDisp) the tree grid's cells take.
''' </summary>
Friend Class OLECvt
    Inherits System.Windows.Forms.AxHost

    Private Sub New()
        MyBase.New("")
    End Sub

    Public Shared Function ToOLE_IPictureDisp(ByVal image As Image) As Object
        Try
            Return GetIPictureDispFromPicture(image)
        Catch ex As NotImplementedException
            ' No COM on this platform (Mono): the tree grid takes the image itself.
            Return image
        End Try
    End Function

End Class
