' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.
Imports System.ComponentModel

Namespace DevExpress.XtraEditors

    ''' <summary>A bordered panel that can scroll its content.</summary>
    Public Class PanelControl
        Inherits Panel

        Public Sub New()
            MyBase.New()
            Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End Sub
    End Class

    ''' <summary>A container with a caption, Text.</summary>
    Public Class GroupControl
        Inherits GroupBox
    End Class

    ''' <summary>One side of a SplitContainerControl; shows Text as a caption bar when ShowCaption is set.</summary>
    Public Class SplitGroupPanel
        Inherits Panel

        Private _showCaption As Boolean

        Public Property ShowCaption() As Boolean
            Get
                Return _showCaption
            End Get
            Set(ByVal value As Boolean)
                _showCaption = value
                Me.Padding = New Padding(0, If(value, Me.Font.Height + 4, 0), 0, 0)
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _showCaption Then Return
            Dim bar As New Rectangle(0, 0, Me.ClientSize.Width, Me.Padding.Top)
            e.Graphics.FillRectangle(SystemBrushes.ControlDark, bar)
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, bar, SystemColors.ControlLightLight, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub
    End Class

    ''' <summary>Two panels side by side with a movable splitter; SplitterPosition is the width of Panel1.</summary>
    Public Class SplitContainerControl
        Inherits SplitContainer
        Implements ISupportInitialize

        Public Sub New()
            MyBase.New()
            Me.Panel1.Dock = DockStyle.Fill
            Me.Panel2.Dock = DockStyle.Fill
            MyBase.Panel1.Controls.Add(Me.Panel1)
            MyBase.Panel2.Controls.Add(Me.Panel2)
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Panel1() As New SplitGroupPanel()

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Panel2() As New SplitGroupPanel()

        Public Property SplitterPosition() As Integer
            Get
                Return Me.SplitterDistance
            End Get
            Set(ByVal value As Integer)
                Me.SplitterDistance = value
            End Set
        End Property

        Private Sub ISupportInitialize_BeginInit() Implements ISupportInitialize.BeginInit
            Me.SuspendLayout()
        End Sub

        Private Sub ISupportInitialize_EndInit() Implements ISupportInitialize.EndInit
            Me.ResumeLayout()
        End Sub
    End Class

End Namespace
