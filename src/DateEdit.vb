' Extends a date editor with business-object binding. The constructor sets up a date-time mask, a
' dropdown button and a null date, and the binding members hold the settings a business object
' reads when it binds the control. The BusinessObject getter runs the framework's defaulting
' helper once, and its setter registers the control with a non-null business object at runtime.
' Binding goes through EditValue unless BindingProperty is changed.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.Business

Public Class DateEdit
	Inherits DevExpress.XtraEditors.DateEdit
	Implements IBusinessBindable, IInitializeBusinessObject

	Public Sub New()
		MyBase.New()
		'Business Specific Initialization
		Me.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.Properties.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.Strong
		Me.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
		' EditValue starts at the same moment as NullDate, so a new editor begins in its null
		' state and shows NullText instead of a date.
		Me.Properties.NullDate = "01/01/1800 12:00:00 AM"
		Me.Properties.NullText = "  /  /"
		Me.EditValue = New DateTime(1800, 1, 1, 0, 0, 0)
	End Sub

	Friend WithEvents fProperties As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit

#Region " Business Binding "

	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Binding targets EditValue, so the bound field exchanges the editor's value, which is the
	''' initial 1800 date until another date is set.
	''' </summary>
	Private _BindingProperty As String = "EditValue"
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
			' The flag is set before the defaulting helper runs, so it runs at most once and a
			' failure is not retried; the designer host is Nothing when the control has no site.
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
			' bound-control list; at design time the value is only stored.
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
		' Writes the update mode to designer code only when it differs from OnPropertyChanged, the
		' value the reset restores.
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
	''' Writes BusinessObject to designer code only when one is assigned; the reset clears it.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not Me._BusinessObject Is Nothing
	End Function

	Private Sub ResetBusinessObject()
		Me._BusinessObject = Nothing
	End Sub

	''' <summary>
	''' Lets initialization code see or reset whether the one-time defaulting in the BusinessObject
	''' getter has happened.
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

End Class
