' Stand-in for the tree-grid ActiveX control used by the wizard (its interop wrapper AxMpsTreeGrid, the
' event-argument classes, delegates and enums): a UserControl hosting a DataGridView that draws a flat
' row list whose order plus levels make the tree. Events are raised only for user input.

Namespace Kofax.Memphis.TreeGrid

    ''' <summary>
    ''' Mimics a tree-grid control's interop wrapper using a DataGridView. Rows sit in one flat
    ''' list, and their order plus each row's level form the tree. A cached list of the rows not
    ''' hidden under a collapsed parent maps grid row positions to list indexes. Changes mark that
    ''' cache dirty and post a single coalesced SyncNow through BeginInvoke, which BulkUpdate or a
    ''' missing window handle hold back. The inner grid paints each cell through PaintCell and
    ''' passes presses, keys, hovering and scrolling back to the owner, which moves the caret and
    ''' selection and raises CaretChange, SelectionChanged and ItemClick. StartEdit and StartCombo
    ''' lay a text box or drop-down over a cell; committing it raises AfterEdit, stores the text
    ''' unless cancelled, then raises PostEdit.
    ''' </summary>
    Public Enum ButtonConstants
        mpsLeft = 1
        mpsLeftButton = 1
        mpsButtonLeft = 1
        mpsRight = 2
        mpsMiddle = 4
    End Enum

    Public Enum AreaTypeConstants
        mpsAreaItemText = 1
        mpsAreaItemTextCell = 2
        mpsTxtCell = 2
    End Enum

    Public Enum RowHeaderAppearanceConstants
        memphisRowHeaderAppearanceTree = 1
    End Enum

    Public Enum TreeLineStyleConstants
        memphisTreeLineStyleNone = 0
        memphisTreeLineStyleSolid = 1
    End Enum

    Public Enum ItemStyleConstants
        memphisCheckDependentsItemStyle = 1
    End Enum

    Public Enum NoFocusStyleConstants
        memphisNoFocusStyleNone = 0
        memphisNoFocusStyleDotted = 1
    End Enum

    Public Enum ButtonStyleConstants
        memphisButtonStyleOutlook = 1
    End Enum

    Public Enum MultiSelectConstants
        memphisSingleSelect = 0
        memphisMultiSelect = 1
    End Enum

    Public Class _IMpsTreeGridEvents_ItemClickEvent
        Public index As Integer
        Public colNum As Short
        Public areaType As AreaTypeConstants
        Public button As ButtonConstants

        Public Sub New(index As Integer, colNum As Short, areaType As AreaTypeConstants, button As ButtonConstants)
            Me.index = index
            Me.colNum = colNum
            Me.areaType = areaType
            Me.button = button
        End Sub
    End Class

    Public Class _IMpsTreeGridEvents_ItemClickAgainEvent
        Public index As Integer
        Public colNum As Short
        Public button As ButtonConstants

        Public Sub New(index As Integer, colNum As Short, button As ButtonConstants)
            Me.index = index
            Me.colNum = colNum
            Me.button = button
        End Sub
    End Class

    Public Class _IMpsTreeGridEvents_CaretChangeEvent
        Public index As Integer

        Public Sub New(index As Integer)
            Me.index = index
        End Sub
    End Class

    Public Class _IMpsTreeGridEvents_AfterEditEvent
        Public index As Integer
        Public colNum As Short
        Public newString As String
        Public cancel As Boolean

        Public Sub New(index As Integer, colNum As Short, newString As String, cancel As Boolean)
            Me.index = index
            Me.colNum = colNum
            Me.newString = newString
            Me.cancel = cancel
        End Sub
    End Class

    Public Class _IMpsTreeGridEvents_PostEditEvent
        Public index As Integer
        Public colNum As Short

        Public Sub New(index As Integer, colNum As Short)
            Me.index = index
            Me.colNum = colNum
        End Sub
    End Class

    Public Class _IMpsTreeGridEvents_ToolTipCellEvent
        Public itemIndex As Integer
        Public column As Short
        Public text As String

        Public Sub New(itemIndex As Integer, column As Short, text As String)
            Me.itemIndex = itemIndex
            Me.column = column
            Me.text = text
        End Sub
    End Class

    Public Delegate Sub _IMpsTreeGridEvents_ItemClickEventHandler(sender As Object, e As _IMpsTreeGridEvents_ItemClickEvent)
    Public Delegate Sub _IMpsTreeGridEvents_ItemClickAgainEventHandler(sender As Object, e As _IMpsTreeGridEvents_ItemClickAgainEvent)
    Public Delegate Sub _IMpsTreeGridEvents_CaretChangeEventHandler(sender As Object, e As _IMpsTreeGridEvents_CaretChangeEvent)
    Public Delegate Sub _IMpsTreeGridEvents_AfterEditEventHandler(sender As Object, e As _IMpsTreeGridEvents_AfterEditEvent)
    Public Delegate Sub _IMpsTreeGridEvents_PostEditEventHandler(sender As Object, e As _IMpsTreeGridEvents_PostEditEvent)
    Public Delegate Sub _IMpsTreeGridEvents_ToolTipCellEventHandler(sender As Object, e As _IMpsTreeGridEvents_ToolTipCellEvent)

    ''' <summary>
    ''' The tree grid. Rows live in a flat list (index = position, collapsed or not); a row's parent is the
    ''' nearest row above it with a lower level. Reads past the list give empty values instead of throwing.
    ''' </summary>
    Public Class AxMpsTreeGrid
        Inherits UserControl
        Implements ISupportInitialize

        Private Const Indent As Integer = 16
        Private Const PicSize As Integer = 16

        Private Class RowData
            Public Level As Integer
            Public ReadOnly Texts As New Dictionary(Of Integer, String)
            Public ReadOnly Pictures As New Dictionary(Of Integer, Image)
            Public ReadOnly BackColors As New Dictionary(Of Integer, Color)
            Public Picture As Image
            Public Data As Integer
            Public DataTag As Integer
            Public DataString As String
            Public Selected As Boolean
            Public Expanded As Boolean = True
        End Class

        Private ReadOnly _rows As New List(Of RowData)
        Private ReadOnly _colText As New List(Of String)
        Private ReadOnly _colMinWidth As New Dictionary(Of Integer, Integer)
        Private ReadOnly _grid As InnerGrid
        Private ReadOnly _tip As New ToolTip()
        Private _visible As New List(Of Integer)
        Private _visibleDirty As Boolean = True
        Private _syncScheduled As Boolean
        Private _bulk As Boolean
        Private _listIndex As Integer = -1
        Private _anchor As Integer = -1
        Private _scrollTo As Integer = -1
        Private _hoverRow As Integer = -1
        Private _hoverCol As Integer = -1

        ' In-place editor state.
        Private _editor As Control
        Private _editRow As Integer
        Private _editCol As Integer
        Private _editOriginal As String
        Private _editArmed As Boolean

        Public Event ItemClick As _IMpsTreeGridEvents_ItemClickEventHandler
        Public Event ItemClickAgain As _IMpsTreeGridEvents_ItemClickAgainEventHandler
        Public Event CaretChange As _IMpsTreeGridEvents_CaretChangeEventHandler
        Public Event SelectionChanged As EventHandler
        Public Event AfterEdit As _IMpsTreeGridEvents_AfterEditEventHandler
        Public Event PostEdit As _IMpsTreeGridEvents_PostEditEventHandler
        Public Event ToolTipCell As _IMpsTreeGridEvents_ToolTipCellEventHandler

        Public Sub New()
            _grid = New InnerGrid(Me) With {.Dock = DockStyle.Fill}
            Controls.Add(_grid)
            Columns = 1
        End Sub

#Region "Settings (stored)"
        ''' <summary>
        ''' Only stored here and never applied, unlike AxHost, where setting OcxState loads the
        ''' saved property state into the hosted ActiveX control.
        ''' </summary>
        Public Property OcxState As AxHost.State
        Public Property RowHeaderAppearance As RowHeaderAppearanceConstants
        Public Property RowHeaderBackColor As Color = Color.White
        Public Property LeftItemClickOnly As Boolean
        Public Property OpenEnded As Boolean
        Public Property TreeLineStyle As TreeLineStyleConstants
        Public Property ItemStyle As ItemStyleConstants
        Public Property NoFocusStyle As NoFocusStyleConstants
        Public Property ButtonStyle As ButtonStyleConstants
        Public Property MultiSelect As MultiSelectConstants
        Public Property AutoRespond As Boolean
        Public Property HorizontalExtent As Integer

        ''' <summary>True suspends redrawing until it is set back to False.</summary>
        Public Property BulkUpdate As Boolean
            Get
                Return _bulk
            End Get
            Set(value As Boolean)
                _bulk = value
                If Not value Then ScheduleSync()
            End Set
        End Property

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, which derives from UserControl, unlike
        ''' AxHost, whose BeginInit and EndInit bracket the initialization of the wrapped ActiveX
        ''' control and whose EndInit can create that control.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

#Region "Columns"
        Public Property Columns As Integer
            Get
                Return _colText.Count
            End Get
            Set(value As Integer)
                value = Math.Max(1, value)
                While _colText.Count < value
                    _colText.Add("")
                End While
                While _colText.Count > value
                    _colText.RemoveAt(_colText.Count - 1)
                End While
                While _grid.Columns.Count < value
                    _grid.Columns.Add(New DataGridViewTextBoxColumn() With {.SortMode = DataGridViewColumnSortMode.NotSortable, .Width = 120})
                End While
                While _grid.Columns.Count > value
                    _grid.Columns.RemoveAt(_grid.Columns.Count - 1)
                End While
                For i = 0 To value - 1
                    _grid.Columns(i).HeaderText = _colText(i)
                Next
            End Set
        End Property

        Public Property ColumnText(col As Integer) As String
            Get
                Return If(col >= 0 AndAlso col < _colText.Count, _colText(col), "")
            End Get
            Set(value As String)
                If col < 0 OrElse col >= _colText.Count Then Return
                _colText(col) = If(value, "")
                _grid.Columns(col).HeaderText = _colText(col)
            End Set
        End Property

        Public Property ColumnWidth(col As Integer) As Integer
            Get
                Return If(col >= 0 AndAlso col < _grid.Columns.Count, _grid.Columns(col).Width, 0)
            End Get
            Set(value As Integer)
                If col >= 0 AndAlso col < _grid.Columns.Count Then _grid.Columns(col).Width = Math.Max(4, value)
            End Set
        End Property

        Public Property ColumnMinWidth(col As Integer) As Integer
            Get
                Dim w As Integer
                Return If(_colMinWidth.TryGetValue(col, w), w, 0)
            End Get
            Set(value As Integer)
                _colMinWidth(col) = value
            End Set
        End Property

        ''' <summary>Sizes the column to the widest of its header and cells.</summary>
        Public Sub MakeColumnOptimal(col As Integer)
            If col < 0 OrElse col >= _grid.Columns.Count Then Return
            Dim font = _grid.Font
            Dim width = TextRenderer.MeasureText(ColumnText(col), If(_grid.ColumnHeadersDefaultCellStyle.Font, font)).Width + 16
            For i = 0 To _rows.Count - 1
                width = Math.Max(width, TextStart(i, col) + TextRenderer.MeasureText(CellText(i, col), font).Width + 6)
            Next
            _grid.Columns(col).Width = Math.Max(width, Math.Max(ColumnMinWidth(col), 4))
        End Sub
#End Region

#Region "Rows"
        Public ReadOnly Property ListCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        ''' <summary>The caret row (-1 = none). In single-select mode the selection follows it.</summary>
        Public Property ListIndex As Integer
            Get
                Return _listIndex
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= _rows.Count Then value = -1
                _listIndex = value
                If MultiSelect = MultiSelectConstants.memphisSingleSelect Then SelectOnly(value)
                _scrollTo = value
                ScheduleSync()
                _grid.Invalidate()
            End Set
        End Property

        Public Function AddItem(Optional text As String = "") As Integer
            Return InsertItem(_rows.Count, text)
        End Function

        Public Function InsertItem(index As Integer, Optional text As String = "") As Integer
            index = Math.Max(0, Math.Min(index, _rows.Count))
            Dim row As New RowData()
            row.Texts(0) = If(text, "")
            _rows.Insert(index, row)
            If index <= _listIndex Then _listIndex += 1
            If _anchor >= index Then _anchor += 1
            If _editor IsNot Nothing AndAlso index <= _editRow Then _editRow += 1
            If _rows.Count = 1 Then
                ' The first row of an empty grid becomes the caret (no events).
                _listIndex = 0
                If MultiSelect = MultiSelectConstants.memphisSingleSelect Then row.Selected = True
            End If
            StructureChanged()
            Return index
        End Function

        Public Sub RemoveItem(index As Integer)
            If index < 0 OrElse index >= _rows.Count Then Return
            If _editor IsNot Nothing AndAlso _editRow = index Then CloseEditor()
            _rows.RemoveAt(index)
            If index < _listIndex Then _listIndex -= 1
            If _listIndex >= _rows.Count Then _listIndex = _rows.Count - 1
            If _anchor >= _rows.Count OrElse index < _anchor Then _anchor = Math.Min(_anchor, _rows.Count - 1)
            If _editor IsNot Nothing AndAlso index < _editRow Then _editRow -= 1
            If MultiSelect = MultiSelectConstants.memphisSingleSelect Then SelectOnly(_listIndex)
            StructureChanged()
        End Sub

        Public Sub Clear()
            CloseEditor()
            _rows.Clear()
            _listIndex = -1
            _anchor = -1
            StructureChanged()
        End Sub

        Private Function Row(index As Integer) As RowData
            Return If(index >= 0 AndAlso index < _rows.Count, _rows(index), Nothing)
        End Function

        Public Property ItemLevel(index As Integer) As Integer
            Get
                Dim r = Row(index)
                Return If(r Is Nothing, 0, r.Level)
            End Get
            Set(value As Integer)
                Dim r = Row(index)
                If r Is Nothing Then Return
                r.Level = Math.Max(0, value)
                StructureChanged()
            End Set
        End Property

        ''' <summary>The nearest row above index with a lower level; -1 for top-level rows.</summary>
        Public Function ParentItem(index As Integer) As Integer
            Dim r = Row(index)
            If r Is Nothing OrElse r.Level = 0 Then Return -1
            For j = index - 1 To 0 Step -1
                If _rows(j).Level < r.Level Then Return j
            Next
            Return -1
        End Function

        ''' <summary>The number of rows below index that belong to its subtree.</summary>
        Public Function DependentCount(index As Integer, Optional flag As Integer = 0) As Integer
            Dim last = LastDependent(index)
            Return If(last < 0, 0, last - index)
        End Function

        Public Function FirstDependent(index As Integer) As Integer
            Return If(LastDependent(index) < 0, -1, index + 1)
        End Function

        Public Function LastDependent(index As Integer) As Integer
            Dim r = Row(index)
            If r Is Nothing Then Return -1
            Dim j = index + 1
            While j < _rows.Count AndAlso _rows(j).Level > r.Level
                j += 1
            End While
            Return If(j - 1 > index, j - 1, -1)
        End Function

        Public Property ItemExpand(index As Integer) As Boolean
            Get
                Dim r = Row(index)
                Return r IsNot Nothing AndAlso r.Expanded
            End Get
            Set(value As Boolean)
                Dim r = Row(index)
                If r Is Nothing Then Return
                r.Expanded = value
                StructureChanged()
            End Set
        End Property

        ''' <summary>Expands (or collapses) the row, and with allLevels its whole subtree.</summary>
        Public Sub Expand(index As Integer, Optional expandIt As Boolean = True, Optional allLevels As Boolean = False)
            Dim r = Row(index)
            If r Is Nothing Then Return
            r.Expanded = expandIt
            If allLevels Then
                For j = index + 1 To Math.Max(index, LastDependent(index))
                    _rows(j).Expanded = expandIt
                Next
            End If
            StructureChanged()
        End Sub

        Public Property Selected(index As Integer) As Boolean
            Get
                Dim r = Row(index)
                Return r IsNot Nothing AndAlso r.Selected
            End Get
            Set(value As Boolean)
                Dim r = Row(index)
                If r Is Nothing Then Return
                If MultiSelect = MultiSelectConstants.memphisSingleSelect AndAlso value Then
                    _listIndex = index
                    SelectOnly(index)
                    _scrollTo = index
                    ScheduleSync()
                Else
                    r.Selected = value
                End If
                _grid.Invalidate()
            End Set
        End Property

        Public ReadOnly Property SelCount As Integer
            Get
                Return _rows.Where(Function(r) r.Selected).Count()
            End Get
        End Property

        Private Sub SelectOnly(index As Integer)
            For i = 0 To _rows.Count - 1
                _rows(i).Selected = (i = index)
            Next
        End Sub

        ''' <summary>The first row from start whose column text equals text (ordinal); -1 if none.</summary>
        Public Function FindStringExact(start As Integer, col As Integer, text As String) As Integer
            For i = Math.Max(0, start) To _rows.Count - 1
                If String.Equals(CellText(i, col), If(text, ""), StringComparison.Ordinal) Then Return i
            Next
            Return -1
        End Function
#End Region

#Region "Per-row data and cells"
        Public Property ItemData(index As Integer) As Integer
            Get
                Dim r = Row(index)
                Return If(r Is Nothing, 0, r.Data)
            End Get
            Set(value As Integer)
                Dim r = Row(index)
                If r IsNot Nothing Then r.Data = value
            End Set
        End Property

        Public Property ItemDataTag(index As Integer) As Integer
            Get
                Dim r = Row(index)
                Return If(r Is Nothing, 0, r.DataTag)
            End Get
            Set(value As Integer)
                Dim r = Row(index)
                If r IsNot Nothing Then r.DataTag = value
            End Set
        End Property

        ''' <summary>Nothing until set.</summary>
        Public Property ItemDataString(index As Integer) As String
            Get
                Dim r = Row(index)
                Return If(r Is Nothing, Nothing, r.DataString)
            End Get
            Set(value As String)
                Dim r = Row(index)
                If r IsNot Nothing Then r.DataString = value
            End Set
        End Property

        Public Property ItemPicture(index As Integer) As Image
            Get
                Dim r = Row(index)
                Return If(r Is Nothing, Nothing, r.Picture)
            End Get
            Set(value As Image)
                Dim r = Row(index)
                If r Is Nothing Then Return
                r.Picture = value
                _grid.Invalidate()
            End Set
        End Property

        Public Property ItemPictureIDispatch(index As Integer) As Object
            Get
                Return ItemPicture(index)
            End Get
            Set(value As Object)
                ItemPicture(index) = PictureConverter.ToImage(value)
            End Set
        End Property

        Public Property CellText(index As Integer, Optional col As Integer = 0) As String
            Get
                Dim r = Row(index)
                Dim s As String = Nothing
                If r Is Nothing OrElse Not r.Texts.TryGetValue(col, s) Then Return ""
                Return If(s, "")
            End Get
            Set(value As String)
                Dim r = Row(index)
                If r Is Nothing Then Return
                r.Texts(col) = If(value, "")
                _grid.Invalidate()
            End Set
        End Property

        Public Property CellPicture(index As Integer, col As Integer) As Image
            Get
                Dim r = Row(index)
                Dim img As Image = Nothing
                If r IsNot Nothing Then r.Pictures.TryGetValue(col, img)
                Return img
            End Get
            Set(value As Image)
                Dim r = Row(index)
                If r Is Nothing Then Return
                If value Is Nothing Then r.Pictures.Remove(col) Else r.Pictures(col) = value
                _grid.Invalidate()
            End Set
        End Property

        Public Property CellPictureIDispatch(index As Integer, col As Integer) As Object
            Get
                Return CellPicture(index, col)
            End Get
            Set(value As Object)
                CellPicture(index, col) = PictureConverter.ToImage(value)
            End Set
        End Property

        ''' <summary>An OLE COLORREF (0x00BBGGRR); white when unset.</summary>
        Public Property CellBackColor(index As Integer, col As Integer) As UInteger
            Get
                Dim r = Row(index)
                Dim c As Color
                If r Is Nothing OrElse Not r.BackColors.TryGetValue(col, c) Then Return &HFFFFFFUI
                Return CUInt(ColorTranslator.ToOle(c))
            End Get
            Set(value As UInteger)
                Dim r = Row(index)
                If r Is Nothing Then Return
                r.BackColors(col) = ColorTranslator.FromOle(CInt(value And &HFFFFFFUI))
                _grid.Invalidate()
            End Set
        End Property

        ''' <summary>Turns an Image, or an OLE picture, into an Image.</summary>
        Private Class PictureConverter
            Inherits AxHost

            Private Sub New()
                MyBase.New("00000000-0000-0000-0000-000000000000")
            End Sub

            Public Shared Function ToImage(value As Object) As Image
                If value Is Nothing Then Return Nothing
                Dim img = TryCast(value, Image)
                If img IsNot Nothing Then Return img
                Try
                    Return GetPictureFromIPictureDisp(value)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function
        End Class
#End Region

#Region "Display"
        Private Sub StructureChanged()
            _visibleDirty = True
            ScheduleSync()
            _grid.Invalidate()
        End Sub

        ''' <summary>The rows not hidden under a collapsed row, by display position.</summary>
        Private Function VisibleRows() As List(Of Integer)
            If _visibleDirty Then
                Dim list As New List(Of Integer)
                Dim collapsedLevel = -1
                For i = 0 To _rows.Count - 1
                    If collapsedLevel >= 0 AndAlso _rows(i).Level > collapsedLevel Then Continue For
                    collapsedLevel = -1
                    list.Add(i)
                    If Not _rows(i).Expanded AndAlso LastDependent(i) >= 0 Then collapsedLevel = _rows(i).Level
                Next
                _visible = list
                _visibleDirty = False
            End If
            Return _visible
        End Function

        Private Sub ScheduleSync()
            If _syncScheduled OrElse _bulk OrElse Not IsHandleCreated Then Return
            _syncScheduled = True
            BeginInvoke(New MethodInvoker(AddressOf SyncNow))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            SyncNow()
        End Sub

        ''' <summary>Brings the grid's row count and scroll position up to date with the row list.</summary>
        Private Sub SyncNow()
            _syncScheduled = False
            If IsDisposed Then Return
            Dim vis = VisibleRows()
            If _grid.RowCount <> vis.Count Then
                _grid.RowTemplate.Height = Math.Max(18, _grid.Font.Height + 4)
                _grid.RowCount = vis.Count
            End If
            If _scrollTo >= 0 Then
                Dim pos = vis.IndexOf(_scrollTo)
                _scrollTo = -1
                If pos >= 0 Then
                    Try
                        Dim first = _grid.FirstDisplayedScrollingRowIndex
                        Dim shown = _grid.DisplayedRowCount(False)
                        If first >= 0 AndAlso (pos < first OrElse pos >= first + Math.Max(1, shown)) Then
                            _grid.FirstDisplayedScrollingRowIndex = Math.Max(0, pos - Math.Max(0, shown - 1) \ 2)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
            _grid.Invalidate()
        End Sub

        ''' <summary>Where the text starts inside a cell (after indent, expand button and pictures).</summary>
        Private Function TextStart(index As Integer, col As Integer) As Integer
            Dim x = 2
            If col = 0 Then
                x += ItemLevel(index) * Indent + Indent
                If ItemPicture(index) IsNot Nothing Then x += PicSize + 2
            End If
            If CellPicture(index, col) IsNot Nothing Then x += PicSize + 2
            Return x
        End Function

        Private Function IsRowFocused() As Boolean
            Return _grid.Focused OrElse (_editor IsNot Nothing AndAlso _editor.Focused)
        End Function

        Friend Sub PaintCell(e As DataGridViewCellPaintingEventArgs)
            Dim g = e.Graphics
            Dim b = e.CellBounds
            Dim vis = VisibleRows()
            Dim col = e.ColumnIndex
            If e.RowIndex >= vis.Count Then
                g.FillRectangle(SystemBrushes.Window, b)
                Return
            End If
            Dim index = vis(e.RowIndex)
            Dim r = _rows(index)
            Dim back As Color = Color.White
            r.BackColors.TryGetValue(col, back)
            If back = Color.Empty Then back = Color.White
            Dim fore = SystemColors.WindowText
            If r.Selected Then
                back = If(IsRowFocused(), SystemColors.Highlight, SystemColors.ControlDark)
                fore = SystemColors.HighlightText
            End If
            Using br As New SolidBrush(back)
                g.FillRectangle(br, b)
            End Using
            Dim x = b.X + 2
            Dim midY = b.Y + (b.Height - PicSize) \ 2
            If col = 0 Then
                x += r.Level * Indent
                If LastDependent(index) >= 0 Then
                    ' The expand/collapse button.
                    Dim box As New Rectangle(x + 3, b.Y + (b.Height - 9) \ 2, 8, 8)
                    g.FillRectangle(Brushes.White, box)
                    g.DrawRectangle(Pens.Gray, box)
                    g.DrawLine(Pens.Black, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4)
                    If Not r.Expanded Then g.DrawLine(Pens.Black, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2)
                ElseIf r.Level > 0 AndAlso TreeLineStyle <> TreeLineStyleConstants.memphisTreeLineStyleNone Then
                    g.DrawLine(Pens.Gray, x - Indent \ 2, b.Y + b.Height \ 2, x + Indent - 2, b.Y + b.Height \ 2)
                End If
                x += Indent
                If r.Picture IsNot Nothing Then
                    g.DrawImage(r.Picture, New Rectangle(x, midY, PicSize, PicSize))
                    x += PicSize + 2
                End If
            End If
            Dim pic As Image = Nothing
            If r.Pictures.TryGetValue(col, pic) AndAlso pic IsNot Nothing Then
                g.DrawImage(pic, New Rectangle(x, midY, PicSize, PicSize))
                x += PicSize + 2
            End If
            Dim textRect As New Rectangle(x, b.Y, Math.Max(0, b.Right - x - 2), b.Height)
            TextRenderer.DrawText(g, CellText(index, col), _grid.Font, textRect, fore,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            If index = _listIndex AndAlso NoFocusStyle <> NoFocusStyleConstants.memphisNoFocusStyleNone Then
                ControlPaint.DrawFocusRectangle(g, New Rectangle(b.X, b.Y, b.Width - 1, b.Height - 1))
            End If
        End Sub

        Private Sub EnsureShown(index As Integer)
            Dim p = ParentItem(index)
            While p >= 0
                If Not _rows(p).Expanded Then _rows(p).Expanded = True : _visibleDirty = True
                p = ParentItem(p)
            End While
            _scrollTo = index
            SyncNow()
        End Sub
#End Region

#Region "User input"
        Private Function SelectedSet() As List(Of Integer)
            Dim l As New List(Of Integer)
            For i = 0 To _rows.Count - 1
                If _rows(i).Selected Then l.Add(i)
            Next
            Return l
        End Function

        Private Shared Function ToButton(b As MouseButtons) As ButtonConstants
            Select Case b
                Case MouseButtons.Right : Return ButtonConstants.mpsRight
                Case MouseButtons.Middle : Return ButtonConstants.mpsMiddle
                Case Else : Return ButtonConstants.mpsLeft
            End Select
        End Function

        ''' <summary>A mouse press on a cell: caret, selection, then CaretChange, SelectionChanged, ItemClick(, ItemClickAgain).</summary>
        Friend Sub OnCellMouseDown(visRow As Integer, col As Integer, xInCell As Integer, button As MouseButtons)
            Dim vis = VisibleRows()
            If visRow < 0 OrElse visRow >= vis.Count Then Return
            Dim index = vis(visRow)
            Dim r = _rows(index)
            If col = 0 AndAlso button = MouseButtons.Left AndAlso LastDependent(index) >= 0 Then
                Dim bx = 2 + r.Level * Indent
                If xInCell >= bx AndAlso xInCell < bx + Indent Then
                    r.Expanded = Not r.Expanded
                    StructureChanged()
                    SyncNow()
                    Return
                End If
            End If
            Dim wasCaret = (index = _listIndex)
            Dim before = SelectedSet()
            _listIndex = index
            Dim mods = Control.ModifierKeys
            If MultiSelect = MultiSelectConstants.memphisMultiSelect Then
                If button = MouseButtons.Right Then
                    If Not r.Selected Then SelectOnly(index) : _anchor = index
                ElseIf (mods And Keys.Control) = Keys.Control Then
                    r.Selected = Not r.Selected
                    _anchor = index
                ElseIf (mods And Keys.Shift) = Keys.Shift AndAlso _anchor >= 0 AndAlso _anchor < _rows.Count Then
                    SelectRange(_anchor, index)
                Else
                    SelectOnly(index)
                    _anchor = index
                End If
            Else
                SelectOnly(index)
            End If
            _grid.Invalidate()
            If Not wasCaret Then RaiseEvent CaretChange(Me, New _IMpsTreeGridEvents_CaretChangeEvent(index))
            If Not before.SequenceEqual(SelectedSet()) Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            If LeftItemClickOnly AndAlso button <> MouseButtons.Left Then Return
            Dim area = If(col = 0, AreaTypeConstants.mpsAreaItemText, AreaTypeConstants.mpsAreaItemTextCell)
            RaiseEvent ItemClick(Me, New _IMpsTreeGridEvents_ItemClickEvent(index, CShort(col), area, ToButton(button)))
            If wasCaret Then RaiseEvent ItemClickAgain(Me, New _IMpsTreeGridEvents_ItemClickAgainEvent(index, CShort(col), ToButton(button)))
        End Sub

        Private Sub SelectRange(a As Integer, b As Integer)
            Dim lo = Math.Min(a, b), hi = Math.Max(a, b)
            Dim vis = VisibleRows()
            For i = 0 To _rows.Count - 1
                _rows(i).Selected = i >= lo AndAlso i <= hi AndAlso vis.Contains(i)
            Next
        End Sub

        ''' <summary>Caret keys; returns True when the key was used.</summary>
        Friend Function OnGridKey(key As Keys, mods As Keys) As Boolean
            Dim vis = VisibleRows()
            If vis.Count = 0 Then Return False
            Dim pos = vis.IndexOf(_listIndex)
            Dim page = Math.Max(1, _grid.DisplayedRowCount(False) - 1)
            Dim target As Integer
            Select Case key
                Case Keys.Up : target = If(pos < 0, 0, pos - 1)
                Case Keys.Down : target = If(pos < 0, 0, pos + 1)
                Case Keys.PageUp : target = pos - page
                Case Keys.PageDown : target = pos + page
                Case Keys.Home : target = 0
                Case Keys.End : target = vis.Count - 1
                Case Keys.Left, Keys.Right
                    If _listIndex < 0 Then Return False
                    If LastDependent(_listIndex) >= 0 AndAlso _rows(_listIndex).Expanded <> (key = Keys.Right) Then
                        _rows(_listIndex).Expanded = (key = Keys.Right)
                        StructureChanged()
                        Return True
                    End If
                    If key = Keys.Left AndAlso ParentItem(_listIndex) >= 0 Then
                        target = vis.IndexOf(ParentItem(_listIndex))
                    Else
                        Return True
                    End If
                Case Else
                    Return False
            End Select
            target = Math.Max(0, Math.Min(vis.Count - 1, target))
            Dim index = vis(target)
            If index = _listIndex Then Return True
            Dim before = SelectedSet()
            _listIndex = index
            If MultiSelect = MultiSelectConstants.memphisMultiSelect AndAlso (mods And Keys.Shift) = Keys.Shift AndAlso _anchor >= 0 Then
                SelectRange(_anchor, index)
            Else
                SelectOnly(index)
                _anchor = index
            End If
            _scrollTo = index
            SyncNow()
            RaiseEvent CaretChange(Me, New _IMpsTreeGridEvents_CaretChangeEvent(index))
            If Not before.SequenceEqual(SelectedSet()) Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            Return True
        End Function

        ''' <summary>Asks for the tooltip of the hovered cell (ToolTipCell) and shows it when not empty.</summary>
        Friend Sub OnCellHover(visRow As Integer, col As Integer)
            Dim vis = VisibleRows()
            Dim index = If(visRow >= 0 AndAlso visRow < vis.Count, vis(visRow), -1)
            If index = _hoverRow AndAlso col = _hoverCol Then Return
            _hoverRow = index
            _hoverCol = col
            Dim text As String = ""
            If index >= 0 AndAlso col >= 0 Then
                Dim e As New _IMpsTreeGridEvents_ToolTipCellEvent(index, CShort(col), "")
                RaiseEvent ToolTipCell(Me, e)
                text = If(e.text, "")
            End If
            ' Shown and hidden directly: Mono's ToolTip arms only when the pointer enters the grid.
            If text = "" Then
                _tip.Hide(_grid)
            Else
                _tip.Show(text, _grid, _grid.PointToClient(Cursor.Position) + New Size(0, 20))
            End If
        End Sub
#End Region

#Region "Editing"
        ''' <summary>Opens a text box over the cell, filled with its text.</summary>
        Public Sub StartEdit(index As Integer, col As Integer)
            If _editor IsNot Nothing AndAlso _editRow = index AndAlso _editCol = col Then Return
            If Row(index) Is Nothing Then Return
            Dim tb As New TextBox() With {.Text = CellText(index, col), .BorderStyle = BorderStyle.FixedSingle}
            AddHandler tb.KeyDown, AddressOf EditorKeyDown
            OpenEditor(tb, index, col)
        End Sub

        ''' <summary>Opens a drop-down list over the cell with Split(list, delimiter), the cell text preselected.</summary>
        Public Sub StartCombo(index As Integer, col As Integer, list As String, delimiter As String)
            If _editor IsNot Nothing AndAlso _editRow = index AndAlso _editCol = col Then Return
            If Row(index) Is Nothing Then Return
            Dim items = If(String.IsNullOrEmpty(delimiter), New String() {If(list, "")}, Split(If(list, ""), delimiter))
            Dim cb As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
            cb.Items.AddRange(items)
            cb.SelectedIndex = Array.IndexOf(items, CellText(index, col))
            AddHandler cb.KeyDown, AddressOf EditorKeyDown
            AddHandler cb.SelectionChangeCommitted, Sub(s, e) If s Is _editor AndAlso Not CType(s, ComboBox).DroppedDown Then CommitEdit()
            AddHandler cb.DropDownClosed, Sub(s, e) If s Is _editor AndAlso CType(s, ComboBox).Text <> _editOriginal Then CommitEdit()
            OpenEditor(cb, index, col)
        End Sub

        Private Sub OpenEditor(ed As Control, index As Integer, col As Integer)
            CloseEditor()
            EnsureShown(index)
            Dim pos = VisibleRows().IndexOf(index)
            Dim rect = If(pos >= 0 AndAlso col < _grid.Columns.Count, _grid.GetCellDisplayRectangle(col, pos, False), Rectangle.Empty)
            If rect.IsEmpty Then rect = New Rectangle(0, _grid.ColumnHeadersHeight, _grid.ClientSize.Width, 20)
            Dim left = If(col = 0, Math.Max(0, TextStart(index, col) - 2), 0)
            ed.Bounds = New Rectangle(rect.X + left, rect.Y, Math.Max(60, rect.Width - left), rect.Height)
            _editor = ed
            _editRow = index
            _editCol = col
            _editOriginal = ed.Text
            _editArmed = False
            AddHandler ed.GotFocus, Sub(s, e) If s Is _editor Then _editArmed = True
            AddHandler ed.LostFocus, AddressOf EditorLostFocus
            ' Enter and Escape go to the editor, not to the grid around it.
            AddHandler ed.PreviewKeyDown, Sub(s, e) e.IsInputKey = e.IsInputKey OrElse e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape
            _grid.Controls.Add(ed)
            ed.BringToFront()
            ' Focus after the current message (a menu that started the edit gives focus back first).
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub()
                                                  If ed Is _editor Then
                                                      ed.Focus()
                                                      Dim tb = TryCast(ed, TextBox)
                                                      If tb IsNot Nothing Then tb.SelectAll()
                                                      Dim cb = TryCast(ed, ComboBox)
                                                      If cb IsNot Nothing Then cb.DroppedDown = True
                                                  End If
                                              End Sub))
            End If
        End Sub

        Private Sub EditorKeyDown(sender As Object, e As KeyEventArgs)
            If sender IsNot _editor Then Return
            If e.KeyCode = Keys.Enter Then
                e.Handled = True : e.SuppressKeyPress = True
                CommitEdit()
            ElseIf e.KeyCode = Keys.Escape Then
                e.Handled = True : e.SuppressKeyPress = True
                CloseEditor()
                _grid.Focus()
            End If
        End Sub

        Private Sub EditorLostFocus(sender As Object, e As EventArgs)
            If sender IsNot _editor OrElse Not _editArmed Then Return
            Dim cb = TryCast(_editor, ComboBox)
            If cb IsNot Nothing AndAlso (cb.DroppedDown OrElse cb.Text = _editOriginal) Then
                If Not cb.DroppedDown Then CloseEditor()
                Return
            End If
            CommitEdit()
        End Sub

        ''' <summary>Closes the editor without AfterEdit.</summary>
        Private Sub CloseEditor()
            Dim ed = _editor
            If ed Is Nothing Then Return
            _editor = Nothing
            ed.Visible = False
            _grid.Controls.Remove(ed)
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf ed.Dispose)) Else ed.Dispose()
        End Sub

        ''' <summary>Closes the editor, raises AfterEdit (cell still holds the old text), stores the text unless cancelled, then PostEdit.</summary>
        Private Sub CommitEdit()
            Dim ed = _editor
            If ed Is Nothing Then Return
            Dim index = _editRow, col = _editCol
            Dim text = ed.Text
            Dim hadFocus = ed.Focused
            CloseEditor()
            If hadFocus Then _grid.Focus()
            Dim a As New _IMpsTreeGridEvents_AfterEditEvent(index, CShort(col), text, False)
            RaiseEvent AfterEdit(Me, a)
            If Not a.cancel Then CellText(index, col) = a.newString
            RaiseEvent PostEdit(Me, New _IMpsTreeGridEvents_PostEditEvent(index, CShort(col)))
            _grid.Invalidate()
        End Sub

        Friend Sub OnGridScroll()
            If _editor IsNot Nothing Then
                If TypeOf _editor Is TextBox Then CommitEdit() Else CloseEditor()
            End If
        End Sub
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The hosted grid: draws from the owner's rows and passes mouse and keys to it.</summary>
        Private Class InnerGrid
            Inherits DataGridView

            Private ReadOnly _owner As AxMpsTreeGrid
            Private _baseMouse As Boolean

            Public Sub New(owner As AxMpsTreeGrid)
                _owner = owner
                DoubleBuffered = True
                [ReadOnly] = True
                AllowUserToAddRows = False
                AllowUserToDeleteRows = False
                AllowUserToResizeRows = False
                AllowUserToOrderColumns = False
                RowHeadersVisible = False
                MultiSelect = False
                EditMode = DataGridViewEditMode.EditProgrammatically
                ShowCellToolTips = False
                StandardTab = True
                BackgroundColor = SystemColors.Window
                BorderStyle = BorderStyle.Fixed3D
                CellBorderStyle = DataGridViewCellBorderStyle.None
                ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                RowTemplate.Height = 18
            End Sub

            Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
                If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                    _owner.PaintCell(e)
                    e.Handled = True
                Else
                    MyBase.OnCellPainting(e)
                End If
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                Dim hit = HitTest(e.X, e.Y)
                _baseMouse = False
                If hit.Type = DataGridViewHitTestType.Cell Then
                    If Not Focused Then Focus()
                    _owner.OnCellMouseDown(hit.RowIndex, hit.ColumnIndex, e.X - hit.ColumnX, e.Button)
                ElseIf hit.Type = DataGridViewHitTestType.None Then
                    If Not Focused Then Focus()
                Else
                    _baseMouse = True
                    MyBase.OnMouseDown(e)
                End If
            End Sub

            Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
                If _baseMouse Then MyBase.OnMouseUp(e)
                _baseMouse = False
            End Sub

            Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            End Sub

            Protected Overrides Sub OnDoubleClick(e As EventArgs)
            End Sub

            Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
                MyBase.OnMouseMove(e)
                Dim hit = HitTest(e.X, e.Y)
                If hit.Type = DataGridViewHitTestType.Cell Then _owner.OnCellHover(hit.RowIndex, hit.ColumnIndex) Else _owner.OnCellHover(-1, -1)
            End Sub

            Protected Overrides Sub OnMouseLeave(e As EventArgs)
                MyBase.OnMouseLeave(e)
                _owner.OnCellHover(-1, -1)
            End Sub

            Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
                If _owner.OnGridKey(e.KeyCode, e.Modifiers) Then
                    e.Handled = True
                Else
                    MyBase.OnKeyDown(e)
                End If
            End Sub

            Protected Overrides Sub OnScroll(e As ScrollEventArgs)
                MyBase.OnScroll(e)
                _owner.OnGridScroll()
            End Sub

            Protected Overrides Sub OnEnter(e As EventArgs)
                MyBase.OnEnter(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnLeave(e As EventArgs)
                MyBase.OnLeave(e)
                Invalidate()
            End Sub
        End Class
    End Class

End Namespace
