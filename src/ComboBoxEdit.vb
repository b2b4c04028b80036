' Extends a dropdown editor so it can fill itself from a DataTable or through the framework's list
' population, and bind its selected value to a business object field. Setting DataSource,
' DisplayMember or ValueMember runs PopulateComboBox. It builds the private _Items list of
' display/value pairs once all three are set, then copies the display strings, in order, into the
' editor's own item list. SelectedValue maps the editor's selected position back into _Items.
' Requery goes through the IListControl interface to a shared population helper, and
' InitializeObject calls it during form-load initialization, while BusinessObject and
' ParentContainer register the control with those objects at runtime only.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.Business

Partial Public Class ComboBoxEdit
	Inherits DevExpress.XtraEditors.ComboBoxEdit
	Implements IBusinessBindable, IPopulateOnFormLoad, IListControl, IListDataSource, _
	 IInitializeBusinessObject

#Region " Member Variables "

	''' <summary>
	''' Table the items come from; setting DataSource to Nothing empties both item lists.
	''' </summary>
	Private _DataSource As System.Data.DataTable
	Private _DisplayMember As String = ""
	Private _ValueMember As String = ""
	''' <summary>
	''' Display/value pairs kept parallel to Properties.Items: entry n here describes entry n shown
	''' in the editor.
	''' </summary>
	Private _Items As New ComboBoxItemCollection

	''' <summary>
	''' True only after PopulateComboBox has loaded a table; it goes back to False when DataSource
	''' is set to Nothing.
	''' </summary>
	Private _IsDataBound As Boolean = False
	''' <summary>
	''' Set by InitializeObject once form-load initialization has run for this control.
	''' </summary>
	Private _Loaded As Boolean = False
	Private _PopulationEnumName As String = ""
	Private _PopulationType As ListPopulationType = ListPopulationType.BusinessObject
	Private _PopulationDataSourceSettings As ListPopulationSettings = Nothing
	Private _EnumItemsToOmit() As String = New String() {}
	Private _EnumSeparatePascalCase As Boolean = False
	''' <summary>
	''' Empty display and value; ResetTopMostItem restores this same empty pair, and
	''' ShouldSerializeTopMostItem tests IsEmpty against it.
	''' </summary>
	Private _TopMostItem As New TopMostListItem("", "")
	Private _SortDirection As SortOrder = SortOrder.Ascending
	Private _Sorted As Boolean = True

#End Region

#Region " Properties "

	Public Event ListPopulating(ByVal e As ListPopulatingEventArgs) Implements IListControl.ListPopulating

	''' <summary>
	''' Friend, so code elsewhere in this assembly can raise ListPopulating on this control through
	''' the interface.
	''' </summary>
	Friend Sub RaiseListPopulatingEvent(ByVal e As ListPopulatingEventArgs) Implements IListControl.RaiseListPopulatingEvent
		RaiseEvent ListPopulating(e)
	End Sub

	Public Property EnumItemsToOmit() As String() Implements IListControl.EnumItemsToOmit
		Get
			Return _EnumItemsToOmit
		End Get
		Set(ByVal Value() As String)
			_EnumItemsToOmit = Value
		End Set
	End Property

	Public Property EnumSeparatePascalCase() As Boolean Implements IListControl.EnumSeparatePascalCase
		Get
			Return _EnumSeparatePascalCase
		End Get
		Set(ByVal Value As Boolean)
			_EnumSeparatePascalCase = Value
		End Set
	End Property

	Public Property TopMostItem() As TopMostListItem Implements IListControl.TopMostItem
		Get
			Return _TopMostItem
		End Get
		Set(ByVal Value As TopMostListItem)
			_TopMostItem = Value
		End Set
	End Property

	Public Property SortDirection() As SortOrder Implements IListControl.SortDirection
		Get
			Return _SortDirection
		End Get
		Set(ByVal Value As SortOrder)
			_SortDirection = Value
		End Set
	End Property

	Public Property Sorted() As Boolean Implements IListControl.Sorted
		Get
			Return _Sorted
		End Get
		Set(ByVal Value As Boolean)
			_Sorted = Value
		End Set
	End Property

	Public Property PopulationDataSourceSettings() As ListPopulationSettings Implements IListControl.PopulationDataSourceSettings
		Get
			Return _PopulationDataSourceSettings
		End Get
		Set(ByVal Value As ListPopulationSettings)
			_PopulationDataSourceSettings = Value
		End Set
	End Property

	Public Property PopulationType() As ListPopulationType Implements IListControl.PopulationType
		Get
			Return _PopulationType
		End Get
		Set(ByVal Value As ListPopulationType)
			_PopulationType = Value
		End Set
	End Property

	Public Property PopulationEnumName() As String Implements IListControl.PopulationEnumName
		Get
			Return _PopulationEnumName
		End Get
		Set(ByVal Value As String)
			_PopulationEnumName = Value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overloads Property SelectedValue() As Object
		Get
			' Reads from _Items, not from the editor, so the result is right only while
			' Properties.Items was filled by PushDataSourceItemsToComboDisplay. With pairs
			' (Red,1),(Blue,2) and SelectedIndex 1 this returns 2, and with no selection (-1) it
			' returns Nothing.
			If Me.SelectedIndex >= 0 Then
				Return Me._Items(Me.SelectedIndex).Value
			Else
				Return Nothing
			End If
		End Get
		Set(ByVal Value As Object)
			' Values not in _Items leave the selection unchanged; setting 2 in the example above
			' finds the Blue item and selects its position, 1.
			If Me._Items.ContainsValue(Value) Then
				Me.SelectedIndex = Me._Items.IndexOf(Me._Items(Value))
			ElseIf Me._Items.Count <> 0 Then
			End If
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property IsDataBound() As Boolean
		Get
			Return _IsDataBound
		End Get
	End Property

	<Browsable(False), _
	Description("The items available in the combo box through the DataSource control.  This collection is not populated when using the standard DevExpress Properties.Items property to populate the control.  This is a StrataFrame implementation for added functionality.")> _
	Public ReadOnly Property Items() As ComboBoxItemCollection
		Get
			Return Me._Items
		End Get
	End Property

	Public Property DataSource() As System.Data.DataTable Implements IListDataSource.DataSource
		Get
			Return _DataSource
		End Get
		Set(ByVal Value As System.Data.DataTable)
			' Stored before populating, because PopulateComboBox reads the field.
			_DataSource = Value
			If Value IsNot Nothing Then
				PopulateComboBox()
			Else
				' Clearing empties both _Items and the editor list, so no stale entries stay
				' visible or selectable.
				Me._Items.Clear()
				_IsDataBound = False
				PushDataSourceItemsToComboDisplay()
			End If

		End Set
	End Property

	Public Property DisplayMember() As String Implements IListDataSource.DisplayMember
		Get
			Return _DisplayMember
		End Get
		Set(ByVal Value As String)
			_DisplayMember = Value
			' All three of DataSource, DisplayMember and ValueMember repopulate when set, so they
			' can be set in any order: the list fills when the last of them arrives, and setting
			' one again rebuilds it.
			PopulateComboBox()
		End Set
	End Property

	Public Property ValueMember() As String Implements IListDataSource.ValueMember
		Get
			Return _ValueMember
		End Get
		Set(ByVal Value As String)
			_ValueMember = Value
			PopulateComboBox()
		End Set
	End Property

	Private Function IListControl_ShouldSerializeEnumItemsToOmit() As Boolean Implements IListControl.ShouldSerializeEnumItemsToOmit
		' These pairs keep default values out of designer code. Examples are an empty omit
		' list, an empty top-most item, Ascending order and population type BusinessObject.
		Return Me._EnumItemsToOmit.Length > 0
	End Function

	Private Sub IListControl_ResetEnumItemsToOmit() Implements IListControl.ResetEnumItemsToOmit
		Me._EnumItemsToOmit = New String() {}
	End Sub

	Private Function IListControl_ShouldSerializeTopMostItem() As Boolean Implements IListControl.ShouldSerializeTopMostItem
		Return Not Me._TopMostItem.IsEmpty
	End Function

	Private Sub IListControl_ResetTopMostItem() Implements IListControl.ResetTopMostItem
		Me._TopMostItem = New TopMostListItem("", "")
	End Sub

	Private Function IListControl_ShouldSerializeSortDirection() As Boolean Implements IListControl.ShouldSerializeSortDirection
		Return Me._SortDirection <> SortOrder.Ascending
	End Function

	Private Sub IListControl_ResetSortDirection() Implements IListControl.ResetSortDirection
		Me._SortDirection = SortOrder.Ascending
	End Sub

	Private Function IListControl_ShouldSerializePopulationType() As Boolean Implements IListControl.ShouldSerializePopulationType
		Return Me._PopulationType <> ListPopulationType.BusinessObject
	End Function

	Private Sub IListControl_ResetPopulationType() Implements IListControl.ResetPopulationType
		Me._PopulationType = ListPopulationType.BusinessObject
	End Sub
	''' <summary>
	''' The designer finds private ShouldSerialize/Reset pairs by name; this one writes the settings
	''' only when some are assigned.
	''' </summary>
	Private Function ShouldSerializePopulationDataSourceSettings() As Boolean
		Return Not Me._PopulationDataSourceSettings Is Nothing
	End Function

	Private Sub ResetPopulationDataSourceSettings()
		Me._PopulationDataSourceSettings = Nothing
	End Sub

	''' <summary>
	''' Writes BusinessObject to designer code only when one is assigned; the reset clears it.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not Me._BusinessObject Is Nothing
	End Function

	Private Sub ResetBusinessObject()
		Me._BusinessObject = Nothing
	End Sub

#End Region

#Region " Methods "
	''' <summary>
	''' Does nothing until a table and both member names are present, and an empty member name
	''' counts as missing, so the previous items stay in place until then.
	''' </summary>
	Private Sub PopulateComboBox()
		If _DataSource Is Nothing OrElse _DisplayMember.Length = 0 OrElse _ValueMember.Length = 0 Then
		Else
			PopulateFromDataTable()
			_IsDataBound = True
			PushDataSourceItemsToComboDisplay()
		End If
	End Sub

	Private Sub PopulateFromDataTable()
		Dim vTable As System.Data.DataTable = Me._DataSource
		' Rebuilds from scratch, so repeated calls never pile up duplicate items.
		Me._Items.Clear()
		Dim vRow As System.Data.DataRow
		For Each vRow In vTable.Rows
			' Row order becomes item order. CStr throws on a DBNull display cell, so the display
			' column must hold non-null values, while the value cell is stored as it is, DBNull
			' included.
			Me._Items.Add(New ComboBoxItem(CStr(vRow.Item(_DisplayMember)), vRow.Item(_ValueMember)))
		Next
	End Sub

	Private Sub PushDataSourceItemsToComboDisplay()
		' Collects the display strings first, so the editor's list is replaced by one Clear
		' followed by a single AddRange in _Items order.
		Dim newItems As New List(Of String)
		Dim cbi As ComboBoxItem
		For Each cbi In _Items
			newItems.Add(cbi.Display)
		Next
		Me.Properties.Items.Clear()
		Me.Properties.Items.AddRange(newItems.ToArray)
	End Sub

#End Region

#Region " Business Binding "

	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Name of the property the business binding uses; by default it binds through SelectedValue,
	''' so the field receives the row's value member, not the shown text.
	''' </summary>
	Private _BindingProperty As String = "SelectedValue"
	Private _IgnoreManageUIReadOnlyState As Boolean = False
	Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
	Private _BusinessObjectEvaluated As Boolean = False

	Public Property ControlSourceUpdateMode() As ControlUpdateMode _
	 Implements IBusinessBindable.ControlSourceUpdateMode
		Get
			Return _ControlSourceUpdateMode
		End Get
		Set(ByVal Value As ControlUpdateMode)
			_ControlSourceUpdateMode = Value
		End Set
	End Property

	<Description("Determines how the data source will be updated from the interaction with the control."), _
	Category("StrataFrame: Framework Settings")> _
	Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			Return _BindingUpdateMode
		End Get
		Set(ByVal Value As DataSourceUpdateMode)
			_BindingUpdateMode = Value
		End Set
	End Property

	Public Property BindingEditable() As Boolean _
	 Implements IBusinessBindable.BindingEditable
		Get
			' Editability is the same as Enabled; turning it off disables the whole control.
			Return Me.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Me.Enabled = Value
		End Set
	End Property

	Public Property BindingField() As String _
	 Implements IBusinessBindable.BindingField
		Get
			Return _BindingField
		End Get
		Set(ByVal Value As String)
			_BindingField = Value
		End Set
	End Property

	Public Property BusinessObject() As BusinessLayerBase _
	 Implements IBusinessBindable.BusinessObject, IInitializeBusinessObject.BusinessObject
		Get
			' The defaulting helper runs at most once: the flag is set before the call, so a
			' failure is not retried on later reads. It receives the design-mode flag, the current
			' field and the designer host, which GetService returns as Nothing when the control
			' has no site.
			If Not Me._BusinessObjectEvaluated Then
				Me._BusinessObjectEvaluated = True
				Try
					BusinessBasics.DefaultBusinessObjectToFormPrimary( _
					 Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
				Catch vEx As Exception
					'This will throw an error if the designer is active.  Let's tranquilize it.
				End Try
			End If
			Return Me._BusinessObject
		End Get
		Set(ByVal Value As BusinessLayerBase)
			' Only at runtime, and only for a non-null object, is the control added to the
			' business object's bound-control list; at design time the value is only stored.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then
				Value.AddToListOfBoundControls(Me)
			End If
			Me._BusinessObject = Value
		End Set
	End Property

	Public Property BindingProperty() As String _
	 Implements IBusinessBindable.BindingProperty
		Get
			Return Me._BindingProperty
		End Get
		Set(ByVal Value As String)
			Me._BindingProperty = Value
		End Set
	End Property

	<Category("StrataFrame: Framework Settings"), _
	Description("When True, the business object does not manage the read-only state of this control."), _
	DefaultValue(False)> _
	Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
		Get
			Return _IgnoreManageUIReadOnlyState
		End Get
		Set(ByVal Value As Boolean)
			_IgnoreManageUIReadOnlyState = Value
		End Set
	End Property

	Public Property BindingFormat() As String _
	 Implements IBusinessBindable.BindingFormat
		Get
			Return Me._BindingFormat
		End Get
		Set(ByVal Value As String)
			Me._BindingFormat = Value
		End Set
	End Property

	Private Function IBusinessBindable_ShouldSerializeBindingUpdateMode() As Boolean _
	 Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		Return Not _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	End Function
	Private Sub IBusinessBindable_ResetBindingUpdateMode() _
	 Implements IBusinessBindable.ResetBindingUpdateMode
		_BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	End Sub

	Private Sub ResetControlSourceUpdateMode()
		_ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Sub
	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return Not _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Function

	''' <summary>
	''' Exposed so initialization code can see or reset whether the one-time defaulting in the
	''' BusinessObject getter has happened.
	''' </summary>
	Public Property BusinessObjectEvaluated() As Boolean _
	 Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return _BusinessObjectEvaluated
		End Get
		Set(ByVal Value As Boolean)
			_BusinessObjectEvaluated = Value
		End Set
	End Property

#End Region

#Region " Form Initialization "

	Private _ParentContainer As IContainerControl
	Private _InitializationPriority As Integer = 25
	Private _PopulateOnLoad As PopulateOnLoadOptions = _
	 PopulateOnLoadOptions.UseInheritedDefault

#Region " Form Non-Initialization "
	''' <summary>
	''' Keeps UseInheritedDefault out of designer code; any other choice is written.
	''' </summary>
	Private Sub ResetPopulateOnFormLoad()
		Me._PopulateOnLoad = PopulateOnLoadOptions.UseInheritedDefault
	End Sub
	Private Function ShouldSerializePopulateOnFormLoad() As Boolean
		Return Me._PopulateOnLoad <> PopulateOnLoadOptions.UseInheritedDefault
	End Function

	<Category("StrataFrame: Item Population"), _
	Description("Determines how the population of the list will be handled during the form initialization.")> _
	Public Property PopulateOnLoad() As PopulateOnLoadOptions
		Get
			Return _PopulateOnLoad
		End Get
		Set(ByVal Value As PopulateOnLoadOptions)
			_PopulateOnLoad = Value
		End Set
	End Property

#End Region

#Region " Form Primary Initialization "

	Public Property ParentContainer() As IContainerControl _
	 Implements IInitOnFormLoad.ParentContainer
		Get
			Try
				'If the parent container has not been populated, go looking for it.
				If Me._ParentContainer Is Nothing AndAlso Me.DesignMode Then
					Dim vDesignHost As IDesignerHost = CType( _
					 Me.GetService(GetType(IDesignerHost)), IDesignerHost)
					If Not vDesignHost Is Nothing Then
						' Array.IndexOf gives -1 when the root component's type does not list
						' IContainerControl among its interfaces. In that case, unless the root is
						' this control itself, the designer user is warned and no container is
						' stored.
						If Array.IndexOf(vDesignHost.RootComponent.GetType().GetInterfaces(), _
						 GetType(IContainerControl)) <= -1 AndAlso _
						 Not vDesignHost.RootComponent Is Me Then
							Dim vMessage As String
							vMessage = "The object that the business object has been dropped on must " + _
							 "implement " + vbCrLf
							vMessage += "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
							MsgBox(vMessage, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")
							Me._ParentContainer = Nothing
						Else
							' A control that is itself the design root has no parent container.
							If vDesignHost.RootComponent Is Me Then
								Me._ParentContainer = Nothing
							Else
								Me._ParentContainer = CType( _
								 vDesignHost.RootComponent, IContainerControl)
							End If
						End If
					End If
				End If
			Catch vEx As Exception
			End Try
			' Any failure during the lookup is swallowed, so this returns whatever the field
			' holds, possibly Nothing.
			Return Me._ParentContainer
		End Get
		Set(ByVal Value As IContainerControl)
			' At runtime a non-null container is handed this control for form-load initialization;
			' at design time the value is only stored.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then
				Value.AddObjectToInitOnLoad(Me)
			End If
			Me._ParentContainer = Value
		End Set
	End Property

	Public Property InitializationPriority() As Integer _
	 Implements IInitOnFormLoad.InitializationPriority
		Get
			Return _InitializationPriority
		End Get
		Set(ByVal Value As Integer)
			_InitializationPriority = Value
		End Set
	End Property

	Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

	Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
		RaiseEvent ParentFormLoading()
	End Sub

	Protected Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject
		' Only an explicit PopulateOnLoad choice fills the list here; UseInheritedDefault and the
		' other options do not, and a control with a blank Name is skipped. _Loaded is set in
		' every case.
		If _PopulateOnLoad = PopulateOnLoadOptions.PopulateOnLoad AndAlso _
		 Me.Name.Trim.Length > 0 Then
			Me.Requery()
		End If
		_Loaded = True
	End Sub

#End Region

#End Region

#Region " List Control Methods "

	Public Overloads Sub Requery()
		' Both overloads go through the IListControl interface, so the design-mode check in
		' IListControl_PopulateList applies to them too; with no arguments the ParamArray arrives
		' as an empty array.
		CType(Me, IListControl).PopulateList()
	End Sub

	Public Overloads Sub Requery(ByVal ParamArray Parameters() As Object)
		CType(Me, IListControl).PopulateList(Parameters)
	End Sub

	Private Sub IListControl_PopulateList(ByVal ParamArray Parameters() As Object) _
	 Implements IListControl.PopulateList
		' Population runs only at runtime, handing this control and the caller's parameters to the
		' shared ListControl.PopulateCombo helper.
		If Not Me.DesignMode Then
			ListControl.PopulateCombo(Me, Parameters)
		End If
	End Sub

	''' <summary>
	''' Re-exposes the base editor's update batching on this class; both calls go straight to the
	''' base.
	''' </summary>
	Public Overloads Sub BeginUpdate()
		MyBase.BeginUpdate()
	End Sub

	Public Overloads Sub EndUpdate()
		MyBase.EndUpdate()
	End Sub

#End Region

End Class
