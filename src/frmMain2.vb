' Declares the controls and shared state of a multi-step form whose tab pages, step labels and
' panels cover assigning classes, fields, folder classes and folder fields, then a synchronize
' step with a progress bar, status label and Previous/Next/Cancel buttons. The constructor runs
' InitializeComponent first, so other members can rely on the controls it sets up. The backend
' reference, the help object, the cached images and the flags are fields shared by every member of
' this partial class. Dispose releases the component container before handing off to the base
' form.
<System.Runtime.InteropServices.ComVisible(False)> Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declared WithEvents, so any handler bound to this field with a Handles clause is attached or
    ''' detached automatically whenever the field is assigned; the same holds for every control
    ''' field below.
    ''' </summary>
    Friend WithEvents utmMain As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents OpenFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Tree_DocClasses_Panel As System.Windows.Forms.Panel
    Friend WithEvents labelSystemColor As System.Windows.Forms.Label
    Friend WithEvents picField As System.Windows.Forms.PictureBox
    Friend WithEvents picNewDocClass As System.Windows.Forms.PictureBox
    Friend WithEvents picNeededField As System.Windows.Forms.PictureBox
    Friend WithEvents lblDocClasses As System.Windows.Forms.Label
    Friend WithEvents picNo As System.Windows.Forms.PictureBox
    Friend WithEvents btnAssignClasses As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCreateDocClass As Infragistics.Win.Misc.UltraButton
    Friend WithEvents picYes As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Four dock areas, one per form edge, give the toolbar manager a place to dock toolbars on
    ''' each side.
    ''' </summary>
    Friend WithEvents _frmMain2_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain2_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain2_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain2_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents lblClasses As System.Windows.Forms.Label
    Friend WithEvents picProj As System.Windows.Forms.PictureBox
    Friend WithEvents picDocClass As System.Windows.Forms.PictureBox
    Friend WithEvents picNewFormType As System.Windows.Forms.PictureBox
    Friend WithEvents picFormType As System.Windows.Forms.PictureBox
    Friend WithEvents Tree_Classes_Panel As System.Windows.Forms.Panel
    Friend WithEvents btnCreateFormType As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Panel_AssignClasses As System.Windows.Forms.Panel
    Friend WithEvents btnNext As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel_AssignFields As System.Windows.Forms.Panel
    Friend WithEvents Panel_Synchronize As System.Windows.Forms.Panel
    Friend WithEvents Tree_DC_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblDC As System.Windows.Forms.Label
    Friend WithEvents Tree_fields_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents lblStep1 As System.Windows.Forms.Label
    Friend WithEvents lblStep2 As System.Windows.Forms.Label
    Friend WithEvents lblStep3 As System.Windows.Forms.Label
    Friend WithEvents picIndexField As System.Windows.Forms.PictureBox
    Friend WithEvents picIndexFieldNew As System.Windows.Forms.PictureBox
    Friend WithEvents btnNewIndexField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFieldToIndexField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAllFieldsToIndexFields As Infragistics.Win.Misc.UltraButton
    Friend WithEvents picArrows0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblMsgSynch As System.Windows.Forms.Label
    Friend WithEvents btnPrevious As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnSynch As Infragistics.Win.Misc.UltraButton
    Friend WithEvents prgSynch As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblSynchStat As System.Windows.Forms.Label
    Friend WithEvents picSpecialField As System.Windows.Forms.PictureBox
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents picTable As System.Windows.Forms.PictureBox
    Friend WithEvents picTableIndexField As System.Windows.Forms.PictureBox
    Friend WithEvents picTableColumn As System.Windows.Forms.PictureBox
    Friend WithEvents picTableColumnIndexField As System.Windows.Forms.PictureBox
    Friend WithEvents picFolderClass As System.Windows.Forms.PictureBox
    Friend WithEvents Tree_FolderFields_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblFolderFields As System.Windows.Forms.Label
    Friend WithEvents picUnchecked As System.Windows.Forms.PictureBox
    Friend WithEvents picChecked As System.Windows.Forms.PictureBox
    Friend WithEvents picUncheckedDeactivated As System.Windows.Forms.PictureBox
    Friend WithEvents UltraStatusBar2 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblStep5 As System.Windows.Forms.Label
    Friend WithEvents lblStep4 As System.Windows.Forms.Label
    Friend WithEvents lblStep3a As System.Windows.Forms.Label
    Friend WithEvents Panel_AssignFolderFields As System.Windows.Forms.Panel
    Friend WithEvents Tree_FC_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblFolderClasses As System.Windows.Forms.Label
    Friend WithEvents btnAllFieldsToFolderFields As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' Seven tree grids share one control type; each sits in its own panel whose name matches the
    ''' grid's name with "_Panel" added, such as Tree_Classes in Tree_Classes_Panel.
    ''' </summary>
    Friend WithEvents Tree_FolderFields As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_FC As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_Classes As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_DocClasses As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_Fields As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_DC As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents Tree_FCStructure As Kofax.Memphis.TreeGrid.AxMpsTreeGrid
    Friend WithEvents picTableIndexColumnNew As System.Windows.Forms.PictureBox
    Friend WithEvents picTableDefNew As System.Windows.Forms.PictureBox
    Friend WithEvents btnAllFieldsToIndexFieldsAllClasses As Infragistics.Win.Misc.UltraButton
    Friend WithEvents picInvalid As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' One ID per step, running 3 through 7 with no gaps; keep the values distinct so each step can
    ''' still be told apart.
    ''' </summary>
    Private Const CONTEXT_ID_STEP_CLASSES As Integer = 3
    Private Const CONTEXT_ID_STEP_FIELDS As Integer = 4
    Private Const CONTEXT_ID_STEP_SYNCHRONIZE As Integer = 5
    Private Const CONTEXT_ID_STEP_FOLDER As Integer = 6
    Private Const CONTEXT_ID_STEP_FOLDER_FIELDS As Integer = 7

    ''' <summary>
    ''' Two background colors, a gradient brush and a dark shade are kept as fields so drawing code
    ''' can reuse them rather than rebuild them on every paint.
    ''' </summary>
    Private _colorBackGround1 As Color
    Private _colorBackGround2 As Color
    Private _brushGradient As Drawing2D.LinearGradientBrush
    Private _controlDarkDark As Color

    ''' <summary>
    ''' Field initializers run before the constructor body, so the backend is already set when
    ''' InitializeComponent runs; ReadOnly keeps it from being replaced afterwards.
    ''' </summary>
    Private ReadOnly _backend As Kofax.Capture.Backend.Interfaces.ICaptureBackend = Kofax.Capture.Backend.CaptureBackend.Default
    ''' <summary>
    ''' The help path is passed as a lambda rather than a value, so the configuration is read only
    ''' when the help object invokes it, not when the form is built.
    ''' </summary>
    Private ReadOnly _help As New Kofax.Transformation.Shared.Help(MailroomServerSetup.OemSyncTool.ModuleShortcutName, MailroomServerSetup.OemSyncTool.DefaultRootHostedHelp, Function() _backend.Configuration.HelpPath)

    ''' <summary>
    ''' Starts True, while _initialized starts False and _classCount at zero, so code reading these
    ''' flags sees those values until another member changes them.
    ''' </summary>
    Private _doPostEdit As Boolean = True
    Private _classCount As Integer
    ''' <summary>
    ''' Holds Nothing until it is assigned, so callers must check it before use.
    ''' </summary>
    Private _frmProgress As frmProgress
    Private _initialized As Boolean = False
    ''' <summary>
    ''' These image fields are typed Object, so nothing checks at compile time what they hold; their
    ''' names mirror the picture boxes declared above, such as picUnchecked, picIndexField and
    ''' picTableColumn.
    ''' </summary>
    Private _imgUncheckedDeactivated As Object
    Private _imgIndexField As Object
    Private _imgIndexFieldNew As Object
    Private _imgChecked As Object
    Private _imgUnchecked As Object
    Private _imgTableIndexField As Object
    Private _imgTableDefNew As Object
    Private _imgTableIndexColumnNew As Object
    Private _imgTableColumnIndexField As Object
    Private _imgSpecialField As Object
    Private _imgTableColumn As Object
    Private _imgTable As Object
    Private _imgField As Object

    ''' <summary>
    ''' No work comes before InitializeComponent, so no control exists until that call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso stops the check when disposing is False, and the null test covers a form that
        ' never created a component container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed on both paths, so window and control cleanup happens whether
        ' or not components existed.
        MyBase.Dispose(disposing)
    End Sub

End Class
