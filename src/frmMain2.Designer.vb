Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain2))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenu")
        Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("File")
        Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Edit")
        Dim PopupMenuTool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help")
        Dim UltraToolbar2 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadProject")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddDocumentClass")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddFormType")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim PopupMenuTool4 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("File")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadProject")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Properties")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Exit")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Exit")
        Dim PopupMenuTool5 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Edit")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddFormType")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddDocumentClass")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Rename")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("UnassignFormType")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AssignSelectedClasses")
        Dim PopupMenuTool6 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Index")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("About")
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("About")
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ExpandAll")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddDocumentClass")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadProject")
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Rename")
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Index")
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddFormType")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("UnassignFormType")
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Properties")
        Dim PopupMenuTool7 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmCscClass")
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("UnassignFormType")
        Dim PopupMenuTool8 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmCscProject")
        Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ExpandAll")
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Properties")
        Dim PopupMenuTool9 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmACBatchClass")
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddDocumentClass")
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddFormType")
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Rename")
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AssignSelectedClasses")
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel_AssignClasses = New System.Windows.Forms.Panel
        Me.picInvalid = New System.Windows.Forms.PictureBox
        Me.Tree_Classes_Panel = New System.Windows.Forms.Panel
        Me.Tree_Classes = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblClasses = New System.Windows.Forms.Label
        Me.btnCreateDocClass = New Infragistics.Win.Misc.UltraButton
        Me.btnCreateFormType = New Infragistics.Win.Misc.UltraButton
        Me.btnAssignClasses = New Infragistics.Win.Misc.UltraButton
        Me.Tree_DocClasses_Panel = New System.Windows.Forms.Panel
        Me.picTableIndexField = New System.Windows.Forms.PictureBox
        Me.picTableColumnIndexField = New System.Windows.Forms.PictureBox
        Me.picTableIndexColumnNew = New System.Windows.Forms.PictureBox
        Me.picTableColumn = New System.Windows.Forms.PictureBox
        Me.picTableDefNew = New System.Windows.Forms.PictureBox
        Me.picTable = New System.Windows.Forms.PictureBox
        Me.Tree_DocClasses = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.picField = New System.Windows.Forms.PictureBox
        Me.picDocClass = New System.Windows.Forms.PictureBox
        Me.picNeededField = New System.Windows.Forms.PictureBox
        Me.picNewDocClass = New System.Windows.Forms.PictureBox
        Me.lblDocClasses = New System.Windows.Forms.Label
        Me.labelSystemColor = New System.Windows.Forms.Label
        Me.picNewFormType = New System.Windows.Forms.PictureBox
        Me.picFormType = New System.Windows.Forms.PictureBox
        Me.picIndexFieldNew = New System.Windows.Forms.PictureBox
        Me.picIndexField = New System.Windows.Forms.PictureBox
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel_AssignFields = New System.Windows.Forms.Panel
        Me.btnAllFieldsToIndexFieldsAllClasses = New Infragistics.Win.Misc.UltraButton
        Me.Tree_fields_Panel = New System.Windows.Forms.Panel
        Me.Tree_Fields = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblFields = New System.Windows.Forms.Label
        Me.Tree_DC_Panel = New System.Windows.Forms.Panel
        Me.Tree_DC = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblDC = New System.Windows.Forms.Label
        Me.btnAllFieldsToIndexFields = New Infragistics.Win.Misc.UltraButton
        Me.btnFieldToIndexField = New Infragistics.Win.Misc.UltraButton
        Me.btnNewIndexField = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.picBatch = New System.Windows.Forms.PictureBox
        Me.picNewFolderClass = New System.Windows.Forms.PictureBox
        Me.picFolderClass = New System.Windows.Forms.PictureBox
        Me.Tree_FCStructure_Panel = New System.Windows.Forms.Panel
        Me.Tree_FCStructure = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblFolderStructure = New System.Windows.Forms.Label
        Me.btnCreateNewFolder = New Infragistics.Win.Misc.UltraButton
        Me.btnNewFolderAndAssign = New Infragistics.Win.Misc.UltraButton
        Me.btnAllNewFolderAndAssign = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel_AssignFolderFields = New System.Windows.Forms.Panel
        Me.picUncheckedDeactivated = New System.Windows.Forms.PictureBox
        Me.Tree_FC_Panel = New System.Windows.Forms.Panel
        Me.Tree_FC = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblFolderClasses = New System.Windows.Forms.Label
        Me.picUnchecked = New System.Windows.Forms.PictureBox
        Me.btnAllFieldsToFolderFields = New Infragistics.Win.Misc.UltraButton
        Me.picChecked = New System.Windows.Forms.PictureBox
        Me.btnFieldToFolderField = New Infragistics.Win.Misc.UltraButton
        Me.btnNewFolderField = New Infragistics.Win.Misc.UltraButton
        Me.Tree_FolderFields_Panel = New System.Windows.Forms.Panel
        Me.Tree_FolderFields = New Kofax.Memphis.TreeGrid.AxMpsTreeGrid
        Me.lblFolderFields = New System.Windows.Forms.Label
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel_Synchronize = New System.Windows.Forms.Panel
        Me.btnSynch = New Infragistics.Win.Misc.UltraButton
        Me.picSpecialField = New System.Windows.Forms.PictureBox
        Me.lblSynchStat = New System.Windows.Forms.Label
        Me.prgSynch = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblMsgSynch = New System.Windows.Forms.Label
        Me.picArrows0 = New System.Windows.Forms.PictureBox
        Me._frmMain2_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.utmMain = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._frmMain2_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMain2_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMain2_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraStatusBar2 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.OpenFileDlg = New System.Windows.Forms.OpenFileDialog
        Me.lblStep1 = New System.Windows.Forms.Label
        Me.lblStep2 = New System.Windows.Forms.Label
        Me.lblStep3 = New System.Windows.Forms.Label
        Me.btnNext = New Infragistics.Win.Misc.UltraButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnPrevious = New Infragistics.Win.Misc.UltraButton
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.lblStep5 = New System.Windows.Forms.Label
        Me.lblStep4 = New System.Windows.Forms.Label
        Me.lblStep3a = New System.Windows.Forms.Label
        Me.picNo = New System.Windows.Forms.PictureBox
        Me.picYes = New System.Windows.Forms.PictureBox
        Me.picProj = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        Me.Panel_AssignClasses.SuspendLayout()
        CType(Me.picInvalid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_Classes_Panel.SuspendLayout()
        CType(Me.Tree_Classes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_DocClasses_Panel.SuspendLayout()
        CType(Me.picTableIndexField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTableColumnIndexField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTableIndexColumnNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTableColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTableDefNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tree_DocClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDocClass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNeededField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNewDocClass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNewFormType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIndexFieldNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIndexField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.Panel_AssignFields.SuspendLayout()
        Me.Tree_fields_Panel.SuspendLayout()
        CType(Me.Tree_Fields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_DC_Panel.SuspendLayout()
        CType(Me.Tree_DC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNewFolderClass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFolderClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_FCStructure_Panel.SuspendLayout()
        CType(Me.Tree_FCStructure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.Panel_AssignFolderFields.SuspendLayout()
        CType(Me.picUncheckedDeactivated, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_FC_Panel.SuspendLayout()
        CType(Me.Tree_FC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUnchecked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picChecked, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tree_FolderFields_Panel.SuspendLayout()
        CType(Me.Tree_FolderFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.Panel_Synchronize.SuspendLayout()
        CType(Me.picSpecialField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picArrows0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.utmMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraStatusBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        CType(Me.picNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picYes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picProj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Panel_AssignClasses)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'Panel_AssignClasses
        '
        Me.Panel_AssignClasses.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel_AssignClasses.Controls.Add(Me.picInvalid)
        Me.Panel_AssignClasses.Controls.Add(Me.Tree_Classes_Panel)
        Me.Panel_AssignClasses.Controls.Add(Me.btnCreateDocClass)
        Me.Panel_AssignClasses.Controls.Add(Me.btnCreateFormType)
        Me.Panel_AssignClasses.Controls.Add(Me.btnAssignClasses)
        Me.Panel_AssignClasses.Controls.Add(Me.Tree_DocClasses_Panel)
        Me.Panel_AssignClasses.Controls.Add(Me.labelSystemColor)
        Me.Panel_AssignClasses.Controls.Add(Me.picNewFormType)
        Me.Panel_AssignClasses.Controls.Add(Me.picFormType)
        Me.Panel_AssignClasses.Controls.Add(Me.picIndexFieldNew)
        Me.Panel_AssignClasses.Controls.Add(Me.picIndexField)
        resources.ApplyResources(Me.Panel_AssignClasses, "Panel_AssignClasses")
        Me.Panel_AssignClasses.Name = "Panel_AssignClasses"
        '
        'picInvalid
        '
        resources.ApplyResources(Me.picInvalid, "picInvalid")
        Me.picInvalid.Name = "picInvalid"
        Me.picInvalid.TabStop = False
        '
        'Tree_Classes_Panel
        '
        resources.ApplyResources(Me.Tree_Classes_Panel, "Tree_Classes_Panel")
        Me.Tree_Classes_Panel.Controls.Add(Me.Tree_Classes)
        Me.Tree_Classes_Panel.Controls.Add(Me.lblClasses)
        Me.Tree_Classes_Panel.Name = "Tree_Classes_Panel"
        '
        'Tree_Classes
        '
        resources.ApplyResources(Me.Tree_Classes, "Tree_Classes")
        Me.Tree_Classes.Name = "Tree_Classes"
        Me.Tree_Classes.OcxState = CType(resources.GetObject("Tree_Classes.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblClasses
        '
        resources.ApplyResources(Me.lblClasses, "lblClasses")
        Me.lblClasses.ForeColor = System.Drawing.Color.White
        Me.lblClasses.Name = "lblClasses"
        '
        'btnCreateDocClass
        '
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        resources.ApplyResources(Appearance1, "Appearance1")
        resources.ApplyResources(Appearance1.FontData, "Appearance1.FontData")
        Appearance1.ForceApplyResources = "|FontData"
        Me.btnCreateDocClass.Appearance = Appearance1
        resources.ApplyResources(Me.btnCreateDocClass, "btnCreateDocClass")
        Me.btnCreateDocClass.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnCreateDocClass.Name = "btnCreateDocClass"
        Me.ToolTip1.SetToolTip(Me.btnCreateDocClass, resources.GetString("btnCreateDocClass.ToolTip"))
        '
        'btnCreateFormType
        '
        Appearance2.Image = CType(resources.GetObject("Appearance2.Image"), Object)
        resources.ApplyResources(Appearance2, "Appearance2")
        resources.ApplyResources(Appearance2.FontData, "Appearance2.FontData")
        Appearance2.ForceApplyResources = "|FontData"
        Me.btnCreateFormType.Appearance = Appearance2
        resources.ApplyResources(Me.btnCreateFormType, "btnCreateFormType")
        Me.btnCreateFormType.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnCreateFormType.Name = "btnCreateFormType"
        Me.ToolTip1.SetToolTip(Me.btnCreateFormType, resources.GetString("btnCreateFormType.ToolTip"))
        '
        'btnAssignClasses
        '
        Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        resources.ApplyResources(Appearance3, "Appearance3")
        resources.ApplyResources(Appearance3.FontData, "Appearance3.FontData")
        Appearance3.ForceApplyResources = "|FontData"
        Me.btnAssignClasses.Appearance = Appearance3
        resources.ApplyResources(Me.btnAssignClasses, "btnAssignClasses")
        Me.btnAssignClasses.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnAssignClasses.Name = "btnAssignClasses"
        Me.ToolTip1.SetToolTip(Me.btnAssignClasses, resources.GetString("btnAssignClasses.ToolTip"))
        '
        'Tree_DocClasses_Panel
        '
        resources.ApplyResources(Me.Tree_DocClasses_Panel, "Tree_DocClasses_Panel")
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTableIndexField)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTableColumnIndexField)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTableIndexColumnNew)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTableColumn)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTableDefNew)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picTable)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.Tree_DocClasses)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picField)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picDocClass)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picNeededField)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.picNewDocClass)
        Me.Tree_DocClasses_Panel.Controls.Add(Me.lblDocClasses)
        Me.Tree_DocClasses_Panel.Name = "Tree_DocClasses_Panel"
        '
        'picTableIndexField
        '
        resources.ApplyResources(Me.picTableIndexField, "picTableIndexField")
        Me.picTableIndexField.Name = "picTableIndexField"
        Me.picTableIndexField.TabStop = False
        '
        'picTableColumnIndexField
        '
        resources.ApplyResources(Me.picTableColumnIndexField, "picTableColumnIndexField")
        Me.picTableColumnIndexField.Name = "picTableColumnIndexField"
        Me.picTableColumnIndexField.TabStop = False
        '
        'picTableIndexColumnNew
        '
        Me.picTableIndexColumnNew.Image = My.Resources.Resources.TableColIndexFieldsNew
        resources.ApplyResources(Me.picTableIndexColumnNew, "picTableIndexColumnNew")
        Me.picTableIndexColumnNew.Name = "picTableIndexColumnNew"
        Me.picTableIndexColumnNew.TabStop = False
        '
        'picTableColumn
        '
        resources.ApplyResources(Me.picTableColumn, "picTableColumn")
        Me.picTableColumn.Name = "picTableColumn"
        Me.picTableColumn.TabStop = False
        '
        'picTableDefNew
        '
        Me.picTableDefNew.Image = My.Resources.Resources.TableDefNew
        resources.ApplyResources(Me.picTableDefNew, "picTableDefNew")
        Me.picTableDefNew.Name = "picTableDefNew"
        Me.picTableDefNew.TabStop = False
        '
        'picTable
        '
        resources.ApplyResources(Me.picTable, "picTable")
        Me.picTable.Name = "picTable"
        Me.picTable.TabStop = False
        '
        'Tree_DocClasses
        '
        resources.ApplyResources(Me.Tree_DocClasses, "Tree_DocClasses")
        Me.Tree_DocClasses.Name = "Tree_DocClasses"
        Me.Tree_DocClasses.OcxState = CType(resources.GetObject("Tree_DocClasses.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'picField
        '
        resources.ApplyResources(Me.picField, "picField")
        Me.picField.Name = "picField"
        Me.picField.TabStop = False
        '
        'picDocClass
        '
        resources.ApplyResources(Me.picDocClass, "picDocClass")
        Me.picDocClass.Name = "picDocClass"
        Me.picDocClass.TabStop = False
        '
        'picNeededField
        '
        resources.ApplyResources(Me.picNeededField, "picNeededField")
        Me.picNeededField.Name = "picNeededField"
        Me.picNeededField.TabStop = False
        '
        'picNewDocClass
        '
        resources.ApplyResources(Me.picNewDocClass, "picNewDocClass")
        Me.picNewDocClass.Name = "picNewDocClass"
        Me.picNewDocClass.TabStop = False
        '
        'lblDocClasses
        '
        resources.ApplyResources(Me.lblDocClasses, "lblDocClasses")
        Me.lblDocClasses.ForeColor = System.Drawing.Color.White
        Me.lblDocClasses.Name = "lblDocClasses"
        '
        'labelSystemColor
        '
        Me.labelSystemColor.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.labelSystemColor, "labelSystemColor")
        Me.labelSystemColor.Name = "labelSystemColor"
        '
        'picNewFormType
        '
        resources.ApplyResources(Me.picNewFormType, "picNewFormType")
        Me.picNewFormType.Name = "picNewFormType"
        Me.picNewFormType.TabStop = False
        '
        'picFormType
        '
        resources.ApplyResources(Me.picFormType, "picFormType")
        Me.picFormType.Name = "picFormType"
        Me.picFormType.TabStop = False
        '
        'picIndexFieldNew
        '
        resources.ApplyResources(Me.picIndexFieldNew, "picIndexFieldNew")
        Me.picIndexFieldNew.Name = "picIndexFieldNew"
        Me.picIndexFieldNew.TabStop = False
        '
        'picIndexField
        '
        resources.ApplyResources(Me.picIndexField, "picIndexField")
        Me.picIndexField.Name = "picIndexField"
        Me.picIndexField.TabStop = False
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Panel_AssignFields)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'Panel_AssignFields
        '
        Me.Panel_AssignFields.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel_AssignFields.Controls.Add(Me.btnAllFieldsToIndexFieldsAllClasses)
        Me.Panel_AssignFields.Controls.Add(Me.Tree_fields_Panel)
        Me.Panel_AssignFields.Controls.Add(Me.Tree_DC_Panel)
        Me.Panel_AssignFields.Controls.Add(Me.btnAllFieldsToIndexFields)
        Me.Panel_AssignFields.Controls.Add(Me.btnFieldToIndexField)
        Me.Panel_AssignFields.Controls.Add(Me.btnNewIndexField)
        resources.ApplyResources(Me.Panel_AssignFields, "Panel_AssignFields")
        Me.Panel_AssignFields.Name = "Panel_AssignFields"
        '
        'btnAllFieldsToIndexFieldsAllClasses
        '
        Appearance4.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        resources.ApplyResources(Appearance4, "Appearance4")
        resources.ApplyResources(Appearance4.FontData, "Appearance4.FontData")
        Appearance4.ForceApplyResources = "|FontData"
        Me.btnAllFieldsToIndexFieldsAllClasses.Appearance = Appearance4
        Me.btnAllFieldsToIndexFieldsAllClasses.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnAllFieldsToIndexFieldsAllClasses, "btnAllFieldsToIndexFieldsAllClasses")
        Me.btnAllFieldsToIndexFieldsAllClasses.Name = "btnAllFieldsToIndexFieldsAllClasses"
        Me.ToolTip1.SetToolTip(Me.btnAllFieldsToIndexFieldsAllClasses, resources.GetString("btnAllFieldsToIndexFieldsAllClasses.ToolTip"))
        '
        'Tree_fields_Panel
        '
        resources.ApplyResources(Me.Tree_fields_Panel, "Tree_fields_Panel")
        Me.Tree_fields_Panel.Controls.Add(Me.Tree_Fields)
        Me.Tree_fields_Panel.Controls.Add(Me.lblFields)
        Me.Tree_fields_Panel.Name = "Tree_fields_Panel"
        '
        'Tree_Fields
        '
        resources.ApplyResources(Me.Tree_Fields, "Tree_Fields")
        Me.Tree_Fields.Name = "Tree_Fields"
        Me.Tree_Fields.OcxState = CType(resources.GetObject("Tree_Fields.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblFields
        '
        resources.ApplyResources(Me.lblFields, "lblFields")
        Me.lblFields.ForeColor = System.Drawing.Color.White
        Me.lblFields.Name = "lblFields"
        '
        'Tree_DC_Panel
        '
        resources.ApplyResources(Me.Tree_DC_Panel, "Tree_DC_Panel")
        Me.Tree_DC_Panel.Controls.Add(Me.Tree_DC)
        Me.Tree_DC_Panel.Controls.Add(Me.lblDC)
        Me.Tree_DC_Panel.Name = "Tree_DC_Panel"
        '
        'Tree_DC
        '
        resources.ApplyResources(Me.Tree_DC, "Tree_DC")
        Me.Tree_DC.Name = "Tree_DC"
        Me.Tree_DC.OcxState = CType(resources.GetObject("Tree_DC.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblDC
        '
        resources.ApplyResources(Me.lblDC, "lblDC")
        Me.lblDC.ForeColor = System.Drawing.Color.White
        Me.lblDC.Name = "lblDC"
        '
        'btnAllFieldsToIndexFields
        '
        Appearance25.Image = CType(resources.GetObject("Appearance25.Image"), Object)
        resources.ApplyResources(Appearance25, "Appearance25")
        resources.ApplyResources(Appearance25.FontData, "Appearance25.FontData")
        Appearance25.ForceApplyResources = "|FontData"
        Me.btnAllFieldsToIndexFields.Appearance = Appearance25
        Me.btnAllFieldsToIndexFields.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnAllFieldsToIndexFields, "btnAllFieldsToIndexFields")
        Me.btnAllFieldsToIndexFields.Name = "btnAllFieldsToIndexFields"
        Me.ToolTip1.SetToolTip(Me.btnAllFieldsToIndexFields, resources.GetString("btnAllFieldsToIndexFields.ToolTip"))
        '
        'btnFieldToIndexField
        '
        Appearance5.Image = CType(resources.GetObject("Appearance5.Image"), Object)
        resources.ApplyResources(Appearance5, "Appearance5")
        resources.ApplyResources(Appearance5.FontData, "Appearance5.FontData")
        Appearance5.ForceApplyResources = "|FontData"
        Me.btnFieldToIndexField.Appearance = Appearance5
        Me.btnFieldToIndexField.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnFieldToIndexField, "btnFieldToIndexField")
        Me.btnFieldToIndexField.Name = "btnFieldToIndexField"
        Me.ToolTip1.SetToolTip(Me.btnFieldToIndexField, resources.GetString("btnFieldToIndexField.ToolTip"))
        '
        'btnNewIndexField
        '
        Appearance6.Image = CType(resources.GetObject("Appearance6.Image"), Object)
        resources.ApplyResources(Appearance6, "Appearance6")
        resources.ApplyResources(Appearance6.FontData, "Appearance6.FontData")
        Appearance6.ForceApplyResources = "|FontData"
        Me.btnNewIndexField.Appearance = Appearance6
        Me.btnNewIndexField.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnNewIndexField, "btnNewIndexField")
        Me.btnNewIndexField.Name = "btnNewIndexField"
        Me.ToolTip1.SetToolTip(Me.btnNewIndexField, resources.GetString("btnNewIndexField.ToolTip"))
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picBatch)
        Me.Panel1.Controls.Add(Me.picNewFolderClass)
        Me.Panel1.Controls.Add(Me.picFolderClass)
        Me.Panel1.Controls.Add(Me.Tree_FCStructure_Panel)
        Me.Panel1.Controls.Add(Me.btnCreateNewFolder)
        Me.Panel1.Controls.Add(Me.btnNewFolderAndAssign)
        Me.Panel1.Controls.Add(Me.btnAllNewFolderAndAssign)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'picBatch
        '
        resources.ApplyResources(Me.picBatch, "picBatch")
        Me.picBatch.Name = "picBatch"
        Me.picBatch.TabStop = False
        '
        'picNewFolderClass
        '
        resources.ApplyResources(Me.picNewFolderClass, "picNewFolderClass")
        Me.picNewFolderClass.Image = My.Resources.Resources.NewFolderClass_16
        Me.picNewFolderClass.Name = "picNewFolderClass"
        Me.picNewFolderClass.TabStop = False
        '
        'picFolderClass
        '
        resources.ApplyResources(Me.picFolderClass, "picFolderClass")
        Me.picFolderClass.Name = "picFolderClass"
        Me.picFolderClass.TabStop = False
        '
        'Tree_FCStructure_Panel
        '
        resources.ApplyResources(Me.Tree_FCStructure_Panel, "Tree_FCStructure_Panel")
        Me.Tree_FCStructure_Panel.Controls.Add(Me.Tree_FCStructure)
        Me.Tree_FCStructure_Panel.Controls.Add(Me.lblFolderStructure)
        Me.Tree_FCStructure_Panel.Name = "Tree_FCStructure_Panel"
        '
        'Tree_FCStructure
        '
        resources.ApplyResources(Me.Tree_FCStructure, "Tree_FCStructure")
        Me.Tree_FCStructure.Name = "Tree_FCStructure"
        Me.Tree_FCStructure.OcxState = CType(resources.GetObject("Tree_FCStructure.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblFolderStructure
        '
        resources.ApplyResources(Me.lblFolderStructure, "lblFolderStructure")
        Me.lblFolderStructure.ForeColor = System.Drawing.Color.White
        Me.lblFolderStructure.Name = "lblFolderStructure"
        '
        'btnCreateNewFolder
        '
        resources.ApplyResources(Me.btnCreateNewFolder, "btnCreateNewFolder")
        Appearance7.Image = CType(resources.GetObject("Appearance7.Image"), Object)
        resources.ApplyResources(Appearance7, "Appearance7")
        resources.ApplyResources(Appearance7.FontData, "Appearance7.FontData")
        Appearance7.ForceApplyResources = "|FontData"
        Me.btnCreateNewFolder.Appearance = Appearance7
        Me.btnCreateNewFolder.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnCreateNewFolder.Name = "btnCreateNewFolder"
        Me.ToolTip1.SetToolTip(Me.btnCreateNewFolder, resources.GetString("btnCreateNewFolder.ToolTip"))
        '
        'btnNewFolderAndAssign
        '
        resources.ApplyResources(Me.btnNewFolderAndAssign, "btnNewFolderAndAssign")
        Appearance8.Image = CType(resources.GetObject("Appearance8.Image"), Object)
        resources.ApplyResources(Appearance8, "Appearance8")
        resources.ApplyResources(Appearance8.FontData, "Appearance8.FontData")
        Appearance8.ForceApplyResources = "|FontData"
        Me.btnNewFolderAndAssign.Appearance = Appearance8
        Me.btnNewFolderAndAssign.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnNewFolderAndAssign.Name = "btnNewFolderAndAssign"
        Me.ToolTip1.SetToolTip(Me.btnNewFolderAndAssign, resources.GetString("btnNewFolderAndAssign.ToolTip"))
        '
        'btnAllNewFolderAndAssign
        '
        resources.ApplyResources(Me.btnAllNewFolderAndAssign, "btnAllNewFolderAndAssign")
        Appearance9.Image = CType(resources.GetObject("Appearance9.Image"), Object)
        resources.ApplyResources(Appearance9, "Appearance9")
        resources.ApplyResources(Appearance9.FontData, "Appearance9.FontData")
        Appearance9.ForceApplyResources = "|FontData"
        Me.btnAllNewFolderAndAssign.Appearance = Appearance9
        Me.btnAllNewFolderAndAssign.ImageSize = New System.Drawing.Size(56, 36)
        Me.btnAllNewFolderAndAssign.Name = "btnAllNewFolderAndAssign"
        Me.ToolTip1.SetToolTip(Me.btnAllNewFolderAndAssign, resources.GetString("btnAllNewFolderAndAssign.ToolTip"))
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.Panel_AssignFolderFields)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'Panel_AssignFolderFields
        '
        Me.Panel_AssignFolderFields.Controls.Add(Me.picUncheckedDeactivated)
        Me.Panel_AssignFolderFields.Controls.Add(Me.Tree_FC_Panel)
        Me.Panel_AssignFolderFields.Controls.Add(Me.picUnchecked)
        Me.Panel_AssignFolderFields.Controls.Add(Me.btnAllFieldsToFolderFields)
        Me.Panel_AssignFolderFields.Controls.Add(Me.picChecked)
        Me.Panel_AssignFolderFields.Controls.Add(Me.btnFieldToFolderField)
        Me.Panel_AssignFolderFields.Controls.Add(Me.btnNewFolderField)
        Me.Panel_AssignFolderFields.Controls.Add(Me.Tree_FolderFields_Panel)
        resources.ApplyResources(Me.Panel_AssignFolderFields, "Panel_AssignFolderFields")
        Me.Panel_AssignFolderFields.Name = "Panel_AssignFolderFields"
        '
        'picUncheckedDeactivated
        '
        resources.ApplyResources(Me.picUncheckedDeactivated, "picUncheckedDeactivated")
        Me.picUncheckedDeactivated.Name = "picUncheckedDeactivated"
        Me.picUncheckedDeactivated.TabStop = False
        '
        'Tree_FC_Panel
        '
        resources.ApplyResources(Me.Tree_FC_Panel, "Tree_FC_Panel")
        Me.Tree_FC_Panel.Controls.Add(Me.Tree_FC)
        Me.Tree_FC_Panel.Controls.Add(Me.lblFolderClasses)
        Me.Tree_FC_Panel.Name = "Tree_FC_Panel"
        '
        'Tree_FC
        '
        resources.ApplyResources(Me.Tree_FC, "Tree_FC")
        Me.Tree_FC.Name = "Tree_FC"
        Me.Tree_FC.OcxState = CType(resources.GetObject("Tree_FC.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblFolderClasses
        '
        resources.ApplyResources(Me.lblFolderClasses, "lblFolderClasses")
        Me.lblFolderClasses.ForeColor = System.Drawing.Color.White
        Me.lblFolderClasses.Name = "lblFolderClasses"
        '
        'picUnchecked
        '
        resources.ApplyResources(Me.picUnchecked, "picUnchecked")
        Me.picUnchecked.Name = "picUnchecked"
        Me.picUnchecked.TabStop = False
        '
        'btnAllFieldsToFolderFields
        '
        Appearance10.Image = CType(resources.GetObject("Appearance10.Image"), Object)
        resources.ApplyResources(Appearance10, "Appearance10")
        resources.ApplyResources(Appearance10.FontData, "Appearance10.FontData")
        Appearance10.ForceApplyResources = "|FontData"
        Me.btnAllFieldsToFolderFields.Appearance = Appearance10
        Me.btnAllFieldsToFolderFields.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnAllFieldsToFolderFields, "btnAllFieldsToFolderFields")
        Me.btnAllFieldsToFolderFields.Name = "btnAllFieldsToFolderFields"
        Me.ToolTip1.SetToolTip(Me.btnAllFieldsToFolderFields, resources.GetString("btnAllFieldsToFolderFields.ToolTip"))
        '
        'picChecked
        '
        resources.ApplyResources(Me.picChecked, "picChecked")
        Me.picChecked.Name = "picChecked"
        Me.picChecked.TabStop = False
        '
        'btnFieldToFolderField
        '
        Appearance11.Image = CType(resources.GetObject("Appearance11.Image"), Object)
        resources.ApplyResources(Appearance11, "Appearance11")
        resources.ApplyResources(Appearance11.FontData, "Appearance11.FontData")
        Appearance11.ForceApplyResources = "|FontData"
        Me.btnFieldToFolderField.Appearance = Appearance11
        Me.btnFieldToFolderField.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnFieldToFolderField, "btnFieldToFolderField")
        Me.btnFieldToFolderField.Name = "btnFieldToFolderField"
        Me.ToolTip1.SetToolTip(Me.btnFieldToFolderField, resources.GetString("btnFieldToFolderField.ToolTip"))
        '
        'btnNewFolderField
        '
        Appearance12.Image = CType(resources.GetObject("Appearance12.Image"), Object)
        resources.ApplyResources(Appearance12, "Appearance12")
        resources.ApplyResources(Appearance12.FontData, "Appearance12.FontData")
        Appearance12.ForceApplyResources = "|FontData"
        Me.btnNewFolderField.Appearance = Appearance12
        Me.btnNewFolderField.ImageSize = New System.Drawing.Size(56, 36)
        resources.ApplyResources(Me.btnNewFolderField, "btnNewFolderField")
        Me.btnNewFolderField.Name = "btnNewFolderField"
        Me.ToolTip1.SetToolTip(Me.btnNewFolderField, resources.GetString("btnNewFolderField.ToolTip"))
        '
        'Tree_FolderFields_Panel
        '
        resources.ApplyResources(Me.Tree_FolderFields_Panel, "Tree_FolderFields_Panel")
        Me.Tree_FolderFields_Panel.Controls.Add(Me.Tree_FolderFields)
        Me.Tree_FolderFields_Panel.Controls.Add(Me.lblFolderFields)
        Me.Tree_FolderFields_Panel.Name = "Tree_FolderFields_Panel"
        '
        'Tree_FolderFields
        '
        resources.ApplyResources(Me.Tree_FolderFields, "Tree_FolderFields")
        Me.Tree_FolderFields.Name = "Tree_FolderFields"
        Me.Tree_FolderFields.OcxState = CType(resources.GetObject("Tree_FolderFields.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblFolderFields
        '
        resources.ApplyResources(Me.lblFolderFields, "lblFolderFields")
        Me.lblFolderFields.ForeColor = System.Drawing.Color.White
        Me.lblFolderFields.Name = "lblFolderFields"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.Panel_Synchronize)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'Panel_Synchronize
        '
        Me.Panel_Synchronize.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel_Synchronize.Controls.Add(Me.btnSynch)
        Me.Panel_Synchronize.Controls.Add(Me.picSpecialField)
        Me.Panel_Synchronize.Controls.Add(Me.lblSynchStat)
        Me.Panel_Synchronize.Controls.Add(Me.prgSynch)
        Me.Panel_Synchronize.Controls.Add(Me.lblMsgSynch)
        Me.Panel_Synchronize.Controls.Add(Me.picArrows0)
        resources.ApplyResources(Me.Panel_Synchronize, "Panel_Synchronize")
        Me.Panel_Synchronize.Name = "Panel_Synchronize"
        '
        'btnSynch
        '
        resources.ApplyResources(Me.btnSynch, "btnSynch")
        Appearance13.Image = CType(resources.GetObject("Appearance13.Image"), Object)
        Appearance13.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance13.ImageVAlign = Infragistics.Win.VAlign.Top
        resources.ApplyResources(Appearance13, "Appearance13")
        resources.ApplyResources(Appearance13.FontData, "Appearance13.FontData")
        Appearance13.ForceApplyResources = "|FontData"
        Me.btnSynch.Appearance = Appearance13
        Me.btnSynch.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnSynch.ImageSize = New System.Drawing.Size(36, 36)
        Me.btnSynch.Name = "btnSynch"
        '
        'picSpecialField
        '
        resources.ApplyResources(Me.picSpecialField, "picSpecialField")
        Me.picSpecialField.Name = "picSpecialField"
        Me.picSpecialField.TabStop = False
        '
        'lblSynchStat
        '
        resources.ApplyResources(Me.lblSynchStat, "lblSynchStat")
        Me.lblSynchStat.BackColor = System.Drawing.Color.Transparent
        Me.lblSynchStat.Name = "lblSynchStat"
        '
        'prgSynch
        '
        resources.ApplyResources(Me.prgSynch, "prgSynch")
        Me.prgSynch.Name = "prgSynch"
        '
        'lblMsgSynch
        '
        resources.ApplyResources(Me.lblMsgSynch, "lblMsgSynch")
        Me.lblMsgSynch.BackColor = System.Drawing.Color.Transparent
        Me.lblMsgSynch.Name = "lblMsgSynch"
        '
        'picArrows0
        '
        resources.ApplyResources(Me.picArrows0, "picArrows0")
        Me.picArrows0.Name = "picArrows0"
        Me.picArrows0.TabStop = False
        '
        '_frmMain2_Toolbars_Dock_Area_Left
        '
        Me._frmMain2_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain2_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frmMain2_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frmMain2_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain2_Toolbars_Dock_Area_Left, "_frmMain2_Toolbars_Dock_Area_Left")
        Me._frmMain2_Toolbars_Dock_Area_Left.Name = "_frmMain2_Toolbars_Dock_Area_Left"
        Me._frmMain2_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmMain
        '
        'utmMain
        '
        Me.utmMain.DesignerFlags = 1
        Me.utmMain.DockWithinContainer = Me
        Me.utmMain.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.utmMain.ShowFullMenusDelay = 500
        Me.utmMain.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2003
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.IsMainMenuBar = True
        resources.ApplyResources(PopupMenuTool1.SharedProps, "PopupMenuTool1.SharedProps")
        PopupMenuTool1.ForceApplyResources = "SharedProps"
        resources.ApplyResources(PopupMenuTool2.SharedProps, "PopupMenuTool2.SharedProps")
        PopupMenuTool2.ForceApplyResources = "SharedProps"
        resources.ApplyResources(PopupMenuTool3.SharedProps, "PopupMenuTool3.SharedProps")
        PopupMenuTool3.ForceApplyResources = "SharedProps"
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool1, PopupMenuTool2, PopupMenuTool3})
        UltraToolbar1.ShowInToolbarList = False
        resources.ApplyResources(UltraToolbar1, "UltraToolbar1")
        UltraToolbar2.DockedColumn = 0
        UltraToolbar2.DockedRow = 1
        resources.ApplyResources(ButtonTool1.SharedProps, "ButtonTool1.SharedProps")
        ButtonTool1.ForceApplyResources = "SharedProps"
        ButtonTool2.InstanceProps.IsFirstInGroup = True
        resources.ApplyResources(ButtonTool2.SharedProps, "ButtonTool2.SharedProps")
        ButtonTool2.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool3.SharedProps, "ButtonTool3.SharedProps")
        ButtonTool3.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool4.SharedProps, "ButtonTool4.SharedProps")
        ButtonTool4.ForceApplyResources = "SharedProps"
        UltraToolbar2.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4})
        UltraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.[Single]
        UltraToolbar2.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolbar2.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Hidden
        UltraToolbar2.Settings.PaddingBottom = 0
        UltraToolbar2.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        UltraToolbar2.ShowInToolbarList = False
        resources.ApplyResources(UltraToolbar2, "UltraToolbar2")
        Me.utmMain.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1, UltraToolbar2})
        '
        'PopupMenuTool4
        '
        resources.ApplyResources(PopupMenuTool4.SharedPropsInternal, "PopupMenuTool4.SharedPropsInternal")
        resources.ApplyResources(ButtonTool6.SharedProps, "ButtonTool6.SharedProps")
        ButtonTool6.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool7.SharedProps, "ButtonTool7.SharedProps")
        ButtonTool7.ForceApplyResources = "SharedProps"
        PopupMenuTool4.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool5, ButtonTool6, ButtonTool7})
        PopupMenuTool4.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool8
        '
        resources.ApplyResources(ButtonTool8.SharedPropsInternal, "ButtonTool8.SharedPropsInternal")
        ButtonTool8.ForceApplyResources = "SharedPropsInternal"
        '
        'PopupMenuTool5
        '
        resources.ApplyResources(PopupMenuTool5.SharedPropsInternal, "PopupMenuTool5.SharedPropsInternal")
        resources.ApplyResources(ButtonTool12.SharedProps, "ButtonTool12.SharedProps")
        ButtonTool12.ForceApplyResources = "SharedProps"
        ButtonTool13.InstanceProps.IsFirstInGroup = True
        resources.ApplyResources(ButtonTool13.SharedProps, "ButtonTool13.SharedProps")
        ButtonTool13.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool14.SharedProps, "ButtonTool14.SharedProps")
        ButtonTool14.ForceApplyResources = "SharedProps"
        PopupMenuTool5.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14})
        PopupMenuTool5.ForceApplyResources = "SharedPropsInternal"
        '
        'PopupMenuTool6
        '
        resources.ApplyResources(PopupMenuTool6.SharedPropsInternal, "PopupMenuTool6.SharedPropsInternal")
        resources.ApplyResources(ButtonTool15.SharedProps, "ButtonTool15.SharedProps")
        ButtonTool15.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool16.SharedProps, "ButtonTool16.SharedProps")
        ButtonTool16.ForceApplyResources = "SharedProps"
        PopupMenuTool6.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool15, ButtonTool16})
        PopupMenuTool6.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool17
        '
        resources.ApplyResources(ButtonTool17.SharedPropsInternal, "ButtonTool17.SharedPropsInternal")
        ButtonTool17.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool18
        '
        Appearance18.Image = CType(resources.GetObject("Appearance18.Image"), Object)
        resources.ApplyResources(Appearance18, "Appearance18")
        resources.ApplyResources(Appearance18.FontData, "Appearance18.FontData")
        Appearance18.ForceApplyResources = "|FontData"
        ButtonTool18.SharedPropsInternal.AppearancesSmall.Appearance = Appearance18
        resources.ApplyResources(ButtonTool18.SharedPropsInternal, "ButtonTool18.SharedPropsInternal")
        ButtonTool18.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool19
        '
        Appearance19.Image = CType(resources.GetObject("Appearance19.Image"), Object)
        resources.ApplyResources(Appearance19, "Appearance19")
        resources.ApplyResources(Appearance19.FontData, "Appearance19.FontData")
        Appearance19.ForceApplyResources = "|FontData"
        ButtonTool19.SharedPropsInternal.AppearancesSmall.Appearance = Appearance19
        resources.ApplyResources(ButtonTool19.SharedPropsInternal, "ButtonTool19.SharedPropsInternal")
        ButtonTool19.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool20
        '
        Appearance20.Image = CType(resources.GetObject("Appearance20.Image"), Object)
        resources.ApplyResources(Appearance20, "Appearance20")
        resources.ApplyResources(Appearance20.FontData, "Appearance20.FontData")
        Appearance20.ForceApplyResources = "|FontData"
        ButtonTool20.SharedPropsInternal.AppearancesSmall.Appearance = Appearance20
        resources.ApplyResources(ButtonTool20.SharedPropsInternal, "ButtonTool20.SharedPropsInternal")
        ButtonTool20.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool21
        '
        Appearance21.Image = CType(resources.GetObject("Appearance21.Image"), Object)
        resources.ApplyResources(Appearance21, "Appearance21")
        resources.ApplyResources(Appearance21.FontData, "Appearance21.FontData")
        Appearance21.ForceApplyResources = "|FontData"
        ButtonTool21.SharedPropsInternal.AppearancesSmall.Appearance = Appearance21
        resources.ApplyResources(ButtonTool21.SharedPropsInternal, "ButtonTool21.SharedPropsInternal")
        ButtonTool21.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool22
        '
        Appearance22.Image = CType(resources.GetObject("Appearance22.Image"), Object)
        resources.ApplyResources(Appearance22, "Appearance22")
        resources.ApplyResources(Appearance22.FontData, "Appearance22.FontData")
        Appearance22.ForceApplyResources = "|FontData"
        ButtonTool22.SharedPropsInternal.AppearancesSmall.Appearance = Appearance22
        resources.ApplyResources(ButtonTool22.SharedPropsInternal, "ButtonTool22.SharedPropsInternal")
        ButtonTool22.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F1
        ButtonTool22.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool23
        '
        Appearance23.Image = CType(resources.GetObject("Appearance23.Image"), Object)
        resources.ApplyResources(Appearance23, "Appearance23")
        resources.ApplyResources(Appearance23.FontData, "Appearance23.FontData")
        Appearance23.ForceApplyResources = "|FontData"
        ButtonTool23.SharedPropsInternal.AppearancesSmall.Appearance = Appearance23
        resources.ApplyResources(ButtonTool23.SharedPropsInternal, "ButtonTool23.SharedPropsInternal")
        ButtonTool23.SharedPropsInternal.Enabled = False
        ButtonTool23.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool24
        '
        Appearance24.Image = CType(resources.GetObject("Appearance24.Image"), Object)
        resources.ApplyResources(Appearance24, "Appearance24")
        resources.ApplyResources(Appearance24.FontData, "Appearance24.FontData")
        Appearance24.ForceApplyResources = "|FontData"
        ButtonTool24.SharedPropsInternal.AppearancesSmall.Appearance = Appearance24
        resources.ApplyResources(ButtonTool24.SharedPropsInternal, "ButtonTool24.SharedPropsInternal")
        ButtonTool24.SharedPropsInternal.Enabled = False
        ButtonTool24.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool25
        '
        resources.ApplyResources(ButtonTool25.SharedPropsInternal, "ButtonTool25.SharedPropsInternal")
        ButtonTool25.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool26
        '
        resources.ApplyResources(ButtonTool26.SharedPropsInternal, "ButtonTool26.SharedPropsInternal")
        ButtonTool26.ForceApplyResources = "SharedPropsInternal"
        '
        'PopupMenuTool7
        '
        resources.ApplyResources(PopupMenuTool7.SharedPropsInternal, "PopupMenuTool7.SharedPropsInternal")
        PopupMenuTool7.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool27})
        PopupMenuTool7.ForceApplyResources = "SharedPropsInternal"
        '
        'PopupMenuTool8
        '
        resources.ApplyResources(PopupMenuTool8.SharedPropsInternal, "PopupMenuTool8.SharedPropsInternal")
        resources.ApplyResources(ButtonTool28.SharedProps, "ButtonTool28.SharedProps")
        ButtonTool28.ForceApplyResources = "SharedProps"
        PopupMenuTool8.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool28, ButtonTool29})
        PopupMenuTool8.ForceApplyResources = "SharedPropsInternal"
        '
        'PopupMenuTool9
        '
        resources.ApplyResources(PopupMenuTool9.SharedPropsInternal, "PopupMenuTool9.SharedPropsInternal")
        ButtonTool32.InstanceProps.IsFirstInGroup = True
        PopupMenuTool9.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33})
        PopupMenuTool9.ForceApplyResources = "SharedPropsInternal"
        '
        'ButtonTool34
        '
        resources.ApplyResources(ButtonTool34.SharedPropsInternal, "ButtonTool34.SharedPropsInternal")
        ButtonTool34.ForceApplyResources = "SharedPropsInternal"
        '
        'utmMain
        '
        Me.utmMain.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool4, ButtonTool8, PopupMenuTool5, PopupMenuTool6, ButtonTool17, ButtonTool18, ButtonTool19, ButtonTool20, ButtonTool21, ButtonTool22, ButtonTool23, ButtonTool24, ButtonTool25, ButtonTool26, PopupMenuTool7, PopupMenuTool8, PopupMenuTool9, ButtonTool34})
        '
        '_frmMain2_Toolbars_Dock_Area_Right
        '
        Me._frmMain2_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain2_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frmMain2_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frmMain2_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain2_Toolbars_Dock_Area_Right, "_frmMain2_Toolbars_Dock_Area_Right")
        Me._frmMain2_Toolbars_Dock_Area_Right.Name = "_frmMain2_Toolbars_Dock_Area_Right"
        Me._frmMain2_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmMain
        '
        '_frmMain2_Toolbars_Dock_Area_Top
        '
        Me._frmMain2_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain2_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frmMain2_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frmMain2_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain2_Toolbars_Dock_Area_Top, "_frmMain2_Toolbars_Dock_Area_Top")
        Me._frmMain2_Toolbars_Dock_Area_Top.Name = "_frmMain2_Toolbars_Dock_Area_Top"
        Me._frmMain2_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmMain
        '
        '_frmMain2_Toolbars_Dock_Area_Bottom
        '
        Me._frmMain2_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMain2_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frmMain2_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frmMain2_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMain2_Toolbars_Dock_Area_Bottom, "_frmMain2_Toolbars_Dock_Area_Bottom")
        Me._frmMain2_Toolbars_Dock_Area_Bottom.Name = "_frmMain2_Toolbars_Dock_Area_Bottom"
        Me._frmMain2_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmMain
        '
        'UltraStatusBar2
        '
        resources.ApplyResources(Me.UltraStatusBar2, "UltraStatusBar2")
        Me.UltraStatusBar2.Name = "UltraStatusBar2"
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel1.Width = 604
        UltraStatusPanel1.WrapText = Infragistics.Win.DefaultableBoolean.[False]
        UltraStatusPanel2.Width = 301
        UltraStatusPanel2.WrapText = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraStatusBar2.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2})
        '
        'lblStep1
        '
        resources.ApplyResources(Me.lblStep1, "lblStep1")
        Me.lblStep1.Name = "lblStep1"
        '
        'lblStep2
        '
        resources.ApplyResources(Me.lblStep2, "lblStep2")
        Me.lblStep2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblStep2.Name = "lblStep2"
        '
        'lblStep3
        '
        resources.ApplyResources(Me.lblStep3, "lblStep3")
        Me.lblStep3.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblStep3.Name = "lblStep3"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Appearance16.Image = CType(resources.GetObject("Appearance16.Image"), Object)
        Appearance16.ImageHAlign = Infragistics.Win.HAlign.Right
        resources.ApplyResources(Appearance16, "Appearance16")
        resources.ApplyResources(Appearance16.FontData, "Appearance16.FontData")
        Appearance16.ForceApplyResources = "|FontData"
        Me.btnNext.Appearance = Appearance16
        Me.btnNext.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnNext.Name = "btnNext"
        '
        'btnPrevious
        '
        resources.ApplyResources(Me.btnPrevious, "btnPrevious")
        Appearance15.Image = CType(resources.GetObject("Appearance15.Image"), Object)
        resources.ApplyResources(Appearance15, "Appearance15")
        resources.ApplyResources(Appearance15.FontData, "Appearance15.FontData")
        Appearance15.ForceApplyResources = "|FontData"
        Me.btnPrevious.Appearance = Appearance15
        Me.btnPrevious.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnPrevious.Name = "btnPrevious"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Appearance14.Image = CType(resources.GetObject("Appearance14.Image"), Object)
        resources.ApplyResources(Appearance14, "Appearance14")
        resources.ApplyResources(Appearance14.FontData, "Appearance14.FontData")
        Appearance14.ForceApplyResources = "|FontData"
        Me.btnHelp.Appearance = Appearance14
        Me.btnHelp.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnHelp.Name = "btnHelp"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Appearance17.ImageHAlign = Infragistics.Win.HAlign.Right
        resources.ApplyResources(Appearance17, "Appearance17")
        resources.ApplyResources(Appearance17.FontData, "Appearance17.FontData")
        Appearance17.ForceApplyResources = "|FontData"
        Me.btnCancel.Appearance = Appearance17
        Me.btnCancel.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'UltraTabControl1
        '
        resources.ApplyResources(Me.UltraTabControl1, "UltraTabControl1")
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl5)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab1.Key = "Classes"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.Key = "Fields"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.Key = "Folder"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        UltraTab4.Key = "Folder Fields"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        resources.ApplyResources(UltraTab4, "UltraTab4")
        UltraTab4.ForceApplyResources = ""
        UltraTab5.Key = "Synchronize"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        resources.ApplyResources(UltraTab5, "UltraTab5")
        UltraTab5.ForceApplyResources = ""
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'lblStep5
        '
        resources.ApplyResources(Me.lblStep5, "lblStep5")
        Me.lblStep5.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblStep5.Name = "lblStep5"
        '
        'lblStep4
        '
        resources.ApplyResources(Me.lblStep4, "lblStep4")
        Me.lblStep4.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblStep4.Name = "lblStep4"
        '
        'lblStep3a
        '
        resources.ApplyResources(Me.lblStep3a, "lblStep3a")
        Me.lblStep3a.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblStep3a.Name = "lblStep3a"
        '
        'picNo
        '
        resources.ApplyResources(Me.picNo, "picNo")
        Me.picNo.Name = "picNo"
        Me.picNo.TabStop = False
        '
        'picYes
        '
        resources.ApplyResources(Me.picYes, "picYes")
        Me.picYes.Name = "picYes"
        Me.picYes.TabStop = False
        '
        'picProj
        '
        resources.ApplyResources(Me.picProj, "picProj")
        Me.picProj.Name = "picProj"
        Me.picProj.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'frmMain2
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.lblStep5)
        Me.Controls.Add(Me.lblStep4)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.picNo)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblStep3)
        Me.Controls.Add(Me.lblStep2)
        Me.Controls.Add(Me.lblStep1)
        Me.Controls.Add(Me.picProj)
        Me.Controls.Add(Me.picYes)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblStep3a)
        Me.Controls.Add(Me._frmMain2_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frmMain2_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._frmMain2_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.UltraStatusBar2)
        Me.Controls.Add(Me._frmMain2_Toolbars_Dock_Area_Top)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain2"
        Me.ShowInTaskbar = False
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.Panel_AssignClasses.ResumeLayout(False)
        CType(Me.picInvalid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_Classes_Panel.ResumeLayout(False)
        CType(Me.Tree_Classes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_DocClasses_Panel.ResumeLayout(False)
        CType(Me.picTableIndexField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTableColumnIndexField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTableIndexColumnNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTableColumn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTableDefNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tree_DocClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDocClass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNeededField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNewDocClass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNewFormType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIndexFieldNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIndexField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.Panel_AssignFields.ResumeLayout(False)
        Me.Tree_fields_Panel.ResumeLayout(False)
        CType(Me.Tree_Fields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_DC_Panel.ResumeLayout(False)
        CType(Me.Tree_DC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.picBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNewFolderClass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFolderClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_FCStructure_Panel.ResumeLayout(False)
        CType(Me.Tree_FCStructure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.Panel_AssignFolderFields.ResumeLayout(False)
        CType(Me.picUncheckedDeactivated, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_FC_Panel.ResumeLayout(False)
        CType(Me.Tree_FC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUnchecked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picChecked, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tree_FolderFields_Panel.ResumeLayout(False)
        CType(Me.Tree_FolderFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.Panel_Synchronize.ResumeLayout(False)
        Me.Panel_Synchronize.PerformLayout()
        CType(Me.picSpecialField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picArrows0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.utmMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraStatusBar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        CType(Me.picNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picYes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picProj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
