Imports Infragistics.Win.UltraWinTree 'TREEE
Imports Infragistics.Win.UltraWinStatusBar 'STATUSBAR
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.Misc

Imports SyncTool.frmMain2    'TREE
Imports System.Runtime.CompilerServices
Imports Infragistics.Win.UltraWinProgressBar  'PROGRESS BARis

Partial Public Class frmMain2
    Inherits Form

#Region " Windows Form Designer generated code "

#End Region
End Class
