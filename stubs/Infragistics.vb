' Stand-in for the Infragistics WinForms controls used by the wizard's forms: thin subclasses of
' WinForms controls (Button, Label, GroupBox, TextBox, CheckBox, ProgressBar, StatusStrip, TabControl)
' and a toolbars manager that builds a MenuStrip, a ToolStrip and popup ContextMenuStrips from its tools.

Namespace Infragistics.Win

    Public Enum HAlign
        [Default]
        Center
        Right
    End Enum

    Public Enum VAlign
        [Default]
        Top
    End Enum

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum UIElementBorderStyle
        [Default]
        [Single]
    End Enum

    Public Enum ToolTipImage
        [Default]
    End Enum

    ''' <summary>Font settings of an appearance (only a resources target).</summary>
    Public Class FontData
    End Class

    ''' <summary>Image and alignment of a button or tool.</summary>
    Public Class Appearance
        Private ReadOnly _fontData As New FontData()
        Private _image As Object

        Public Event Changed As EventHandler

        Public Property Image As Object
            Get
                Return _image
            End Get
            Set(value As Object)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property ForceApplyResources As String

        Public ReadOnly Property FontData As FontData
            Get
                Return _fontData
            End Get
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.Misc

    Public Enum GroupBoxViewStyle
        [Default]
        Office2003
    End Enum

    Public Class UltraButton
        Inherits System.Windows.Forms.Button

        Private _appearance As Infragistics.Win.Appearance
        Private _imageSize As Size = Size.Empty

        Public Property BackColorInternal As Color

        Public Property Appearance As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
            Set(value As Infragistics.Win.Appearance)
                If _appearance IsNot Nothing Then RemoveHandler _appearance.Changed, AddressOf AppearanceChanged
                _appearance = value
                If _appearance IsNot Nothing Then AddHandler _appearance.Changed, AddressOf AppearanceChanged
                ApplyAppearance()
            End Set
        End Property

        Public Property ImageSize As Size
            Get
                Return _imageSize
            End Get
            Set(value As Size)
                _imageSize = value
                ApplyAppearance()
            End Set
        End Property

        Private Sub AppearanceChanged(sender As Object, e As EventArgs)
            ApplyAppearance()
        End Sub

        Private Sub ApplyAppearance()
            Dim img As Image = If(_appearance Is Nothing, Nothing, TryCast(_appearance.Image, Image))
            If img IsNot Nothing AndAlso _imageSize.Width > 0 AndAlso _imageSize.Height > 0 AndAlso
               (img.Width > _imageSize.Width OrElse img.Height > _imageSize.Height) Then
                ' ImageSize is the largest size shown: scale down, keeping the aspect ratio.
                Dim scale = Math.Min(_imageSize.Width / img.Width, _imageSize.Height / img.Height)
                img = New Bitmap(img, Math.Max(1, CInt(img.Width * scale)), Math.Max(1, CInt(img.Height * scale)))
            End If
            MyBase.Image = img
            If _appearance Is Nothing OrElse img Is Nothing Then Return
            If _appearance.ImageVAlign = Infragistics.Win.VAlign.Top Then
                ImageAlign = ContentAlignment.TopCenter
                TextImageRelation = TextImageRelation.ImageAboveText
            ElseIf _appearance.ImageHAlign = Infragistics.Win.HAlign.Right Then
                ImageAlign = ContentAlignment.MiddleRight
                TextImageRelation = TextImageRelation.TextBeforeImage
            ElseIf _appearance.ImageHAlign = Infragistics.Win.HAlign.Center Then
                ImageAlign = ContentAlignment.MiddleCenter
                TextImageRelation = TextImageRelation.ImageAboveText
            Else
                ImageAlign = ContentAlignment.MiddleLeft
                TextImageRelation = TextImageRelation.ImageBeforeText
            End If
        End Sub

        ''' <summary>
        ''' Raises Click before the button's DialogResult closes the form, as the control does on
        ''' Windows; Mono's Button closes the form first.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            Dim result = DialogResult
            DialogResult = DialogResult.None
            MyBase.OnClick(e)
            DialogResult = result
            Dim form = FindForm()
            If result <> DialogResult.None AndAlso form IsNot Nothing Then form.DialogResult = result
        End Sub
    End Class

    Public Class UltraLabel
        Inherits System.Windows.Forms.Label
        Public Property BackColorInternal As Color
    End Class

    Public Class UltraGroupBox
        Inherits System.Windows.Forms.GroupBox
        Implements ISupportInitialize

        ''' <summary>
        ''' ViewStyle is only stored and nothing reads it, so the group box keeps the plain WinForms
        ''' look whatever style is set, unlike the library's group box, which draws itself in the
        ''' chosen view style.
        ''' </summary>
        Public Property ViewStyle As GroupBoxViewStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraTextEditor
        Inherits System.Windows.Forms.TextBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraCheckEditor
        Inherits System.Windows.Forms.CheckBox
        Implements ISupportInitialize

        Public Property BackColorInternal As Color

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Private _text As String

        Public Event Changed As EventHandler

        ''' <summary>
        ''' Only the text is kept: the image, title and enabled arguments are dropped and no title
        ''' is ever shown, unlike the library's tool tip info, which keeps the title and shows it
        ''' above the text.
        ''' </summary>
        Public Sub New(toolTipText As String, toolTipImage As Infragistics.Win.ToolTipImage, toolTipTitle As String, enabled As Infragistics.Win.DefaultableBoolean)
            _text = toolTipText
        End Sub

        Public Property ToolTipText As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

    End Class

    ''' <summary>Wraps a WinForms ToolTip.</summary>
    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly _tip As New ToolTip()

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property AutoPopDelay As Integer
            Get
                Return _tip.AutoPopDelay
            End Get
            Set(value As Integer)
                _tip.AutoPopDelay = value
            End Set
        End Property

        ''' <summary>
        ''' ContainingControl is only stored and plays no part in showing tips here.
        ''' </summary>
        Public Property ContainingControl As ContainerControl

        Public Sub SetUltraToolTip(control As Control, info As UltraToolTipInfo)
            If info IsNot Nothing Then
                AddHandler info.Changed, Sub(s, e) _tip.SetToolTip(control, info.ToolTipText)
            End If
            _tip.SetToolTip(control, If(info Is Nothing, Nothing, info.ToolTipText))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinProgressBar

    ''' <summary>A ProgressBar whose Value is clamped to [Minimum, Maximum].</summary>
    Public Class UltraProgressBar
        Inherits System.Windows.Forms.ProgressBar

        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
            End Set
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinStatusBar

    Public Enum PanelSizingMode
        [Default]
        Spring
    End Enum

    Public Class UltraStatusPanel
        Inherits System.Windows.Forms.ToolStripStatusLabel

        Private _sizingMode As PanelSizingMode

        Public Sub New()
            AutoSize = False
            Height = 17
            TextAlign = ContentAlignment.MiddleLeft
        End Sub

        Public Property SizingMode As PanelSizingMode
            Get
                Return _sizingMode
            End Get
            Set(value As PanelSizingMode)
                _sizingMode = value
                Spring = (value = PanelSizingMode.Spring)
            End Set
        End Property

        ''' <summary>
        ''' WrapText is only stored; panel text is never wrapped whatever value is set, unlike the
        ''' library's status panel, which wraps its text when this is True.
        ''' </summary>
        Public Property WrapText As Infragistics.Win.DefaultableBoolean
    End Class

    Public Class PanelsCollection
        Private ReadOnly _bar As UltraStatusBar
        Private ReadOnly _list As New List(Of UltraStatusPanel)

        Friend Sub New(bar As UltraStatusBar)
            _bar = bar
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As UltraStatusPanel
            Get
                Return _list(index)
            End Get
        End Property

        Public Sub Add(panel As UltraStatusPanel)
            _list.Add(panel)
            _bar.Items.Add(panel)
        End Sub

        Public Sub AddRange(panels As UltraStatusPanel())
            For Each p In panels
                Add(p)
            Next
        End Sub
    End Class

    ''' <summary>A StatusStrip whose items are the panels.</summary>
    Public Class UltraStatusBar
        Inherits System.Windows.Forms.StatusStrip
        Implements ISupportInitialize

        Private ReadOnly _panels As PanelsCollection

        Public Sub New()
            _panels = New PanelsCollection(Me)
            ShowItemToolTips = True
            SizingGrip = False
            AutoSize = False
            Height = 22
        End Sub

        Public ReadOnly Property Panels As PanelsCollection
            Get
                Return _panels
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinTabControl

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs

        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub

        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class ActiveTabChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub

        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Delegate Sub ActiveTabChangedEventHandler(sender As Object, e As ActiveTabChangedEventArgs)
    Public Delegate Sub ActiveTabChangingEventHandler(sender As Object, e As ActiveTabChangingEventArgs)

    Public Class UltraTabPageControl
        Inherits System.Windows.Forms.TabPage
    End Class

    Public Class UltraTabSharedControlsPage
        Inherits System.Windows.Forms.TabPage
    End Class

    Public Class UltraTab
        Private _text As String = ""
        Private _page As UltraTabPageControl
        Private _visible As Boolean = True

        Friend Owner As UltraTabControl

        Public Property Key As String
        Public Property ForceApplyResources As String
        Public Property Enabled As Boolean = True

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If _page IsNot Nothing Then _page.Text = _text
            End Set
        End Property

        Public Property TabPage As UltraTabPageControl
            Get
                Return _page
            End Get
            Set(value As UltraTabPageControl)
                _page = value
                If _page IsNot Nothing AndAlso _text <> "" Then _page.Text = _text
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If Owner IsNot Nothing Then Owner.SyncPages()
            End Set
        End Property

        ''' <summary>Setting True activates the tab (raising ActiveTabChanging, then ActiveTabChanged).</summary>
        Public Property Selected As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.ActiveTab Is Me
            End Get
            Set(value As Boolean)
                If value AndAlso Owner IsNot Nothing Then Owner.Activate(Me, False)
            End Set
        End Property

    End Class

    Public Class TabsCollection
        Private ReadOnly _owner As UltraTabControl
        Private ReadOnly _list As New List(Of UltraTab)

        Friend Sub New(owner As UltraTabControl)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As UltraTab
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(key As String) As UltraTab
            Get
                For Each t In _list
                    If String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
                Throw New KeyNotFoundException("No tab with key '" & key & "'.")
            End Get
        End Property

        Public Sub AddRange(tabs As UltraTab())
            For Each t In tabs
                t.Owner = _owner
                _list.Add(t)
            Next
            _owner.SyncPages()
        End Sub

        Friend Function ToList() As List(Of UltraTab)
            Return _list
        End Function
    End Class

    ''' <summary>
    ''' A TabControl whose pages follow the Tabs collection. Selecting a tab, by the user or from code,
    ''' raises ActiveTabChanging (cancellable; ActiveTab is still the old tab) and then ActiveTabChanged.
    ''' Hidden tabs are not shown; disabled tabs cannot be selected by the user.
    ''' </summary>
    Public Class UltraTabControl
        Inherits System.Windows.Forms.TabControl
        Implements ISupportInitialize

        Private ReadOnly _tabs As TabsCollection
        Private _active As UltraTab
        Private _initializing As Boolean
        Private _suppress As Integer

        Public Event ActiveTabChanged As ActiveTabChangedEventHandler
        Public Event ActiveTabChanging As ActiveTabChangingEventHandler

        Public Sub New()
            _tabs = New TabsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs As TabsCollection
            Get
                Return _tabs
            End Get
        End Property

        ''' <summary>
        ''' The shared page is only stored and is never added to TabPages, so controls placed on it
        ''' appear on no tab, unlike the library's tab control, which shows shared controls on every
        ''' tab.
        ''' </summary>
        Public Property SharedControlsPage As UltraTabSharedControlsPage

        Public ReadOnly Property ActiveTab As UltraTab
            Get
                Return _active
            End Get
        End Property

        Public Shadows ReadOnly Property SelectedTab As UltraTab
            Get
                Return _active
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            SyncPages()
        End Sub

        ''' <summary>Shows the pages of the visible tabs in Tabs order (the shared page is never shown).</summary>
        Friend Sub SyncPages()
            If _initializing Then Return
            _suppress += 1
            Try
                Dim wanted = _tabs.ToList().Where(Function(t) t.Visible AndAlso t.TabPage IsNot Nothing).Select(Function(t) CType(t.TabPage, TabPage)).ToList()
                Dim same = TabPages.Count = wanted.Count
                If same Then
                    For i = 0 To wanted.Count - 1
                        If TabPages(i) IsNot wanted(i) Then same = False : Exit For
                    Next
                End If
                If Not same Then
                    ' Only the pages that change are removed or inserted: under Mono, clearing the
                    ' pages while one holds the focus reads the selected tab from an empty collection.
                    SuspendLayout()
                    For Each p In TabPages.Cast(Of TabPage)().Except(wanted).ToList()
                        TabPages.Remove(p)
                    Next
                    For i = 0 To wanted.Count - 1
                        If Not TabPages.Contains(wanted(i)) Then TabPages.Insert(i, wanted(i))
                    Next
                    ResumeLayout()
                End If
                If _active Is Nothing OrElse Not _active.Visible Then
                    _active = _tabs.ToList().FirstOrDefault(Function(t) t.Visible AndAlso t.TabPage IsNot Nothing)
                End If
                If _active IsNot Nothing AndAlso MyBase.SelectedTab IsNot _active.TabPage Then MyBase.SelectedTab = _active.TabPage
            Finally
                _suppress -= 1
            End Try
        End Sub

        Private Function TabOf(page As TabPage) As UltraTab
            If page Is Nothing Then Return Nothing
            Return _tabs.ToList().FirstOrDefault(Function(t) t.TabPage Is page)
        End Function

        ''' <summary>Makes tab the active tab; returns False when it was cancelled or cannot be shown.</summary>
        Friend Function Activate(tab As UltraTab, byUser As Boolean) As Boolean
            If tab Is _active Then Return True
            If tab Is Nothing OrElse Not tab.Visible OrElse (byUser AndAlso Not tab.Enabled) Then Return False
            Dim changing As New ActiveTabChangingEventArgs(tab)
            RaiseEvent ActiveTabChanging(Me, changing)
            If changing.Cancel Then
                If _active IsNot Nothing Then
                    _suppress += 1
                    Try
                        MyBase.SelectedTab = _active.TabPage
                    Finally
                        _suppress -= 1
                    End Try
                End If
                Return False
            End If
            _active = tab
            If tab.TabPage IsNot Nothing AndAlso TabPages.Contains(tab.TabPage) AndAlso MyBase.SelectedTab IsNot tab.TabPage Then
                _suppress += 1
                Try
                    MyBase.SelectedTab = tab.TabPage
                Finally
                    _suppress -= 1
                End Try
            End If
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(tab))
            Return True
        End Function

        Protected Overrides Sub OnSelecting(e As TabControlCancelEventArgs)
            If _suppress = 0 AndAlso Not _initializing Then
                Dim tab = TabOf(e.TabPage)
                If tab IsNot Nothing AndAlso tab IsNot _active Then
                    ' A user switch: ask first; the switch itself is done in OnSelectedIndexChanged.
                    If Not tab.Enabled Then
                        e.Cancel = True
                    Else
                        Dim changing As New ActiveTabChangingEventArgs(tab)
                        RaiseEvent ActiveTabChanging(Me, changing)
                        If changing.Cancel Then e.Cancel = True
                    End If
                    If e.Cancel Then Return
                End If
            End If
            MyBase.OnSelecting(e)
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If _suppress > 0 OrElse _initializing Then Return
            Dim tab = TabOf(MyBase.SelectedTab)
            If tab Is Nothing OrElse tab Is _active Then Return
            _active = tab
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(tab))
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinToolbars

    Public Enum DockedPosition
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum ToolbarStyle
        [Default]
        Office2003
    End Enum

    Public Enum GrabHandleStyle
        [Default]
        Hidden
    End Enum

    Public Enum ToolDisplayStyle
        [Default]
        ImageAndText
    End Enum

    Public Class AppearancesSmall
        Private _appearance As Infragistics.Win.Appearance

        Public Event Changed As EventHandler

        Public Property Appearance As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
            Set(value As Infragistics.Win.Appearance)
                _appearance = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>The properties shared by every instance of a tool key; Changed fires on every set.</summary>
    Public Class SharedProps
        Private _caption As String = ""
        Private _toolTipText As String = ""
        Private _enabled As Boolean = True
        Private _shortcut As Shortcut = Shortcut.None
        Private ReadOnly _appearancesSmall As New AppearancesSmall()

        Public Event Changed As EventHandler

        Public Sub New()
            AddHandler _appearancesSmall.Changed, AddressOf OnChanged
        End Sub

        Private Sub OnChanged(sender As Object, e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ToolTipText As String
            Get
                Return _toolTipText
            End Get
            Set(value As String)
                _toolTipText = If(value, "")
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Shortcut As Shortcut
            Get
                Return _shortcut
            End Get
            Set(value As Shortcut)
                _shortcut = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property AppearancesSmall As AppearancesSmall
            Get
                Return _appearancesSmall
            End Get
        End Property

        Friend Function SmallImage() As Image
            If _appearancesSmall.Appearance Is Nothing Then Return Nothing
            Return TryCast(_appearancesSmall.Appearance.Image, Image)
        End Function
    End Class

    Public Class InstanceProps
        Public Property IsFirstInGroup As Boolean
    End Class

    Public MustInherit Class ToolBase
        Private _shared As New SharedProps()
        Private ReadOnly _instance As New InstanceProps()

        Protected Sub New(key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String
        Public Property ForceApplyResources As String

        ''' <summary>The shared properties; once the tool belongs to a manager, those of the root tool with this key.</summary>
        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return _shared
            End Get
        End Property

        Public ReadOnly Property SharedPropsInternal As SharedProps
            Get
                Return _shared
            End Get
        End Property

        Public ReadOnly Property InstanceProps As InstanceProps
            Get
                Return _instance
            End Get
        End Property

        ''' <summary>Joins this instance tool to its root tool's shared properties, keeping texts only the instance had.</summary>
        Friend Sub ShareWith(root As SharedProps)
            If root Is _shared Then Return
            If root.Caption = "" AndAlso _shared.Caption <> "" Then root.Caption = _shared.Caption
            If root.ToolTipText = "" AndAlso _shared.ToolTipText <> "" Then root.ToolTipText = _shared.ToolTipText
            If root.AppearancesSmall.Appearance Is Nothing AndAlso _shared.AppearancesSmall.Appearance IsNot Nothing Then
                root.AppearancesSmall.Appearance = _shared.AppearancesSmall.Appearance
            End If
            _shared = root
        End Sub
    End Class

    Public Class ButtonTool
        Inherits ToolBase

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class PopupMenuTool
        Inherits ToolBase

        Private ReadOnly _tools As New ToolsCollection()

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub

        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
    End Class

    Public Class ToolsCollection
        Implements IEnumerable(Of ToolBase)

        Private ReadOnly _list As New List(Of ToolBase)

        Default Public ReadOnly Property Item(key As String) As ToolBase
            Get
                Dim t = Find(key)
                If t Is Nothing Then Throw New KeyNotFoundException("No tool with key '" & key & "'.")
                Return t
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Friend Function Find(key As String) As ToolBase
            Return _list.FirstOrDefault(Function(t) String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddRange(tools As ToolBase())
            _list.AddRange(tools)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ToolBase) Implements IEnumerable(Of ToolBase).GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' These settings are only stored and nothing reads them, so docking, floating, hiding,
    ''' customizing and fill-row behaviour are not offered, unlike the library's toolbars, which
    ''' follow these settings.
    ''' </summary>
    Public Class ToolbarSettings
        Public Property AllowCustomize As Infragistics.Win.DefaultableBoolean
        Public Property AllowDockBottom As Infragistics.Win.DefaultableBoolean
        Public Property AllowDockLeft As Infragistics.Win.DefaultableBoolean
        Public Property AllowDockRight As Infragistics.Win.DefaultableBoolean
        Public Property AllowDockTop As Infragistics.Win.DefaultableBoolean
        Public Property AllowFloating As Infragistics.Win.DefaultableBoolean
        Public Property AllowHiding As Infragistics.Win.DefaultableBoolean
        Public Property BorderStyleDocked As Infragistics.Win.UIElementBorderStyle
        Public Property FillEntireRow As Infragistics.Win.DefaultableBoolean
        Public Property GrabHandleStyle As GrabHandleStyle
        Public Property PaddingBottom As Integer
        Public Property ToolDisplayStyle As ToolDisplayStyle
    End Class

    Public Class UltraToolbar
        Private ReadOnly _tools As New ToolsCollection()
        Private ReadOnly _settings As New ToolbarSettings()

        Public Sub New(key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String
        ''' <summary>
        ''' DockedRow and DockedColumn only set the order of the strips in Build (row first, then
        ''' column); every strip is docked at the top, one per row, unlike the library, which places
        ''' toolbars side by side by row and column.
        ''' </summary>
        Public Property DockedColumn As Integer
        Public Property DockedRow As Integer
        Public Property IsMainMenuBar As Boolean
        Public Property ShowInToolbarList As Boolean = True
        Public ReadOnly Property NonInheritedTools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property

        Public ReadOnly Property Settings As ToolbarSettings
            Get
                Return _settings
            End Get
        End Property
    End Class

    Public Class ToolbarsCollection
        Implements IEnumerable(Of UltraToolbar)

        Private ReadOnly _list As New List(Of UltraToolbar)

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub AddRange(toolbars As UltraToolbar())
            _list.AddRange(toolbars)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of UltraToolbar) Implements IEnumerable(Of UltraToolbar).GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs

        Public Sub New(tool As ToolBase)
            Me.Tool = tool
        End Sub

        Public ReadOnly Property Tool As ToolBase
    End Class

    Public Delegate Sub ToolClickEventHandler(sender As Object, e As ToolClickEventArgs)

    ''' <summary>A panel docked on one side of the form; the Top area hosts the menu bar and toolbars.</summary>
    Public Class UltraToolbarsDockArea
        Inherits System.Windows.Forms.Panel

        Private _position As DockedPosition
        Private _manager As UltraToolbarsManager

        Public Sub New()
            Dock = DockStyle.Left
            Size = New Size(0, 0)
        End Sub

        Public Property DockedPosition As DockedPosition
            Get
                Return _position
            End Get
            Set(value As DockedPosition)
                _position = value
                Select Case value
                    Case DockedPosition.Left : Dock = DockStyle.Left
                    Case DockedPosition.Right : Dock = DockStyle.Right
                    Case DockedPosition.Top : Dock = DockStyle.Top
                    Case DockedPosition.Bottom : Dock = DockStyle.Bottom
                End Select
            End Set
        End Property

        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return _manager
            End Get
            Set(value As UltraToolbarsManager)
                _manager = value
                If value IsNot Nothing Then value.RegisterDockArea(Me)
            End Set
        End Property

        ''' <summary>Fits the area to the tool strips it hosts (none: zero size).</summary>
        Friend Sub FitToContent()
            Dim total = 0
            Dim vertical = _position = DockedPosition.Top OrElse _position = DockedPosition.Bottom
            For Each c As Control In Controls
                Dim pref = c.GetPreferredSize(Size.Empty)
                total += If(vertical, Math.Max(c.Height, pref.Height), Math.Max(c.Width, pref.Width))
            Next
            If vertical Then Height = total Else Width = total
        End Sub
    End Class

    ''' <summary>
    ''' Builds WinForms strips from the tool model at EndInit: a MenuStrip for the main menu bar, a
    ''' ToolStrip for every other toolbar, and a ContextMenuStrip per popup tool for ShowPopup. Items are
    ''' bound to the root tool's SharedProps, so Caption/ToolTipText/Enabled changes show everywhere.
    ''' </summary>
    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _tools As New ToolsCollection()
        Private ReadOnly _toolbars As New ToolbarsCollection()
        Private ReadOnly _areas As New List(Of UltraToolbarsDockArea)
        Private ReadOnly _popups As New Dictionary(Of String, ContextMenuStrip)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _strips As New List(Of ToolStrip)
        Private _built As Boolean
        Private _initializing As Boolean

        Public Event ToolClick As ToolClickEventHandler

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property

        Public ReadOnly Property Toolbars As ToolbarsCollection
            Get
                Return _toolbars
            End Get
        End Property

        Public Property DesignerFlags As Integer
        Public Property DockWithinContainerBaseType As Type
        Public Property ShowFullMenusDelay As Integer
        ''' <summary>
        ''' Style is only stored; the strips keep the default ToolStrip look, unlike the library's
        ''' manager, which draws its toolbars in the chosen style.
        ''' </summary>
        Public Property Style As ToolbarStyle

        Private _container As Control
        Public Property DockWithinContainer As Control
            Get
                Return _container
            End Get
            Set(value As Control)
                _container = value
                If value IsNot Nothing AndAlso Not _initializing Then Build()
            End Set
        End Property

        Friend Sub RegisterDockArea(area As UltraToolbarsDockArea)
            If Not _areas.Contains(area) Then _areas.Add(area)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Build()
        End Sub

        ''' <summary>Shows the popup tool's menu at the mouse position.</summary>
        Public Sub ShowPopup(key As String)
            If Not _built Then Build()
            Dim menu As ContextMenuStrip = Nothing
            If _popups.TryGetValue(key, menu) Then menu.Show(Cursor.Position)
        End Sub

        ''' <summary>The strip items made for a tool key (all instances).</summary>
        Friend ReadOnly Items As New List(Of KeyValuePair(Of String, ToolStripItem))

        Private Function RootOf(tool As ToolBase) As ToolBase
            Dim root = _tools.Find(tool.Key)
            If root IsNot Nothing AndAlso root IsNot tool Then tool.ShareWith(root.SharedProps)
            Return If(root, tool)
        End Function

        Private Sub Build()
            If _built OrElse _container Is Nothing OrElse _toolbars.Count = 0 AndAlso _tools.Count = 0 Then Return
            _built = True
            ' Only the Top dock area receives strips; the Left, Right and Bottom areas stay empty
            ' and are only sized, unlike the library, where toolbars docked on those sides are
            ' shown in them.
            Dim top = _areas.FirstOrDefault(Function(a) a.DockedPosition = DockedPosition.Top)
            Dim host As Control = If(CType(top, Control), _container)
            Dim made As New List(Of ToolStrip)
            For Each bar In _toolbars.OrderBy(Function(b) b.DockedRow).ThenBy(Function(b) b.DockedColumn)
                Dim strip As ToolStrip
                If bar.IsMainMenuBar Then
                    strip = New MenuStrip()
                    For Each t In bar.NonInheritedTools
                        strip.Items.AddRange(MakeItems(t, True, strip.Items.Count = 0).ToArray())
                    Next
                    Dim form = TryCast(_container, Form)
                    If form IsNot Nothing AndAlso form.MainMenuStrip Is Nothing Then form.MainMenuStrip = CType(strip, MenuStrip)
                Else
                    strip = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
                    For Each t In bar.NonInheritedTools
                        strip.Items.AddRange(MakeItems(t, False, strip.Items.Count = 0).ToArray())
                    Next
                End If
                strip.Name = bar.Key
                strip.Dock = DockStyle.Top
                made.Add(strip)
            Next
            ' Docking starts from the highest child index, so the first strip (the menu bar) is added last.
            For i = made.Count - 1 To 0 Step -1
                host.Controls.Add(made(i))
                If top IsNot Nothing Then AddHandler made(i).SizeChanged, Sub(s, e) top.FitToContent()
            Next
            _strips.AddRange(made)
            If top IsNot Nothing Then top.FitToContent()
            For Each a In _areas
                If a IsNot top Then a.FitToContent()
            Next
            For Each t In _tools
                Dim pop = TryCast(t, PopupMenuTool)
                If pop Is Nothing Then Continue For
                Dim menu As New ContextMenuStrip()
                For Each child In pop.Tools
                    menu.Items.AddRange(MakeItems(child, True, menu.Items.Count = 0).ToArray())
                Next
                _popups(pop.Key) = menu
            Next
        End Sub

        ''' <summary>The strip item(s) for one instance tool: a separator first when it starts a group.</summary>
        Private Function MakeItems(tool As ToolBase, inMenu As Boolean, isFirst As Boolean) As List(Of ToolStripItem)
            Dim result As New List(Of ToolStripItem)
            If tool.InstanceProps.IsFirstInGroup AndAlso Not isFirst Then result.Add(New ToolStripSeparator())
            Dim root = RootOf(tool)
            Dim props = root.SharedProps
            Dim item As ToolStripItem
            Dim pop = TryCast(root, PopupMenuTool)
            If inMenu OrElse pop IsNot Nothing Then
                Dim mi As New ToolStripMenuItem()
                If pop IsNot Nothing Then
                    Dim children = If(pop.Tools.Count > 0, pop.Tools, TryCast(tool, PopupMenuTool)?.Tools)
                    If children IsNot Nothing Then
                        For Each child In children
                            mi.DropDownItems.AddRange(MakeItems(child, True, mi.DropDownItems.Count = 0).ToArray())
                        Next
                    End If
                End If
                item = mi
            Else
                item = New ToolStripButton() With {.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText}
            End If
            item.Name = tool.Key
            item.Tag = root
            Dim update As EventHandler =
                Sub(s, e)
                    item.Text = props.Caption
                    item.ToolTipText = props.ToolTipText
                    item.Enabled = props.Enabled
                    item.Image = props.SmallImage()
                    Dim mi = TryCast(item, ToolStripMenuItem)
                    If mi IsNot Nothing AndAlso pop Is Nothing AndAlso props.Shortcut <> Shortcut.None Then
                        Try
                            mi.ShortcutKeys = CType(props.Shortcut, Keys)
                        Catch ex As Exception
                        End Try
                    End If
                End Sub
            update(Nothing, EventArgs.Empty)
            AddHandler props.Changed, update
            AddHandler item.Click, Sub(s, e) RaiseEvent ToolClick(Me, New ToolClickEventArgs(root))
            Items.Add(New KeyValuePair(Of String, ToolStripItem)(tool.Key, item))
            result.Add(item)
            Return result
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each m In _popups.Values
                    m.Dispose()
                Next
                _popups.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinTree
End Namespace
