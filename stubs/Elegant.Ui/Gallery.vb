' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: image gallery with item categories.

Namespace Elegant.Ui

    Public Class GalleryItem
        Public Sub New(image As Image, text As String, tooltipText As String, categoryName As String)
            Me.Image = image
            Me.Text = If(text, "")
            Me.TooltipText = If(tooltipText, "")
            Me.CategoryName = If(categoryName, "")
        End Sub

        Public Property Image As Image
        Friend Property Text As String
        Public Property TooltipText As String
        Public Property CategoryName As String
    End Class

    Public Class GalleryItemCategory
        Public Sub New(name As String, caption As String, visible As Boolean, collapsed As Boolean, description As String)
            Me.Name = If(name, "")
            Me.Caption = If(caption, "")
            Me.Visible = visible
            Me.Collapsed = collapsed
            Me.Description = If(description, "")
        End Sub

        Friend Property Name As String
        Public Property Caption As String
        Friend Property Visible As Boolean
        Friend Property Collapsed As Boolean
        Friend Property Description As String
    End Class

    Public Class GalleryItemCollection
        Inherits Collection(Of GalleryItem)

        Friend Event Changed As EventHandler

        Public Sub AddRange(items As Object())
            If items Is Nothing Then Return
            For Each o As Object In items
                Add(DirectCast(o, GalleryItem))
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GalleryItem)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As GalleryItem)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class GalleryItemCategoryCollection
        Inherits Collection(Of GalleryItemCategory)

        Public Sub AddRange(categories As GalleryItemCategory())
            If categories Is Nothing Then Return
            For Each c As GalleryItemCategory In categories
                Add(c)
            Next
        End Sub
    End Class

    Public Class GalleryItemClickEventArgs
        Inherits EventArgs

        Private ReadOnly _item As GalleryItem

        Public Sub New(item As GalleryItem)
            _item = item
        End Sub

        Public ReadOnly Property Item As GalleryItem
            Get
                Return _item
            End Get
        End Property
    End Class

    Public Class GallerySelectedItemChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Grid of image items, ItemWidth x ItemHeight each, between MinimumItemsInRowCount and
    ''' MaximumItemsInRowCount to a row, under the caption of each visible category (items of unknown
    ''' categories last); it scrolls when the items do not fit. A click selects an item
    ''' (SelectedItemChanged) and raises ItemClick; the tooltip shows the item's TooltipText. Captions use
    ''' the font of Popup.
    ''' </summary>
    Public Class Gallery
        Inherits WF.ScrollableControl
        Implements ISupportInitialize

        Private Const HeaderHeight As Integer = 20
        Private ReadOnly _items As New GalleryItemCollection()
        Private ReadOnly _categories As New GalleryItemCategoryCollection()
        Private ReadOnly _popup As New PopupMenu()
        Private ReadOnly _tip As New WF.ToolTip()
        Private _selected As GalleryItem
        Private _hot As GalleryItem
        Private _itemWidth As Integer = 64
        Private _itemHeight As Integer = 64
        Private _maxInRow As Integer = 100
        Private _minInRow As Integer = 1
        Private _cells As New List(Of KeyValuePair(Of Object, Rectangle))
        Private _initializing As Boolean

        Public Event ItemClick As EventHandler(Of GalleryItemClickEventArgs)
        Public Event SelectedItemChanged As EventHandler(Of GallerySelectedItemChangedEventArgs)

        Public Sub New()
            SetStyle(WF.ControlStyles.OptimizedDoubleBuffer Or WF.ControlStyles.ResizeRedraw Or
                     WF.ControlStyles.AllPaintingInWmPaint Or WF.ControlStyles.Selectable, True)
            AutoScroll = True
            BackColor = Color.White
            _popup.Owner = Me
            AddHandler _items.Changed, Sub(s, e) Rebuild()
        End Sub

        Public Property Id As String = ""

        Public ReadOnly Property Items As GalleryItemCollection
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property ItemCategories As GalleryItemCategoryCollection
            Get
                Return _categories
            End Get
        End Property

        Public ReadOnly Property Popup As PopupMenu
            Get
                Return _popup
            End Get
        End Property

        Public Property PopupResizeMode As GalleryPopupResizeMode = GalleryPopupResizeMode.None

        Public Property ItemWidth As Integer
            Get
                Return _itemWidth
            End Get
            Set(value As Integer)
                _itemWidth = Math.Max(1, value)
                Rebuild()
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return _itemHeight
            End Get
            Set(value As Integer)
                _itemHeight = Math.Max(1, value)
                Rebuild()
            End Set
        End Property

        Public Property MaximumItemsInRowCount As Integer
            Get
                Return _maxInRow
            End Get
            Set(value As Integer)
                _maxInRow = Math.Max(1, value)
                Rebuild()
            End Set
        End Property

        Public Property MinimumItemsInRowCount As Integer
            Get
                Return _minInRow
            End Get
            Set(value As Integer)
                _minInRow = Math.Max(1, value)
                Rebuild()
            End Set
        End Property

        Public Property SelectedItem As GalleryItem
            Get
                Return _selected
            End Get
            Set(value As GalleryItem)
                If value Is _selected Then Return
                _selected = value
                Invalidate()
                RaiseEvent SelectedItemChanged(Me, New GallerySelectedItemChangedEventArgs())
            End Set
        End Property

        ''' <summary>Cell rectangles (unscrolled) of the category captions and the items.</summary>
        Private Sub Rebuild()
            If _initializing OrElse _items Is Nothing Then Return ' _items is Nothing while still in the base constructor
            _cells = New List(Of KeyValuePair(Of Object, Rectangle))
            Dim cw As Integer = ClientSize.Width
            Dim perRow As Integer = Math.Max(_minInRow, Math.Min(_maxInRow, Math.Max(1, cw \ _itemWidth)))
            Dim y As Integer = 0
            Dim placed As New HashSet(Of GalleryItem)
            Dim place = Sub(list As List(Of GalleryItem))
                            Dim col As Integer = 0
                            For Each it As GalleryItem In list
                                If col = perRow Then
                                    col = 0
                                    y += _itemHeight
                                End If
                                _cells.Add(New KeyValuePair(Of Object, Rectangle)(it, New Rectangle(col * _itemWidth, y, _itemWidth, _itemHeight)))
                                placed.Add(it)
                                col += 1
                            Next
                            If list.Count > 0 Then y += _itemHeight
                        End Sub
            For Each cat As GalleryItemCategory In _categories
                If Not cat.Visible Then Continue For
                Dim list As List(Of GalleryItem) = _items.Where(Function(i) i.CategoryName = cat.Name AndAlso Not placed.Contains(i)).ToList()
                If list.Count = 0 Then Continue For
                _cells.Add(New KeyValuePair(Of Object, Rectangle)(cat, New Rectangle(0, y, Math.Max(cw, perRow * _itemWidth), HeaderHeight)))
                y += HeaderHeight
                If Not cat.Collapsed Then place(list) Else list.ForEach(Sub(i) placed.Add(i))
            Next
            place(_items.Where(Function(i) Not placed.Contains(i) AndAlso
                                   Not _categories.Any(Function(c) c.Name = i.CategoryName AndAlso Not c.Visible)).ToList())
            AutoScrollMinSize = New Size(perRow * _itemWidth, y)
            Invalidate()
        End Sub

        Private Function HitItem(pt As Point) As GalleryItem
            Dim p As New Point(pt.X - AutoScrollPosition.X, pt.Y - AutoScrollPosition.Y)
            For Each kv In _cells
                If TypeOf kv.Key Is GalleryItem AndAlso kv.Value.Contains(p) Then Return DirectCast(kv.Key, GalleryItem)
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Rebuild()
        End Sub

        Protected Overrides Sub OnMouseMove(e As WF.MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim it As GalleryItem = HitItem(e.Location)
            If it IsNot _hot Then
                _hot = it
                _tip.SetToolTip(Me, If(it Is Nothing, Nothing, it.TooltipText))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _hot = Nothing
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As WF.MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> WF.MouseButtons.Left Then Return
            Dim it As GalleryItem = HitItem(e.Location)
            If it Is Nothing Then Return
            Focus()
            SelectedItem = it
            RaiseEvent ItemClick(Me, New GalleryItemClickEventArgs(it))
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim ox As Integer = AutoScrollPosition.X, oy As Integer = AutoScrollPosition.Y
            If _cells Is Nothing Then Return
            Dim capFont As Font = If(_popup.Font, Font)
            For Each kv In _cells
                Dim r As Rectangle = kv.Value
                r.Offset(ox, oy)
                If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                Dim cat As GalleryItemCategory = TryCast(kv.Key, GalleryItemCategory)
                If cat IsNot Nothing Then
                    Using b As New SolidBrush(Theme.Background)
                        g.FillRectangle(b, r)
                    End Using
                    Using f As New Font(capFont, FontStyle.Bold)
                        WF.TextRenderer.DrawText(g, cat.Caption, f, New Rectangle(r.X + 4, r.Y, r.Width - 4, r.Height), Theme.Caption,
                                                 WF.TextFormatFlags.Left Or WF.TextFormatFlags.VerticalCenter Or WF.TextFormatFlags.SingleLine)
                    End Using
                    Continue For
                End If
                Dim it As GalleryItem = DirectCast(kv.Key, GalleryItem)
                If it Is _selected OrElse it Is _hot Then
                    Using b As New SolidBrush(If(it Is _selected, Theme.Pressed, Theme.Hot))
                        g.FillRectangle(b, r)
                    End Using
                End If
                Dim inner As Rectangle = Rectangle.Inflate(r, -4, -4)
                If it.Text <> "" Then inner.Height -= 16
                If it.Image IsNot Nothing AndAlso inner.Width > 0 AndAlso inner.Height > 0 Then
                    Dim s As Double = Math.Min(1.0, Math.Min(inner.Width / it.Image.Width, inner.Height / it.Image.Height))
                    Dim w As Integer = CInt(it.Image.Width * s), h As Integer = CInt(it.Image.Height * s)
                    g.DrawImage(it.Image, inner.X + (inner.Width - w) \ 2, inner.Y + (inner.Height - h) \ 2, w, h)
                End If
                If it.Text <> "" Then
                    WF.TextRenderer.DrawText(g, it.Text, Font, New Rectangle(r.X, r.Bottom - 18, r.Width, 16), ForeColor,
                                             WF.TextFormatFlags.HorizontalCenter Or WF.TextFormatFlags.EndEllipsis)
                End If
                If it Is _selected Then
                    Using p As New Pen(Theme.Border)
                        g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
                    End Using
                End If
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _tip.Dispose()
                _popup.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
