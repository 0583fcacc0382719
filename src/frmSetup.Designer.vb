<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents rbCfiResult As System.Windows.Forms.RadioButton
    Friend WithEvents rbIfValue As System.Windows.Forms.RadioButton
    Friend WithEvents cbIndexField As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents statusbar As System.Windows.Forms.StatusBar
    Friend WithEvents panelStatrelease As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.rbCfiResult = New System.Windows.Forms.RadioButton()
        Me.rbIfValue = New System.Windows.Forms.RadioButton()
        Me.cbIndexField = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudDays = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.panelStatrelease = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbAccess = New System.Windows.Forms.RadioButton()
        Me.rbSQL = New System.Windows.Forms.RadioButton()
        Me.pnSQL = New System.Windows.Forms.Panel()
        Me.cmBuild = New System.Windows.Forms.Button()
        Me.tbSQLConnStr = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.statusbar = New System.Windows.Forms.StatusBar()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pnAccess = New System.Windows.Forms.Panel()
        Me.tbDBFile = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBrowseStatsDBDir = New System.Windows.Forms.Button()
        CType(Me.nudDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.panelStatrelease.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnSQL.SuspendLayout()
        Me.pnAccess.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'rbCfiResult
        '
        Me.rbCfiResult.Checked = True
        resources.ApplyResources(Me.rbCfiResult, "rbCfiResult")
        Me.rbCfiResult.Name = "rbCfiResult"
        Me.rbCfiResult.TabStop = True
        '
        'rbIfValue
        '
        resources.ApplyResources(Me.rbIfValue, "rbIfValue")
        Me.rbIfValue.Name = "rbIfValue"
        '
        'cbIndexField
        '
        Me.cbIndexField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbIndexField, "cbIndexField")
        Me.cbIndexField.Name = "cbIndexField"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'nudDays
        '
        resources.ApplyResources(Me.nudDays, "nudDays")
        Me.nudDays.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.nudDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDays.Name = "nudDays"
        Me.nudDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.nudDays)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbIfValue)
        Me.GroupBox1.Controls.Add(Me.cbIndexField)
        Me.GroupBox1.Controls.Add(Me.rbCfiResult)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'panelStatrelease
        '
        Me.panelStatrelease.Controls.Add(Me.GroupBox3)
        Me.panelStatrelease.Controls.Add(Me.GroupBox1)
        Me.panelStatrelease.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.panelStatrelease, "panelStatrelease")
        Me.panelStatrelease.Name = "panelStatrelease"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pnAccess)
        Me.GroupBox2.Controls.Add(Me.pnSQL)
        Me.GroupBox2.Controls.Add(Me.rbAccess)
        Me.GroupBox2.Controls.Add(Me.rbSQL)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'rbAccess
        '
        resources.ApplyResources(Me.rbAccess, "rbAccess")
        Me.rbAccess.Name = "rbAccess"
        Me.rbAccess.UseVisualStyleBackColor = True
        '
        'rbSQL
        '
        resources.ApplyResources(Me.rbSQL, "rbSQL")
        Me.rbSQL.Checked = True
        Me.rbSQL.Name = "rbSQL"
        Me.rbSQL.TabStop = True
        Me.rbSQL.UseVisualStyleBackColor = True
        '
        'pnSQL
        '
        Me.pnSQL.Controls.Add(Me.cmBuild)
        Me.pnSQL.Controls.Add(Me.tbSQLConnStr)
        Me.pnSQL.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.pnSQL, "pnSQL")
        Me.pnSQL.Name = "pnSQL"
        '
        'cmBuild
        '
        resources.ApplyResources(Me.cmBuild, "cmBuild")
        Me.cmBuild.Name = "cmBuild"
        Me.cmBuild.UseVisualStyleBackColor = True
        '
        'tbSQLConnStr
        '
        resources.ApplyResources(Me.tbSQLConnStr, "tbSQLConnStr")
        Me.tbSQLConnStr.Name = "tbSQLConnStr"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'statusbar
        '
        resources.ApplyResources(Me.statusbar, "statusbar")
        Me.statusbar.Name = "statusbar"
        Me.statusbar.SizingGrip = False
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'pnAccess
        '
        Me.pnAccess.Controls.Add(Me.tbDBFile)
        Me.pnAccess.Controls.Add(Me.Label1)
        Me.pnAccess.Controls.Add(Me.btnBrowseStatsDBDir)
        resources.ApplyResources(Me.pnAccess, "pnAccess")
        Me.pnAccess.Name = "pnAccess"
        '
        'tbDBFile
        '
        resources.ApplyResources(Me.tbDBFile, "tbDBFile")
        Me.tbDBFile.Name = "tbDBFile"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnBrowseStatsDBDir
        '
        resources.ApplyResources(Me.btnBrowseStatsDBDir, "btnBrowseStatsDBDir")
        Me.btnBrowseStatsDBDir.Name = "btnBrowseStatsDBDir"
        '
        'frmSetup
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.panelStatrelease)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.statusbar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.ShowInTaskbar = False
        CType(Me.nudDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.panelStatrelease.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnSQL.ResumeLayout(False)
        Me.pnSQL.PerformLayout()
        Me.pnAccess.ResumeLayout(False)
        Me.pnAccess.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnSQL As System.Windows.Forms.Panel
    Friend WithEvents cmBuild As System.Windows.Forms.Button
    Friend WithEvents tbSQLConnStr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbAccess As System.Windows.Forms.RadioButton
    Friend WithEvents rbSQL As System.Windows.Forms.RadioButton
    Friend WithEvents pnAccess As System.Windows.Forms.Panel
    Friend WithEvents tbDBFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseStatsDBDir As System.Windows.Forms.Button
End Class
