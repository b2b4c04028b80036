' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.

Namespace DevExpress.XtraEditors

    ''' <summary>A single-line text box. Binds through Text and TextChanged.</summary>
    Public Class TextEdit
        Inherits TextBox
    End Class

    ''' <summary>A text box; the base of the editors that have buttons.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
    End Class

    ''' <summary>A text box whose text is a link, shown in blue.</summary>
    Public Class HyperLinkEdit
        Inherits ButtonEdit

        Public Sub New()
            MyBase.New()
            Me.ForeColor = System.Drawing.Color.Blue
        End Sub
    End Class

    ''' <summary>A text box with a popup; here the text is edited in place.</summary>
    Public Class PopupContainerEdit
        Inherits ButtonEdit
    End Class

    ''' <summary>A multi-line text box.</summary>
    Public Class MemoEdit
        Inherits TextEdit

        Public Sub New()
            MyBase.New()
            Me.Multiline = True
            Me.AcceptsReturn = True
            Me.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        End Sub
    End Class

    ''' <summary>A multi-line text box for long text.</summary>
    Public Class MemoExEdit
        Inherits MemoEdit
    End Class

    ''' <summary>A check box. Binds through Checked and CheckedChanged.</summary>
    Public Class CheckEdit
        Inherits CheckBox
    End Class

    ''' <summary>A push button with text and an image.</summary>
    Public Class SimpleButton
        Inherits Button
    End Class

    ''' <summary>A number box for any Decimal. Binds through Value and ValueChanged.</summary>
    Public Class SpinEdit
        Inherits NumericUpDown

        Public Sub New()
            MyBase.New()
            Me.Minimum = Decimal.MinValue
            Me.Maximum = Decimal.MaxValue
            Me.DecimalPlaces = 2
        End Sub
    End Class

    ''' <summary>A number box for any Decimal. Binds through Value and ValueChanged.</summary>
    Public Class CalcEdit
        Inherits SpinEdit
    End Class

    ''' <summary>
    ''' Shows a colour swatch and its name (none for an empty colour); a click opens a colour dialog.
    ''' Binds through Color and ColorChanged.
    ''' </summary>
    Public Class ColorEdit
        Inherits Control

        Private _color As System.Drawing.Color = System.Drawing.Color.Empty

        Public Event ColorChanged As EventHandler

        Public Sub New()
            MyBase.New()
            Me.Size = New Size(100, 20)
        End Sub

        Public Property Color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal value As System.Drawing.Color)
                If value = _color Then Return
                _color = value
                Me.Invalidate()
                RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim side As Integer = Math.Max(Me.ClientSize.Height - 4, 1)
            Dim swatch As New Rectangle(2, 2, side, side)
            Using brush As New SolidBrush(_color)
                e.Graphics.FillRectangle(brush, swatch)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, swatch)
            TextRenderer.DrawText(e.Graphics, If(_color.IsEmpty, "", _color.Name), Me.Font, New Point(side + 6, 2), Me.ForeColor)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dialog As New ColorDialog()
                dialog.Color = _color
                If dialog.ShowDialog(Me) = DialogResult.OK Then Me.Color = dialog.Color
            End Using
        End Sub
    End Class

    ''' <summary>Shows an image scaled to fit. Binds through Image and ImageChanged.</summary>
    Public Class PictureEdit
        Inherits Control

        Private _image As Image

        Public Event ImageChanged As EventHandler

        Public Sub New()
            MyBase.New()
            Me.DoubleBuffered = True
            Me.Size = New Size(100, 100)
        End Sub

        ''' <summary>
        ''' Typed Object, so that a binding can hand an empty field (DBNull) to it under Mono; anything
        ''' but an Image shows no image.
        ''' </summary>
        Public Property Image() As Object
            Get
                Return _image
            End Get
            Set(ByVal value As Object)
                If value Is _image Then Return
                _image = TryCast(value, Image)
                Me.Invalidate()
                RaiseEvent ImageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _image Is Nothing OrElse _image.Width = 0 OrElse _image.Height = 0 Then Return
            Dim scale As Double = Math.Min(Me.ClientSize.Width / _image.Width, Me.ClientSize.Height / _image.Height)
            Dim width As Integer = CInt(_image.Width * scale)
            Dim height As Integer = CInt(_image.Height * scale)
            e.Graphics.DrawImage(_image, (Me.ClientSize.Width - width) \ 2, (Me.ClientSize.Height - height) \ 2, width, height)
        End Sub
    End Class

    ''' <summary>
    ''' A group of radio buttons, one per item of Properties.Items. Holds the chosen item's value in
    ''' EditValue; binds through EditValue and EditValueChanged.
    ''' </summary>
    Public Class RadioGroup
        Inherits Panel

        Private _editValue As Object

        Public Event EditValueChanged As EventHandler

        Public Sub New()
            MyBase.New()
            Me.Properties = New Repository.RepositoryItemRadioGroup(Me)
        End Sub

        Public ReadOnly Property Properties() As Repository.RepositoryItemRadioGroup

        Public Property EditValue() As Object
            Get
                Return _editValue
            End Get
            Set(ByVal value As Object)
                If Object.Equals(value, _editValue) Then Return
                _editValue = value
                For Each button As RadioButton In Me.Controls
                    button.Checked = Object.Equals(button.Tag, value)
                Next
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub AddButton(ByVal item As Controls.RadioGroupItem)
            Dim button As New RadioButton With {.Text = item.Description, .Tag = item.Value, .AutoSize = True}
            ' Sized to its caption (Mono's AutoSize keeps at least the default width) and placed after
            ' the previous choice, so that none covers another's circle.
            Dim fit As Size = button.PreferredSize
            button.AutoSize = False
            button.Size = fit
            Dim left As Integer = 4
            If Me.Controls.Count > 0 Then left = Me.Controls(Me.Controls.Count - 1).Right + 2
            button.Location = New Point(left, 2)
            button.Checked = Object.Equals(item.Value, _editValue)
            AddHandler button.CheckedChanged, Sub() If button.Checked Then Me.EditValue = button.Tag
            Me.Controls.Add(button)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>One choice of a RadioGroup: the value it stands for and its caption.</summary>
    Public Class RadioGroupItem
        Public Sub New(ByVal value As Object, ByVal description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public Property Value() As Object
        Public Property Description() As String
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The settings of a RadioGroup: adding an item adds its radio button.</summary>
    Public Class RepositoryItemRadioGroup
        Private ReadOnly _owner As RadioGroup

        Friend Sub New(ByVal owner As RadioGroup)
            _owner = owner
        End Sub

        Public ReadOnly Property Items() As New RadioGroupItemCollection(Me)

        Public Class RadioGroupItemCollection
            Inherits System.Collections.ObjectModel.Collection(Of Controls.RadioGroupItem)

            Private ReadOnly _settings As RepositoryItemRadioGroup

            Friend Sub New(ByVal settings As RepositoryItemRadioGroup)
                _settings = settings
            End Sub

            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Controls.RadioGroupItem)
                MyBase.InsertItem(index, item)
                _settings._owner.AddButton(item)
            End Sub
        End Class
    End Class

End Namespace
