' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.

Namespace DevExpress.Utils

    ''' <summary>Colours and font for drawing one element, such as a list row.</summary>
    Public Class AppearanceObjectEx
        Public Property BackColor() As Color = Color.Empty
        Public Property ForeColor() As Color = Color.Empty
        Public Property Font() As Font
    End Class

End Namespace
