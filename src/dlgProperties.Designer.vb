Partial Class dlgProperties
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblProject As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtProjectFile As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblBatchClassName As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtBatchClassName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtProjectDescription As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblDescription As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkCopyProject As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkAllowBatchEditing As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkAllowDelete As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkAllowAdd As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkAllowCopy As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkAllowAutoFoldering As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox3 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents rb2ndServerAlways As System.Windows.Forms.RadioButton
    Friend WithEvents rb1stServerDoExtraction As System.Windows.Forms.RadioButton
    Friend WithEvents cbRepeatFolderingIn2ndServer As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkAllowScripting As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents UltraGroupBox4 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkDRAllowScripting As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents UltraGroupBox6 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkVerAllowScripting As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDRAllowDelete As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox5 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraCheckEditor1 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraCheckEditor2 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDRAllowCopyPaste As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDRAllowAnnotations As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraToolTipManager1 As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents chkAllowAnnotations As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkVerAllowAnnotations As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkImportPDF As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSendReportingData As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkPopulateUnmappedFields As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkIndexFields As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkExposeUniqueId As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDREnableDocSorting As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDeleteEmptyBatchOnClose As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkImportbarcodes As Infragistics.Win.UltraWinEditors.UltraCheckEditor

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgProperties))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Folgende Stapel-Operationen werden zugelassen: Verschieben (Ausschneiden und Einfügen) " &
        "von Seiten, Dokumenten, Ordnern; Teilen, Zusammenfassen, Erzeugen von Dokumenten " &
        "und Ordnern.", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.Default)
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton()
        Me.lblProject = New Infragistics.Win.Misc.UltraLabel()
        Me.txtProjectFile = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtProjectDescription = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblDescription = New Infragistics.Win.Misc.UltraLabel()
        Me.lblBatchClassName = New Infragistics.Win.Misc.UltraLabel()
        Me.txtBatchClassName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.chkCopyProject = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.chkAllowBatchEditing = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.chkImportbarcodes = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkDeleteEmptyBatchOnClose = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkExposeUniqueId = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkIndexFields = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkSendReportingData = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.chkAllowAnnotations = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkAllowAutoFoldering = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkAllowCopy = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkAllowAdd = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkAllowScripting = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkAllowDelete = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox3 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.chkImportPDF = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbRepeatFolderingIn2ndServer = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.rb2ndServerAlways = New System.Windows.Forms.RadioButton()
        Me.rb1stServerDoExtraction = New System.Windows.Forms.RadioButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.UltraGroupBox4 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.chkDREnableDocSorting = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkDRAllowAnnotations = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkDRAllowCopyPaste = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkDRAllowScripting = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkDRAllowDelete = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.UltraGroupBox6 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.chkVerAllowAnnotations = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chkVerAllowScripting = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraGroupBox5 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraCheckEditor1 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraCheckEditor2 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        CType(Me.txtProjectFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProjectDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBatchClassName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCopyProject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowBatchEditing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.chkImportbarcodes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDeleteEmptyBatchOnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkExposeUniqueId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkIndexFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSendReportingData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        CType(Me.chkAllowAnnotations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowAutoFoldering, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowScripting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        CType(Me.chkImportPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbRepeatFolderingIn2ndServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox4.SuspendLayout()
        CType(Me.chkDREnableDocSorting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDRAllowAnnotations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDRAllowCopyPaste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDRAllowScripting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDRAllowDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox6.SuspendLayout()
        CType(Me.chkVerAllowAnnotations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkVerAllowScripting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox5.SuspendLayout()
        CType(Me.UltraCheckEditor1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraCheckEditor2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ForceApplyResources = ""
        Me.btnHelp.Appearance = Appearance1
        Me.btnHelp.Name = "btnHelp"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        '
        'lblProject
        '
        resources.ApplyResources(Me.lblProject, "lblProject")
        Me.lblProject.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblProject.Name = "lblProject"
        '
        'txtProjectFile
        '
        resources.ApplyResources(Me.txtProjectFile, "txtProjectFile")
        Me.txtProjectFile.Name = "txtProjectFile"
        Me.txtProjectFile.ReadOnly = True
        '
        'txtProjectDescription
        '
        resources.ApplyResources(Me.txtProjectDescription, "txtProjectDescription")
        Me.txtProjectDescription.Name = "txtProjectDescription"
        Me.txtProjectDescription.ReadOnly = True
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblDescription.Name = "lblDescription"
        '
        'lblBatchClassName
        '
        resources.ApplyResources(Me.lblBatchClassName, "lblBatchClassName")
        Me.lblBatchClassName.Name = "lblBatchClassName"
        '
        'txtBatchClassName
        '
        resources.ApplyResources(Me.txtBatchClassName, "txtBatchClassName")
        Me.txtBatchClassName.Name = "txtBatchClassName"
        Me.txtBatchClassName.ReadOnly = True
        '
        'chkCopyProject
        '
        resources.ApplyResources(Me.chkCopyProject, "chkCopyProject")
        Me.chkCopyProject.BackColor = System.Drawing.Color.Transparent
        Me.chkCopyProject.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkCopyProject.Checked = True
        Me.chkCopyProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyProject.Name = "chkCopyProject"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'chkAllowBatchEditing
        '
        resources.ApplyResources(Me.chkAllowBatchEditing, "chkAllowBatchEditing")
        Me.chkAllowBatchEditing.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowBatchEditing.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowBatchEditing.Name = "chkAllowBatchEditing"
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager1.SetUltraToolTip(Me.chkAllowBatchEditing, UltraToolTipInfo1)
        '
        'UltraGroupBox1
        '
        resources.ApplyResources(Me.UltraGroupBox1, "UltraGroupBox1")
        Me.UltraGroupBox1.Controls.Add(Me.chkImportbarcodes)
        Me.UltraGroupBox1.Controls.Add(Me.chkDeleteEmptyBatchOnClose)
        Me.UltraGroupBox1.Controls.Add(Me.txtProjectDescription)
        Me.UltraGroupBox1.Controls.Add(Me.chkExposeUniqueId)
        Me.UltraGroupBox1.Controls.Add(Me.chkIndexFields)
        Me.UltraGroupBox1.Controls.Add(Me.chkSendReportingData)
        Me.UltraGroupBox1.Controls.Add(Me.chkCopyProject)
        Me.UltraGroupBox1.Controls.Add(Me.lblProject)
        Me.UltraGroupBox1.Controls.Add(Me.txtProjectFile)
        Me.UltraGroupBox1.Controls.Add(Me.lblDescription)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkImportbarcodes
        '
        resources.ApplyResources(Me.chkImportbarcodes, "chkImportbarcodes")
        Me.chkImportbarcodes.BackColor = System.Drawing.Color.Transparent
        Me.chkImportbarcodes.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkImportbarcodes.Checked = True
        Me.chkImportbarcodes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkImportbarcodes.Name = "chkImportbarcodes"
        '
        'chkDeleteEmptyBatchOnClose
        '
        resources.ApplyResources(Me.chkDeleteEmptyBatchOnClose, "chkDeleteEmptyBatchOnClose")
        Me.chkDeleteEmptyBatchOnClose.BackColor = System.Drawing.Color.Transparent
        Me.chkDeleteEmptyBatchOnClose.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDeleteEmptyBatchOnClose.Checked = True
        Me.chkDeleteEmptyBatchOnClose.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeleteEmptyBatchOnClose.Name = "chkDeleteEmptyBatchOnClose"
        '
        'chkExposeUniqueId
        '
        resources.ApplyResources(Me.chkExposeUniqueId, "chkExposeUniqueId")
        Me.chkExposeUniqueId.BackColor = System.Drawing.Color.Transparent
        Me.chkExposeUniqueId.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkExposeUniqueId.Name = "chkExposeUniqueId"
        '
        'chkIndexFields
        '
        resources.ApplyResources(Me.chkIndexFields, "chkIndexFields")
        Me.chkIndexFields.BackColor = System.Drawing.Color.Transparent
        Me.chkIndexFields.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkIndexFields.Checked = True
        Me.chkIndexFields.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIndexFields.Name = "chkIndexFields"
        '
        'chkSendReportingData
        '
        resources.ApplyResources(Me.chkSendReportingData, "chkSendReportingData")
        Me.chkSendReportingData.BackColor = System.Drawing.Color.Transparent
        Me.chkSendReportingData.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkSendReportingData.Checked = True
        Me.chkSendReportingData.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendReportingData.Name = "chkSendReportingData"
        '
        'UltraGroupBox2
        '
        resources.ApplyResources(Me.UltraGroupBox2, "UltraGroupBox2")
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowAnnotations)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowAutoFoldering)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowCopy)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowAdd)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowScripting)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowDelete)
        Me.UltraGroupBox2.Controls.Add(Me.chkAllowBatchEditing)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkAllowAnnotations
        '
        resources.ApplyResources(Me.chkAllowAnnotations, "chkAllowAnnotations")
        Me.chkAllowAnnotations.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowAnnotations.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowAnnotations.Name = "chkAllowAnnotations"
        '
        'chkAllowAutoFoldering
        '
        resources.ApplyResources(Me.chkAllowAutoFoldering, "chkAllowAutoFoldering")
        Me.chkAllowAutoFoldering.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowAutoFoldering.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowAutoFoldering.Name = "chkAllowAutoFoldering"
        '
        'chkAllowCopy
        '
        resources.ApplyResources(Me.chkAllowCopy, "chkAllowCopy")
        Me.chkAllowCopy.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowCopy.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowCopy.Name = "chkAllowCopy"
        '
        'chkAllowAdd
        '
        resources.ApplyResources(Me.chkAllowAdd, "chkAllowAdd")
        Me.chkAllowAdd.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowAdd.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowAdd.Name = "chkAllowAdd"
        '
        'chkAllowScripting
        '
        resources.ApplyResources(Me.chkAllowScripting, "chkAllowScripting")
        Me.chkAllowScripting.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowScripting.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowScripting.Name = "chkAllowScripting"
        '
        'chkAllowDelete
        '
        resources.ApplyResources(Me.chkAllowDelete, "chkAllowDelete")
        Me.chkAllowDelete.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowDelete.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAllowDelete.Name = "chkAllowDelete"
        '
        'UltraGroupBox3
        '
        resources.ApplyResources(Me.UltraGroupBox3, "UltraGroupBox3")
        Me.UltraGroupBox3.Controls.Add(Me.chkImportPDF)
        Me.UltraGroupBox3.Controls.Add(Me.cbRepeatFolderingIn2ndServer)
        Me.UltraGroupBox3.Controls.Add(Me.rb2ndServerAlways)
        Me.UltraGroupBox3.Controls.Add(Me.rb1stServerDoExtraction)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.UltraGroupBox3.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkImportPDF
        '
        resources.ApplyResources(Me.chkImportPDF, "chkImportPDF")
        Me.chkImportPDF.BackColor = System.Drawing.Color.Transparent
        Me.chkImportPDF.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkImportPDF.Checked = True
        Me.chkImportPDF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkImportPDF.Name = "chkImportPDF"
        '
        'cbRepeatFolderingIn2ndServer
        '
        resources.ApplyResources(Me.cbRepeatFolderingIn2ndServer, "cbRepeatFolderingIn2ndServer")
        Me.cbRepeatFolderingIn2ndServer.BackColor = System.Drawing.Color.Transparent
        Me.cbRepeatFolderingIn2ndServer.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbRepeatFolderingIn2ndServer.Name = "cbRepeatFolderingIn2ndServer"
        '
        'rb2ndServerAlways
        '
        resources.ApplyResources(Me.rb2ndServerAlways, "rb2ndServerAlways")
        Me.rb2ndServerAlways.BackColor = System.Drawing.SystemColors.Window
        Me.rb2ndServerAlways.Name = "rb2ndServerAlways"
        Me.rb2ndServerAlways.UseVisualStyleBackColor = False
        '
        'rb1stServerDoExtraction
        '
        resources.ApplyResources(Me.rb1stServerDoExtraction, "rb1stServerDoExtraction")
        Me.rb1stServerDoExtraction.BackColor = System.Drawing.SystemColors.Window
        Me.rb1stServerDoExtraction.Checked = True
        Me.rb1stServerDoExtraction.Name = "rb1stServerDoExtraction"
        Me.rb1stServerDoExtraction.TabStop = True
        Me.rb1stServerDoExtraction.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.UltraGroupBox1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = "Label1"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.UltraGroupBox3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Controls.Add(Me.UltraGroupBox4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'UltraGroupBox4
        '
        resources.ApplyResources(Me.UltraGroupBox4, "UltraGroupBox4")
        Me.UltraGroupBox4.Controls.Add(Me.chkDREnableDocSorting)
        Me.UltraGroupBox4.Controls.Add(Me.chkDRAllowAnnotations)
        Me.UltraGroupBox4.Controls.Add(Me.chkDRAllowCopyPaste)
        Me.UltraGroupBox4.Controls.Add(Me.chkDRAllowScripting)
        Me.UltraGroupBox4.Controls.Add(Me.chkDRAllowDelete)
        Me.UltraGroupBox4.Name = "UltraGroupBox4"
        Me.UltraGroupBox4.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkDREnableDocSorting
        '
        resources.ApplyResources(Me.chkDREnableDocSorting, "chkDREnableDocSorting")
        Me.chkDREnableDocSorting.BackColor = System.Drawing.Color.Transparent
        Me.chkDREnableDocSorting.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDREnableDocSorting.Name = "chkDREnableDocSorting"
        '
        'chkDRAllowAnnotations
        '
        resources.ApplyResources(Me.chkDRAllowAnnotations, "chkDRAllowAnnotations")
        Me.chkDRAllowAnnotations.BackColor = System.Drawing.Color.Transparent
        Me.chkDRAllowAnnotations.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDRAllowAnnotations.Name = "chkDRAllowAnnotations"
        '
        'chkDRAllowCopyPaste
        '
        resources.ApplyResources(Me.chkDRAllowCopyPaste, "chkDRAllowCopyPaste")
        Me.chkDRAllowCopyPaste.BackColor = System.Drawing.Color.Transparent
        Me.chkDRAllowCopyPaste.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDRAllowCopyPaste.Name = "chkDRAllowCopyPaste"
        '
        'chkDRAllowScripting
        '
        resources.ApplyResources(Me.chkDRAllowScripting, "chkDRAllowScripting")
        Me.chkDRAllowScripting.BackColor = System.Drawing.Color.Transparent
        Me.chkDRAllowScripting.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDRAllowScripting.Name = "chkDRAllowScripting"
        '
        'chkDRAllowDelete
        '
        resources.ApplyResources(Me.chkDRAllowDelete, "chkDRAllowDelete")
        Me.chkDRAllowDelete.BackColor = System.Drawing.Color.Transparent
        Me.chkDRAllowDelete.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDRAllowDelete.Name = "chkDRAllowDelete"
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Controls.Add(Me.UltraGroupBox2)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.UltraGroupBox6)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'UltraGroupBox6
        '
        resources.ApplyResources(Me.UltraGroupBox6, "UltraGroupBox6")
        Me.UltraGroupBox6.Controls.Add(Me.chkVerAllowAnnotations)
        Me.UltraGroupBox6.Controls.Add(Me.chkVerAllowScripting)
        Me.UltraGroupBox6.Name = "UltraGroupBox6"
        Me.UltraGroupBox6.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkVerAllowAnnotations
        '
        resources.ApplyResources(Me.chkVerAllowAnnotations, "chkVerAllowAnnotations")
        Me.chkVerAllowAnnotations.BackColor = System.Drawing.Color.Transparent
        Me.chkVerAllowAnnotations.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkVerAllowAnnotations.Name = "chkVerAllowAnnotations"
        '
        'chkVerAllowScripting
        '
        resources.ApplyResources(Me.chkVerAllowScripting, "chkVerAllowScripting")
        Me.chkVerAllowScripting.BackColor = System.Drawing.Color.Transparent
        Me.chkVerAllowScripting.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkVerAllowScripting.Name = "chkVerAllowScripting"
        '
        'UltraGroupBox5
        '
        resources.ApplyResources(Me.UltraGroupBox5, "UltraGroupBox5")
        Me.UltraGroupBox5.Controls.Add(Me.UltraCheckEditor1)
        Me.UltraGroupBox5.Controls.Add(Me.UltraCheckEditor2)
        Me.UltraGroupBox5.Name = "UltraGroupBox5"
        Me.UltraGroupBox5.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraCheckEditor1
        '
        resources.ApplyResources(Me.UltraCheckEditor1, "UltraCheckEditor1")
        Me.UltraCheckEditor1.BackColor = System.Drawing.Color.Transparent
        Me.UltraCheckEditor1.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraCheckEditor1.Name = "UltraCheckEditor1"
        '
        'UltraCheckEditor2
        '
        resources.ApplyResources(Me.UltraCheckEditor2, "UltraCheckEditor2")
        Me.UltraCheckEditor2.BackColor = System.Drawing.Color.Transparent
        Me.UltraCheckEditor2.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraCheckEditor2.Name = "UltraCheckEditor2"
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.AutoPopDelay = 10000
        Me.UltraToolTipManager1.ContainingControl = Me
        '
        'dlgProperties
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblBatchClassName)
        Me.Controls.Add(Me.txtBatchClassName)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgProperties"
        Me.ShowInTaskbar = False
        CType(Me.txtProjectFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProjectDescription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBatchClassName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCopyProject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowBatchEditing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.chkImportbarcodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDeleteEmptyBatchOnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkExposeUniqueId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkIndexFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSendReportingData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        CType(Me.chkAllowAnnotations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowAutoFoldering, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowAdd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowScripting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        CType(Me.chkImportPDF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbRepeatFolderingIn2ndServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox4.ResumeLayout(False)
        CType(Me.chkDREnableDocSorting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDRAllowAnnotations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDRAllowCopyPaste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDRAllowScripting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDRAllowDelete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox6.ResumeLayout(False)
        CType(Me.chkVerAllowAnnotations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkVerAllowScripting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox5.ResumeLayout(False)
        CType(Me.UltraCheckEditor1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraCheckEditor2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
