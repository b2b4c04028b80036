Imports DevExpress.Data
Imports VelmeNex.StrataFrame.Base
Imports VelmeNex.StrataFrame.Business

Partial Class BrowseDialogSearchFieldsContainer
    Inherits UserControl

    Friend WithEvents grpContent As GroupControl
    Friend WithEvents pnlContent As DevExpress.XtraEditors.PanelControl

    '====================================================
    '== Initialization code below here
    '====================================================
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BrowseDialogSearchFieldsContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Name = "BrowseDialogSearchFieldsContainer"
        Me.ResumeLayout(False)

    End Sub

End Class
