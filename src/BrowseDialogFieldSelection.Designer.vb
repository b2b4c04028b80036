<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowseDialogFieldSelection
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrowseDialogFieldSelection))
        Me.lstFields = New DevExpress.XtraEditors.CheckedListBoxControl
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl
        Me.cmdMoveUp = New DevExpress.XtraEditors.SimpleButton
        Me.cmdMoveDown = New DevExpress.XtraEditors.SimpleButton
        Me.cmdResetFields = New DevExpress.XtraEditors.SimpleButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.lstFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstFields
        '
        Me.lstFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFields.Items.AddRange(New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Item 1"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Item 2")})
        Me.lstFields.Location = New System.Drawing.Point(0, 0)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(166, 163)
        Me.lstFields.TabIndex = 0
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.lstFields)
        Me.SplitContainerControl1.Panel1.ShowCaption = True
        Me.SplitContainerControl1.Panel1.Text = "Search Fields"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.cmdResetFields)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.cmdMoveDown)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.cmdMoveUp)
        Me.SplitContainerControl1.Panel2.Text = "SplitContainerControl1_Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(261, 185)
        Me.SplitContainerControl1.SplitterPosition = 170
        Me.SplitContainerControl1.TabIndex = 1
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Enabled = False
        Me.cmdMoveUp.Image = CType(resources.GetObject("cmdMoveUp.Image"), System.Drawing.Image)
        Me.cmdMoveUp.Location = New System.Drawing.Point(8, 5)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.Size = New System.Drawing.Size(65, 23)
        Me.cmdMoveUp.TabIndex = 0
        Me.cmdMoveUp.Text = "Up"
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Enabled = False
        Me.cmdMoveDown.Image = CType(resources.GetObject("cmdMoveDown.Image"), System.Drawing.Image)
        Me.cmdMoveDown.Location = New System.Drawing.Point(8, 34)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.Size = New System.Drawing.Size(65, 23)
        Me.cmdMoveDown.TabIndex = 1
        Me.cmdMoveDown.Text = "Down"
        '
        'cmdResetFields
        '
        Me.cmdResetFields.Image = CType(resources.GetObject("cmdResetFields.Image"), System.Drawing.Image)
        Me.cmdResetFields.Location = New System.Drawing.Point(8, 155)
        Me.cmdResetFields.Name = "cmdResetFields"
        Me.cmdResetFields.Size = New System.Drawing.Size(65, 23)
        Me.cmdResetFields.TabIndex = 2
        Me.cmdResetFields.Text = "Reset"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'BrowseDialogFieldSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Name = "BrowseDialogFieldSelection"
        Me.Size = New System.Drawing.Size(261, 185)
        CType(Me.lstFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstFields As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents cmdMoveUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdResetFields As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
