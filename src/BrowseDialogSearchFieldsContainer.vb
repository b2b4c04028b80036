' Builds a fill-docked, auto-scrolling panel holding a "Search Criteria" group box, and exposes
' the group box through FieldPanel.
Imports DevExpress.Data
Imports VelmeNex.StrataFrame.Base
Imports VelmeNex.StrataFrame.Business

Public Class BrowseDialogSearchFieldsContainer

    Public ReadOnly Property FieldPanel() As System.Windows.Forms.Control
        Get
            Return grpContent
        End Get
    End Property

    Public Sub New(ByVal BrowseForm As BrowseDialogWindow)

        pnlContent = New DevExpress.XtraEditors.PanelControl
        pnlContent.AutoScroll = True
        ' The 10-pixel bottom padding leaves space below the group box when scrolled to the end.
        pnlContent.Padding = New Padding(0, 0, 0, 10)
        Me.Controls.Add(pnlContent)
        pnlContent.Dock = DockStyle.Fill

        grpContent = New GroupControl
        grpContent.Text = "Search Criteria"
        pnlContent.Controls.Add(grpContent)

    End Sub

    ''' <summary>
    ''' Scrolling repaints the parent control, so Parent must be set by then.
    ''' </summary>
    Private Sub pnlContent_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles pnlContent.Scroll
        Me.Parent.Refresh()
    End Sub

End Class
