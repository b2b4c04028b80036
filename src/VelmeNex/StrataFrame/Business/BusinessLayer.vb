Imports VelmeNex.StrataFrame.UI.Windows.Forms
Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A business object: its records in a DataTable with a current record, the controls bound to
    ''' that record and an editing state. With no data layer, Save accepts the pending changes into
    ''' the table and Undo rejects them.
    ''' </summary>
    Public Class BusinessLayer
        Inherits BusinessLayerBase

        Private WithEvents _Source As New BindingSource
        Private _BoundControls As New List(Of IBusinessBindable)
        Private _EditingState As BusinessEditingState = BusinessEditingState.NoChanges
        Private _IncludeInFormDelete As Boolean = True

        Public Event EditingStateChanged(ByVal e As EditingStateChangedEventArgs)
        Public Event Navigated(ByVal e As NavigatedEventArgs)

        Public Sub New()
            _Source.DataSource = New DataTable
        End Sub

        ''' <summary>
        ''' The records. Assigning a table makes its first row current.
        ''' </summary>
        Public Property CurrentDataTable() As DataTable
            Get
                Return DirectCast(_Source.DataSource, DataTable)
            End Get
            Set(ByVal Value As DataTable)
                _Source.DataSource = Value
                _Source.Position = 0
            End Set
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _Source.Count
            End Get
        End Property

        Public ReadOnly Property CurrentRowIndex() As Integer
            Get
                Return _Source.Position
            End Get
        End Property

        Public ReadOnly Property CurrentRow() As DataRow
            Get
                Return DirectCast(_Source.Current, DataRowView).Row
            End Get
        End Property

        Public ReadOnly Property EditingState() As BusinessEditingState
            Get
                Return _EditingState
            End Get
        End Property

        ''' <summary>
        ''' True while adding or editing, or while the table holds changes not yet saved.
        ''' </summary>
        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return _EditingState <> BusinessEditingState.NoChanges OrElse CurrentDataTable.Rows.Cast(Of DataRow)().Any(AddressOf IsChanged)
            End Get
        End Property

        ''' <summary>
        ''' A modified record counts only where a value differs from the original one, since showing
        ''' a record through a binding may write its own values back.
        ''' </summary>
        Private Function IsChanged(ByVal Row As DataRow) As Boolean
            If Row.RowState <> DataRowState.Modified Then Return Row.RowState <> DataRowState.Unchanged
            Return CurrentDataTable.Columns.Cast(Of DataColumn)().Any(Function(c) Not Object.Equals(Row(c, DataRowVersion.Original), Row(c, DataRowVersion.Current)))
        End Function

        ''' <summary>
        ''' Whether a form's delete includes this object.
        ''' </summary>
        Public Property IncludeInFormDelete() As Boolean
            Get
                Return _IncludeInFormDelete
            End Get
            Set(ByVal Value As Boolean)
                _IncludeInFormDelete = Value
            End Set
        End Property

#Region " Bound controls "

        Public Overrides Sub AddToListOfBoundControls(ByVal Control As IBusinessBindable)
            Dim target As Control = DirectCast(Control, Control)
            If Not _BoundControls.Contains(Control) Then
                _BoundControls.Add(Control)
                AddHandler target.BindingContextChanged, AddressOf BoundControl_BindingContextChanged
            End If
            ' The binding is made, and the managed read-only state applied, once the control has a
            ' binding context, with the settings it holds then, and again whenever that context changes.
            If target.BindingContext IsNot Nothing Then BindControl(Control)
        End Sub

        ''' <summary>
        ''' Shows the current record again in the bound controls.
        ''' </summary>
        Friend Sub RefreshBoundControls()
            _Source.ResetCurrentItem()
        End Sub

        Private Sub BoundControl_BindingContextChanged(ByVal sender As Object, ByVal e As EventArgs)
            BindControl(DirectCast(sender, IBusinessBindable))
        End Sub

        Private Sub BindControl(ByVal Control As IBusinessBindable)
            Dim target As Control = DirectCast(Control, Control)
            ManageReadOnlyState(Control)
            Dim old As Binding = target.DataBindings(Control.BindingProperty)
            If old IsNot Nothing Then target.DataBindings.Remove(old)
            If Control.BindingField.Length = 0 Then Return
            Dim b As New Binding(Control.BindingProperty, _Source, Control.BindingField, True, Control.BindingUpdateMode)
            b.FormatString = Control.BindingFormat
            b.ControlUpdateMode = Control.ControlSourceUpdateMode
            AddHandler b.Format, AddressOf Binding_Format
            AddHandler b.Parse, AddressOf Binding_Parse
            target.DataBindings.Add(b)
        End Sub

        ''' <summary>
        ''' Applies the binding's format to a value shown as text, and shows an empty field as the
        ''' default of the control's property.
        ''' </summary>
        Private Sub Binding_Format(ByVal sender As Object, ByVal e As ConvertEventArgs)
            Dim b As Binding = DirectCast(sender, Binding)
            If e.Value Is DBNull.Value AndAlso e.DesiredType IsNot GetType(Object) Then
                e.Value = If(e.DesiredType.IsValueType, Activator.CreateInstance(e.DesiredType), Nothing)
            ElseIf b.FormatString.Length > 0 AndAlso e.DesiredType Is GetType(String) AndAlso TypeOf e.Value Is IFormattable Then
                e.Value = DirectCast(e.Value, IFormattable).ToString(b.FormatString, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Writes an empty text back as an empty field where the field holds a value type.
        ''' </summary>
        Private Sub Binding_Parse(ByVal sender As Object, ByVal e As ConvertEventArgs)
            If e.DesiredType.IsValueType AndAlso Object.Equals(e.Value, "") Then e.Value = DBNull.Value
        End Sub

        ''' <summary>
        ''' A bound control is editable only while this object is adding or editing, unless it
        ''' ignores the managed read-only state.
        ''' </summary>
        Private Sub ManageReadOnlyState(ByVal Control As IBusinessBindable)
            If Not Control.IgnoreManageUIReadOnlyState Then Control.BindingEditable = (_EditingState <> BusinessEditingState.NoChanges)
        End Sub

#End Region

#Region " Editing "

        Private Sub SetEditingState(ByVal State As BusinessEditingState)
            _EditingState = State
            For Each c As IBusinessBindable In _BoundControls
                ManageReadOnlyState(c)
            Next
            RaiseEvent EditingStateChanged(New EditingStateChangedEventArgs(Me, State))
        End Sub

        ''' <summary>
        ''' Adds a new record, makes it current and starts adding.
        ''' </summary>
        Public Sub Add()
            _Source.EndEdit()
            Dim row As DataRow = CurrentDataTable.NewRow()
            CurrentDataTable.Rows.Add(row)
            MoveToRow(row)
            SetEditingState(BusinessEditingState.Adding)
        End Sub

        Public Sub Edit()
            SetEditingState(BusinessEditingState.Editing)
        End Sub

        ''' <summary>
        ''' Removes the current record. When OnlyMarkAsDeleted, the removal stays pending until Save
        ''' or Undo.
        ''' </summary>
        Public Sub DeleteCurrentRow(ByVal OnlyMarkAsDeleted As Boolean)
            _Source.EndEdit()
            Dim row As DataRow = CurrentRow
            row.Delete()
            If Not OnlyMarkAsDeleted Then row.AcceptChanges()
            SetEditingState(_EditingState)
        End Sub

        Public Sub Save()
            _Source.EndEdit()
            CurrentDataTable.AcceptChanges()
            SetEditingState(BusinessEditingState.NoChanges)
        End Sub

        Public Sub Undo()
            _Source.CancelEdit()
            CurrentDataTable.RejectChanges()
            _Source.ResetBindings(False)
            SetEditingState(BusinessEditingState.NoChanges)
        End Sub

#End Region

#Region " Navigation "

        Public Sub MoveFirst()
            _Source.MoveFirst()
        End Sub

        Public Sub MovePrevious()
            _Source.MovePrevious()
        End Sub

        Public Sub MoveNext()
            _Source.MoveNext()
        End Sub

        Public Sub MoveLast()
            _Source.MoveLast()
        End Sub

        ''' <summary>
        ''' Makes the given record current.
        ''' </summary>
        Public Sub MoveToRow(ByVal Row As DataRow)
            For i As Integer = 0 To _Source.Count - 1
                If DirectCast(_Source(i), DataRowView).Row Is Row Then _Source.Position = i
            Next
        End Sub

        Private Sub Source_PositionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _Source.PositionChanged
            Dim position As BusinessNavigatedPosition = BusinessNavigatedPosition.Middle
            If _Source.Position <= 0 Then
                position = BusinessNavigatedPosition.First
            ElseIf _Source.Position >= _Source.Count - 1 Then
                position = BusinessNavigatedPosition.Last
            End If
            RaiseEvent Navigated(New NavigatedEventArgs(position))
        End Sub

#End Region

    End Class

End Namespace
