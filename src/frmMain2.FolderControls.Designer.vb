Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnFieldToFolderField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnNewFolderField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Tree_FCStructure_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblFolderStructure As System.Windows.Forms.Label
    Friend WithEvents btnCreateNewFolder As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnNewFolderAndAssign As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAllNewFolderAndAssign As Infragistics.Win.Misc.UltraButton
    Friend WithEvents picNewFolderClass As System.Windows.Forms.PictureBox
    Friend WithEvents picBatch As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
