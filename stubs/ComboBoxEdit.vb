' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.
Imports System.ComponentModel

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A combo box whose list is Properties.Items. It neither sorts nor binds a data source by
    ''' itself; SelectedIndex picks from Properties.Items and raises SelectedIndexChanged.
    ''' </summary>
    Public Class ComboBoxEdit
        Inherits ComboBox

        Public Sub New()
            MyBase.New()
            Me.Properties = New Repository.RepositoryItemComboBox(Me)
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Properties() As Repository.RepositoryItemComboBox
    End Class

    ''' <summary>A combo box for recently used entries.</summary>
    Public Class MRUEdit
        Inherits ComboBoxEdit
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The settings of a ComboBoxEdit: Items is the list the box shows.</summary>
    Public Class RepositoryItemComboBox
        Private ReadOnly _owner As ComboBox

        Friend Sub New(ByVal owner As ComboBox)
            _owner = owner
        End Sub

        Public ReadOnly Property Items() As ComboBox.ObjectCollection
            Get
                Return _owner.Items
            End Get
        End Property
    End Class

End Namespace
