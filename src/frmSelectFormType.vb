' Modal dialog that lists semicolon-separated form type names and returns the one the user picks,
' or an empty string. Start fills the list and stores the help object before showing the dialog,
' so the help button and F1 depend on Start being used.
Imports System.Windows.Forms
Imports Kofax.Capture.Modules
Imports Kofax.Capture.Backend
Imports Kofax.Cascade.Data
Imports Kofax.Cascade.Utilities.Print
Imports VB = Microsoft.VisualBasic
Imports Kofax.Mailroom.NewSamples
Imports Kofax.Mailroom.Common
Imports Kofax.Capture.AdminModule
Imports Kofax.Transformation.Shared


<System.Runtime.InteropServices.ComVisible(False)> _
Public Class frmSelectFormType
    Inherits System.Windows.Forms.Form

    Private _help As Kofax.Transformation.Shared.Help
    ''' <summary>
    ''' Set when an item is double-clicked; Me.Close leaves the result as not OK, so Start checks
    ''' this flag too.
    ''' </summary>
    Private _dblClicked As Boolean = False

    Private Const CONTEXT_ID As Integer = 2

    Public Sub New()
        MyBase.new()
        InitializeComponent()
    End Sub

    Public Function Start(ByVal FTs As String, ByVal help As Kofax.Transformation.Shared.Help) As String
        Dim s, formTypeText As String

        _help = help

        Me.lstFormTypes.Items.Clear()
        ' For example "A;B" gives two items, while an empty string gives one empty item.
        For Each formTypeText In VB.Split(FTs, ";")
            Me.lstFormTypes.Items.Add(formTypeText)
        Next
        If Me.ShowDialog() = DialogResult.OK Or _dblClicked Then
            ' With no selection, SelectedItem is Nothing and CStr turns it into "".
            s = CStr(Me.lstFormTypes.SelectedItem)
        Else
            s = ""
        End If

        Start = s
    End Function

    Private Sub lstFormTypes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormTypes.DoubleClick
        _dblClicked = True
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        InternalShowHelp()
    End Sub

    Private Sub InternalShowHelp()
        _help.Show(CONTEXT_ID)
    End Sub

    Private Sub frmSelectFormType_KeyDown(
        ByVal sender As Object, _
        ByVal e As KeyEventArgs) _
        Handles MyBase.KeyDown

        If (e.KeyCode = Keys.F1) Then
            InternalShowHelp()
        End If
    End Sub

End Class
