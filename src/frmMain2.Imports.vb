Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.Misc

Imports SyncTool.frmMain2
Imports System.Runtime.CompilerServices
Imports Infragistics.Win.UltraWinProgressBar

Partial Public Class frmMain2
    Inherits Form

#Region " Windows Form Designer generated code "

#End Region
End Class
