Partial Class frmProgress
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents prbMain As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblMainStatus As System.Windows.Forms.Label
    Friend WithEvents lblInitialize As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProgress))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblMainStatus = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.prbMain = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblInitialize = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
        Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
        Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
        Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblMainStatus)
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.prbMain)
        Me.Panel1.Controls.Add(Me.lblInitialize)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
        Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
        Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.TabIndex = CType(resources.GetObject("Panel1.TabIndex"), Integer)
        Me.Panel1.Text = resources.GetString("Panel1.Text")
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'lblMainStatus
        '
        Me.lblMainStatus.AccessibleDescription = resources.GetString("lblMainStatus.AccessibleDescription")
        Me.lblMainStatus.AccessibleName = resources.GetString("lblMainStatus.AccessibleName")
        Me.lblMainStatus.Anchor = CType(resources.GetObject("lblMainStatus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblMainStatus.AutoSize = CType(resources.GetObject("lblMainStatus.AutoSize"), Boolean)
        Me.lblMainStatus.Dock = CType(resources.GetObject("lblMainStatus.Dock"), System.Windows.Forms.DockStyle)
        Me.lblMainStatus.Enabled = CType(resources.GetObject("lblMainStatus.Enabled"), Boolean)
        Me.lblMainStatus.Font = CType(resources.GetObject("lblMainStatus.Font"), System.Drawing.Font)
        Me.lblMainStatus.Image = CType(resources.GetObject("lblMainStatus.Image"), System.Drawing.Image)
        Me.lblMainStatus.ImageAlign = CType(resources.GetObject("lblMainStatus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblMainStatus.ImageIndex = CType(resources.GetObject("lblMainStatus.ImageIndex"), Integer)
        Me.lblMainStatus.ImeMode = CType(resources.GetObject("lblMainStatus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblMainStatus.Location = CType(resources.GetObject("lblMainStatus.Location"), System.Drawing.Point)
        Me.lblMainStatus.Name = "lblMainStatus"
        Me.lblMainStatus.RightToLeft = CType(resources.GetObject("lblMainStatus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblMainStatus.Size = CType(resources.GetObject("lblMainStatus.Size"), System.Drawing.Size)
        Me.lblMainStatus.TabIndex = CType(resources.GetObject("lblMainStatus.TabIndex"), Integer)
        Me.lblMainStatus.Text = resources.GetString("lblMainStatus.Text")
        Me.lblMainStatus.TextAlign = CType(resources.GetObject("lblMainStatus.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblMainStatus.Visible = CType(resources.GetObject("lblMainStatus.Visible"), Boolean)
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleDescription = resources.GetString("lblStatus.AccessibleDescription")
        Me.lblStatus.AccessibleName = resources.GetString("lblStatus.AccessibleName")
        Me.lblStatus.Anchor = CType(resources.GetObject("lblStatus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = CType(resources.GetObject("lblStatus.AutoSize"), Boolean)
        Me.lblStatus.Dock = CType(resources.GetObject("lblStatus.Dock"), System.Windows.Forms.DockStyle)
        Me.lblStatus.Enabled = CType(resources.GetObject("lblStatus.Enabled"), Boolean)
        Me.lblStatus.Font = CType(resources.GetObject("lblStatus.Font"), System.Drawing.Font)
        Me.lblStatus.Image = CType(resources.GetObject("lblStatus.Image"), System.Drawing.Image)
        Me.lblStatus.ImageAlign = CType(resources.GetObject("lblStatus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblStatus.ImageIndex = CType(resources.GetObject("lblStatus.ImageIndex"), Integer)
        Me.lblStatus.ImeMode = CType(resources.GetObject("lblStatus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblStatus.Location = CType(resources.GetObject("lblStatus.Location"), System.Drawing.Point)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = CType(resources.GetObject("lblStatus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblStatus.Size = CType(resources.GetObject("lblStatus.Size"), System.Drawing.Size)
        Me.lblStatus.TabIndex = CType(resources.GetObject("lblStatus.TabIndex"), Integer)
        Me.lblStatus.Text = resources.GetString("lblStatus.Text")
        Me.lblStatus.TextAlign = CType(resources.GetObject("lblStatus.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblStatus.Visible = CType(resources.GetObject("lblStatus.Visible"), Boolean)
        '
        'prbMain
        '
        Me.prbMain.AccessibleDescription = resources.GetString("prbMain.AccessibleDescription")
        Me.prbMain.AccessibleName = resources.GetString("prbMain.AccessibleName")
        Me.prbMain.Anchor = CType(resources.GetObject("prbMain.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.prbMain.BackgroundImage = CType(resources.GetObject("prbMain.BackgroundImage"), System.Drawing.Image)
        Me.prbMain.Dock = CType(resources.GetObject("prbMain.Dock"), System.Windows.Forms.DockStyle)
        Me.prbMain.Enabled = CType(resources.GetObject("prbMain.Enabled"), Boolean)
        Me.prbMain.Font = CType(resources.GetObject("prbMain.Font"), System.Drawing.Font)
        Me.prbMain.ImeMode = CType(resources.GetObject("prbMain.ImeMode"), System.Windows.Forms.ImeMode)
        Me.prbMain.Location = CType(resources.GetObject("prbMain.Location"), System.Drawing.Point)
        Me.prbMain.Name = "prbMain"
        Me.prbMain.RightToLeft = CType(resources.GetObject("prbMain.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.prbMain.Size = CType(resources.GetObject("prbMain.Size"), System.Drawing.Size)
        Me.prbMain.TabIndex = CType(resources.GetObject("prbMain.TabIndex"), Integer)
        Me.prbMain.Text = resources.GetString("prbMain.Text")
        Me.prbMain.Visible = CType(resources.GetObject("prbMain.Visible"), Boolean)
        '
        'lblInitialize
        '
        Me.lblInitialize.AccessibleDescription = resources.GetString("lblInitialize.AccessibleDescription")
        Me.lblInitialize.AccessibleName = resources.GetString("lblInitialize.AccessibleName")
        Me.lblInitialize.Anchor = CType(resources.GetObject("lblInitialize.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblInitialize.AutoSize = CType(resources.GetObject("lblInitialize.AutoSize"), Boolean)
        Me.lblInitialize.Dock = CType(resources.GetObject("lblInitialize.Dock"), System.Windows.Forms.DockStyle)
        Me.lblInitialize.Enabled = CType(resources.GetObject("lblInitialize.Enabled"), Boolean)
        Me.lblInitialize.Font = CType(resources.GetObject("lblInitialize.Font"), System.Drawing.Font)
        Me.lblInitialize.Image = CType(resources.GetObject("lblInitialize.Image"), System.Drawing.Image)
        Me.lblInitialize.ImageAlign = CType(resources.GetObject("lblInitialize.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblInitialize.ImageIndex = CType(resources.GetObject("lblInitialize.ImageIndex"), Integer)
        Me.lblInitialize.ImeMode = CType(resources.GetObject("lblInitialize.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblInitialize.Location = CType(resources.GetObject("lblInitialize.Location"), System.Drawing.Point)
        Me.lblInitialize.Name = "lblInitialize"
        Me.lblInitialize.RightToLeft = CType(resources.GetObject("lblInitialize.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblInitialize.Size = CType(resources.GetObject("lblInitialize.Size"), System.Drawing.Size)
        Me.lblInitialize.TabIndex = CType(resources.GetObject("lblInitialize.TabIndex"), Integer)
        Me.lblInitialize.Text = resources.GetString("lblInitialize.Text")
        Me.lblInitialize.TextAlign = CType(resources.GetObject("lblInitialize.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblInitialize.Visible = CType(resources.GetObject("lblInitialize.Visible"), Boolean)
        '
        'frmProgress
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmProgress"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
