' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevExpress.XtraBars

    ''' <summary>
    ''' Imitates DevExpress toolbars with Windows Forms ToolStrips, unlike DevExpress, which draws
    ''' its own bars. BarManager turns each Bar in Bars into a ToolStrip on Form, with one button
    ''' per link of LinksPersistInfo. It rebuilds a bar whenever that bar's links change, the bar
    ''' joins Bars, or Form is set. Buttons follow their item's Changed event, and a click goes back
    ''' through the link to the item's ItemClick.
    ''' </summary>
    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
    End Enum

    Public Enum BarItemVisibility
        Always
        Never
    End Enum

    Public Enum BarItemPaintStyle
        [Default]
        CaptionGlyph
    End Enum

    Public Enum BarLinkUserDefines
        None
        PaintStyle
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item() As BarItem
    End Class

    ''' <summary>A command shown as a button on each bar that links to it.</summary>
    Public Class BarItem
        Inherits Component

        Private _caption As String = ""
        Private _glyph As Image
        Private _name As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility = BarItemVisibility.Always

        Public Event ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Friend Event Changed As EventHandler

        Public Property Caption() As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                _caption = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Glyph() As Image
            Get
                Return _glyph
            End Get
            Set(ByVal value As Image)
                _glyph = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Id() As Integer

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visibility() As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(ByVal value As BarItemVisibility)
                _visibility = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub RaiseItemClick()
            If Not _enabled OrElse _visibility = BarItemVisibility.Never Then Return
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    ''' <summary>The place of one item on a bar, with how it is drawn.</summary>
    Public Class LinkPersistInfo
        Public Sub New(ByVal item As BarItem, ByVal beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub

        Public Sub New(ByVal userDefines As BarLinkUserDefines, ByVal item As BarItem, ByVal caption As String, _
         ByVal beginGroup As Boolean, ByVal mostRecentlyUsed As Boolean, ByVal visible As Boolean, ByVal width As Integer, _
         Optional ByVal shortcut As Object = Nothing, Optional ByVal paintStyle As BarItemPaintStyle = BarItemPaintStyle.Default)
            Me.Item = item
            Me.BeginGroup = beginGroup
            Me.PaintStyle = paintStyle
        End Sub

        Public ReadOnly Property Item() As BarItem

        ''' <summary>Puts a separator before the item.</summary>
        Public ReadOnly Property BeginGroup() As Boolean

        ''' <summary>CaptionGlyph shows image and caption; otherwise the image alone when there is one.</summary>
        Public ReadOnly Property PaintStyle() As BarItemPaintStyle
    End Class

    ''' <summary>The links of a bar in display order; any change redraws the bar.</summary>
    Public Class LinkPersistInfoCollection
        Inherits Collection(Of LinkPersistInfo)

        Private ReadOnly _bar As Bar

        Friend Sub New(ByVal bar As Bar)
            _bar = bar
        End Sub

        Public Sub AddRange(ByVal links() As LinkPersistInfo)
            For Each link As LinkPersistInfo In links
                MyBase.InsertItem(Me.Count, link)
            Next
            _bar.LinksChanged()
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As LinkPersistInfo)
            MyBase.InsertItem(index, item)
            _bar.LinksChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As LinkPersistInfo)
            MyBase.SetItem(index, item)
            _bar.LinksChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            _bar.LinksChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _bar.LinksChanged()
        End Sub
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization() As Boolean = True
        Public Property DisableClose() As Boolean
        Public Property DisableCustomization() As Boolean
        ''' <summary>
        ''' These options are only stored, and BuildBar reads DrawDragBorder alone, so UseWholeRow
        ''' does not stretch the bar across its row as it does in DevExpress.
        ''' </summary>
        Public Property UseWholeRow() As Boolean
        ''' <summary>Shows the bar's drag grip.</summary>
        Public Property DrawDragBorder() As Boolean = True
    End Class

    ''' <summary>A toolbar: its links are shown by its BarManager as a ToolStrip on the manager's Form.</summary>
    Public Class Bar
        Inherits Component

        Private _manager As BarManager
        Friend Strip As ToolStrip

        Public Sub New()
            MyBase.New()
            Me.LinksPersistInfo = New LinkPersistInfoCollection(Me)
        End Sub

        Public Property BarName() As String = ""
        Public Property DockCol() As Integer
        Public Property DockRow() As Integer
        ''' <summary>
        ''' DockStyle, DockRow and DockCol are kept but ignored, because BuildBar always docks the
        ''' strip at the top of Form, whereas DevExpress places the bar on the named edge, row and
        ''' column.
        ''' </summary>
        Public Property DockStyle() As BarDockStyle = BarDockStyle.Top
        Public Property Text() As String = ""

        Public ReadOnly Property OptionsBar() As New BarOptions()

        Public ReadOnly Property LinksPersistInfo() As LinkPersistInfoCollection

        Public Property Manager() As BarManager
            Get
                Return _manager
            End Get
            Friend Set(ByVal value As BarManager)
                _manager = value
            End Set
        End Property

        Friend Sub LinksChanged()
            If _manager IsNot Nothing Then _manager.BuildBar(Me)
        End Sub
    End Class

    ''' <summary>The bars of a manager; adding a bar gives it its Manager.</summary>
    Public Class BarCollection
        Inherits Collection(Of Bar)

        Private ReadOnly _manager As BarManager

        Friend Sub New(ByVal manager As BarManager)
            _manager = manager
        End Sub

        Public Sub AddRange(ByVal bars() As Bar)
            For Each bar As Bar In bars
                Me.Add(bar)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Bar)
            MyBase.InsertItem(index, item)
            item.Manager = _manager
            _manager.BuildBar(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            _manager.RemoveStrip(Me(index))
            Me(index).Manager = Nothing
            MyBase.RemoveItem(index)
        End Sub
    End Class

    Public Class BarItemCollection
        Inherits Collection(Of BarItem)

        Public Sub AddRange(ByVal items() As BarItem)
            For Each item As BarItem In items
                Me.Add(item)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Shows each bar as a ToolStrip docked at the top of Form: one ToolStripButton per link,
    ''' named after its item, in link order. Buttons follow their items' Caption, Glyph, Enabled
    ''' and Visibility, and a click raises the item's ItemClick.
    ''' </summary>
    Public Class BarManager
        Inherits Component

        Private ReadOnly _watched As New List(Of BarItem)
        Private _form As Control

        Public Sub New()
            MyBase.New()
            Me.Bars = New BarCollection(Me)
        End Sub

        Public ReadOnly Property Bars() As BarCollection

        Public ReadOnly Property Items() As New BarItemCollection()

        Public Property MaxItemId() As Integer

        ''' <summary>The form (or other control) the bars are shown on.</summary>
        Public Property Form() As Control
            Get
                Return _form
            End Get
            Set(ByVal value As Control)
                For Each bar As Bar In Me.Bars
                    RemoveStrip(bar)
                Next
                _form = value
                For Each bar As Bar In Me.Bars
                    BuildBar(bar)
                Next
            End Set
        End Property

        Friend Sub BuildBar(ByVal bar As Bar)
            If _form Is Nothing Then Return
            If bar.Strip Is Nothing Then
                bar.Strip = New ToolStrip()
                bar.Strip.Dock = DockStyle.Top
                _form.Controls.Add(bar.Strip)
            End If
            bar.Strip.Name = bar.BarName
            bar.Strip.Text = bar.Text
            bar.Strip.GripStyle = If(bar.OptionsBar.DrawDragBorder, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            bar.Strip.SuspendLayout()
            bar.Strip.Items.Clear()
            For Each link As LinkPersistInfo In bar.LinksPersistInfo
                If link.Item Is Nothing Then Continue For
                If link.BeginGroup AndAlso bar.Strip.Items.Count > 0 Then bar.Strip.Items.Add(New ToolStripSeparator())
                Dim button As New ToolStripButton()
                button.Tag = link
                AddHandler button.Click, AddressOf ButtonClick
                UpdateButton(button)
                bar.Strip.Items.Add(button)
                If Not _watched.Contains(link.Item) Then
                    _watched.Add(link.Item)
                    AddHandler link.Item.Changed, AddressOf ItemChanged
                End If
            Next
            bar.Strip.ResumeLayout()
        End Sub

        Friend Sub RemoveStrip(ByVal bar As Bar)
            If bar.Strip Is Nothing Then Return
            If bar.Strip.Parent IsNot Nothing Then bar.Strip.Parent.Controls.Remove(bar.Strip)
            bar.Strip.Dispose()
            bar.Strip = Nothing
        End Sub

        Private Shared Sub UpdateButton(ByVal button As ToolStripButton)
            Dim link As LinkPersistInfo = DirectCast(button.Tag, LinkPersistInfo)
            Dim item As BarItem = link.Item
            button.Name = item.Name
            button.Text = item.Caption
            button.Image = item.Glyph
            button.Enabled = item.Enabled
            button.Visible = item.Visibility <> BarItemVisibility.Never
            If link.PaintStyle = BarItemPaintStyle.CaptionGlyph OrElse item.Glyph Is Nothing Then
                button.DisplayStyle = If(item.Glyph Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.ImageAndText)
            Else
                button.DisplayStyle = ToolStripItemDisplayStyle.Image
            End If
        End Sub

        Private Sub ItemChanged(ByVal sender As Object, ByVal e As EventArgs)
            For Each bar As Bar In Me.Bars
                If bar.Strip Is Nothing Then Continue For
                For Each stripItem As ToolStripItem In bar.Strip.Items
                    Dim link As LinkPersistInfo = TryCast(stripItem.Tag, LinkPersistInfo)
                    If link IsNot Nothing AndAlso link.Item Is sender Then UpdateButton(DirectCast(stripItem, ToolStripButton))
                Next
            Next
        End Sub

        Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            DirectCast(DirectCast(sender, ToolStripItem).Tag, LinkPersistInfo).Item.RaiseItemClick()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each bar As Bar In Me.Bars
                    RemoveStrip(bar)
                Next
                For Each item As BarItem In _watched
                    RemoveHandler item.Changed, AddressOf ItemChanged
                Next
                _watched.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
