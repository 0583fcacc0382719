' Progress window whose status labels and bar are set by callers, with each update calling Refresh
' so the form repaints at once.
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class frmProgress
    Inherits System.Windows.Forms.Form

    Public Sub UpdateStatus(ByVal msg As String, ByVal Current As Integer, ByVal max As Integer)
        lblStatus.Text = msg
        ' Maximum is set before Value because Value must stay within Minimum to Maximum or the bar
        ' throws; for example, 7 of 10 works even if the old maximum was 5.
        prbMain.Maximum = max
        prbMain.Value = Current
        Me.Refresh()
    End Sub

    Public Sub Init(ByVal sProductName As String, ByVal sModulename As String)
        ' The label's own text is the format string, so a second call has no placeholders left to
        ' fill.
        lblInitialize.Text = String.Format(lblInitialize.Text, sProductName, sModulename)
    End Sub


    Public Sub UpdateMainStatus(ByVal msg As String)
        lblMainStatus.Text = msg
        Me.Refresh()
    End Sub

    Private Sub frmProgress_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Refresh()
    End Sub

    Private Sub frmProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Refresh()
    End Sub
End Class
