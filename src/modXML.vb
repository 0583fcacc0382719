''' <summary>
''' Encoding of the values kept in custom storage strings: UTF-7 written as ASCII text, so that
''' any character survives storage that keeps only ASCII. The two functions are inverse.
''' </summary>
Friend Module modXML

    Public Function DoUTF7Encoding(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        Return System.Text.Encoding.ASCII.GetString(System.Text.Encoding.UTF7.GetBytes(text))
    End Function

    Public Function DoUTF7Decoding(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        Return System.Text.Encoding.UTF7.GetString(System.Text.Encoding.ASCII.GetBytes(text))
    End Function

End Module
