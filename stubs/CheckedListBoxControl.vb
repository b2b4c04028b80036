' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.
Imports System.ComponentModel

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A checked list showing Items. When an item's check state changes, by a click or through
    ''' the item's CheckState, the item is updated first and ItemCheck is raised after. Adding
    ''' items does not raise ItemCheck. A disabled item cannot be toggled in the list.
    ''' </summary>
    Public Class CheckedListBoxControl
        Inherits CheckedListBox
        Implements ISupportInitialize

        Private _mirroring As Boolean

        Public Shadows Event ItemCheck As XtraEditors.Controls.ItemCheckEventHandler

        ''' <summary>
        ''' Unlike DevExpress, whose CheckedListBoxControl is not built on the Windows Forms
        ''' CheckedListBox, this stub inherits that class and mirrors its own Items collection into
        ''' the base Items, so the base class's members remain reachable on it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Items = New XtraEditors.Controls.CheckedListBoxItemCollection(Me)
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Items() As XtraEditors.Controls.CheckedListBoxItemCollection

        Private Sub ISupportInitialize_BeginInit() Implements ISupportInitialize.BeginInit
            Me.BeginUpdate()
        End Sub

        Private Sub ISupportInitialize_EndInit() Implements ISupportInitialize.EndInit
            Me.EndUpdate()
        End Sub

        Friend Sub ItemInserted(ByVal index As Integer, ByVal item As XtraEditors.Controls.CheckedListBoxItem)
            _mirroring = True
            MyBase.Items.Insert(index, item)
            MyBase.SetItemCheckState(index, item.CheckState)
            _mirroring = False
        End Sub

        Friend Sub ItemRemoved(ByVal index As Integer)
            MyBase.Items.RemoveAt(index)
        End Sub

        Friend Sub ItemsCleared()
            MyBase.Items.Clear()
        End Sub

        Friend Sub ItemStateSet(ByVal index As Integer, ByVal item As XtraEditors.Controls.CheckedListBoxItem)
            _mirroring = True
            MyBase.SetItemCheckState(index, item.CheckState)
            _mirroring = False
            RaiseEvent ItemCheck(Me, New XtraEditors.Controls.ItemCheckEventArgs(index, item.CheckState))
        End Sub

        Protected Overrides Sub OnItemCheck(ByVal ice As System.Windows.Forms.ItemCheckEventArgs)
            MyBase.OnItemCheck(ice)
            If _mirroring Then Return
            Dim item As XtraEditors.Controls.CheckedListBoxItem = Me.Items(ice.Index)
            If Not item.Enabled Then
                ice.NewValue = ice.CurrentValue
                Return
            End If
            item.SetCheckState(ice.NewValue)
            RaiseEvent ItemCheck(Me, New XtraEditors.Controls.ItemCheckEventArgs(ice.Index, ice.NewValue))
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Delegate Sub ItemCheckEventHandler(ByVal sender As Object, ByVal e As ItemCheckEventArgs)

    ''' <summary>Tells which item changed and its new check state.</summary>
    Public Class ItemCheckEventArgs
        Inherits EventArgs

        Public Sub New(ByVal index As Integer, ByVal state As CheckState)
            Me.Index = index
            Me.State = state
        End Sub

        Public ReadOnly Property Index() As Integer

        Public ReadOnly Property State() As CheckState
    End Class

    ''' <summary>One entry of a checked list: a value, its check state and whether it can be toggled.</summary>
    Public Class CheckedListBoxItem
        Private _checkState As CheckState
        Friend Owner As CheckedListBoxItemCollection

        Public Sub New(ByVal value As Object, Optional ByVal checkState As CheckState = CheckState.Unchecked, Optional ByVal enabled As Boolean = True)
            Me.Value = value
            _checkState = checkState
            Me.Enabled = enabled
        End Sub

        Public Property Value() As Object
        Public Property Enabled() As Boolean

        Public Property CheckState() As CheckState
            Get
                Return _checkState
            End Get
            Set(ByVal value As CheckState)
                If value = _checkState Then Return
                _checkState = value
                If Owner IsNot Nothing Then Owner.StateChanged(Me)
            End Set
        End Property

        Friend Sub SetCheckState(ByVal value As CheckState)
            _checkState = value
        End Sub

        Public Overrides Function ToString() As String
            Return Convert.ToString(Me.Value)
        End Function
    End Class

    ''' <summary>
    ''' The items of a checked list, in order. One made with New stands alone; the one of a
    ''' CheckedListBoxControl keeps the list on screen in step.
    ''' </summary>
    Public Class CheckedListBoxItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of CheckedListBoxItem)

        Private ReadOnly _control As CheckedListBoxControl

        Public Sub New()
            MyBase.New()
        End Sub

        Friend Sub New(ByVal control As CheckedListBoxControl)
            MyBase.New()
            _control = control
        End Sub

        Public Overloads Function Add(ByVal value As Object, ByVal checkState As CheckState) As Integer
            Return Add(value, checkState, True)
        End Function

        Public Overloads Function Add(ByVal value As Object, ByVal checkState As CheckState, ByVal enabled As Boolean) As Integer
            Me.Add(New CheckedListBoxItem(value, checkState, enabled))
            Return Me.Count - 1
        End Function

        Public Sub AddRange(ByVal items() As CheckedListBoxItem)
            For Each item As CheckedListBoxItem In items
                Me.Add(item)
            Next
        End Sub

        Friend Sub StateChanged(ByVal item As CheckedListBoxItem)
            If _control IsNot Nothing Then _control.ItemStateSet(Me.IndexOf(item), item)
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As CheckedListBoxItem)
            MyBase.InsertItem(index, item)
            item.Owner = Me
            If _control IsNot Nothing Then _control.ItemInserted(index, item)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As CheckedListBoxItem)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            If Me(index).Owner Is Me Then Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            If _control IsNot Nothing Then _control.ItemRemoved(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As CheckedListBoxItem In Me
                If item.Owner Is Me Then item.Owner = Nothing
            Next
            MyBase.ClearItems()
            If _control IsNot Nothing Then _control.ItemsCleared()
        End Sub
    End Class

End Namespace
