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
        Inherits TextEdit

        Public Sub New()
            MyBase.New()
            Me.Multiline = True
            Me.AcceptsReturn = True
        End Sub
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
    ''' Shows a colour swatch and its name; a click opens a colour dialog. Binds through Color and
    ''' ColorChanged.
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
            TextRenderer.DrawText(e.Graphics, _color.Name, Me.Font, New Point(side + 6, 2), Me.ForeColor)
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

        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                If value Is _image Then Return
                _image = value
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

    ''' <summary>Holds one chosen value. Binds through EditValue and EditValueChanged.</summary>
    Public Class RadioGroup
        Inherits Control

        Private _editValue As Object

        Public Event EditValueChanged As EventHandler

        Public Property EditValue() As Object
            Get
                Return _editValue
            End Get
            Set(ByVal value As Object)
                If Object.Equals(value, _editValue) Then Return
                _editValue = value
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

End Namespace
