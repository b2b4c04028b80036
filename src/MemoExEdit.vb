' Makes the memo editor with a drop-down text area bindable to a business object, binding its Text
' by default. All binding settings are plain stored values exposed through IBusinessBindable.
' Assigning BusinessObject at run time adds the control to that object's bound-control list. The
' first read of BusinessObject runs a one-time defaulting step whose guard flag is public as
' BusinessObjectEvaluated. The private ShouldSerialize/Reset methods mark OnPropertyChanged and a
' Nothing object as defaults for the designer.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports VelmeNex.StrataFrame.Business

'''<summary>A DevExpress MemoExEdit implementation that is capable of declaratively binding to objects.</summary>
Public Class MemoExEdit
	Inherits DevExpress.XtraEditors.MemoExEdit
	Implements IBusinessBindable, IInitializeBusinessObject

#Region "Property Members"

	''' <summary>
	''' Nothing until assigned or defaulted; ShouldSerializeBusinessObject returns False in that
	''' state.
	''' </summary>
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Text by default, so the text edited in the drop-down area is the bound value.
	''' </summary>
	Private _BindingProperty As String = "Text"
	Private _IgnoreManageUIReadOnlyState As Boolean = False
	Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
	''' <summary>
	''' Records whether the getter's defaulting step has already run.
	''' </summary>
	Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region "Property Overrides"


	''' <summary>
	''' Shown in the property grid, since no Browsable attribute is applied; the private pair
	''' further down treats OnPropertyChanged as its default.
	''' </summary>
	Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
		Get
			Return _ControlSourceUpdateMode
		End Get
		Set(ByVal Value As ControlUpdateMode)
			_ControlSourceUpdateMode = Value
		End Set
	End Property

#End Region
#Region "Property Defaults"

	<Description("Determines how the data source will be updated from the interaction with the control.")> _
	<Category("StrataFrame: Framework Settings")> _
	Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			' Serves the interface's BindingUpdateMode; OnPropertyChanged comes from the field
			' initializer.
			Return _BindingUpdateMode
		End Get
		Set(ByVal Value As DataSourceUpdateMode)
			_BindingUpdateMode = Value
		End Set
	End Property

	<Browsable(False)> _
	Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
		Get
			' Mapped to Enabled, so False disables the editor and its drop-down button rather than
			' making them read-only.
			Return Me.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Me.Enabled = Value
		End Set
	End Property

#End Region
#Region "Property Implementations"

	<Browsable(False)> _
	Public Property BindingField() As String Implements IBusinessBindable.BindingField
		Get
			Return _BindingField
		End Get
		Set(ByVal Value As String)
			_BindingField = Value
		End Set
	End Property

	'''<exclude />
	<Browsable(False)> _
	Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject, IInitializeBusinessObject.BusinessObject
		Get
			'This is to get around a problems with the order designer code is generated.
			If (Not _BusinessObjectEvaluated) Then
				' Marked first so the helper runs at most once, even if it throws or reads this
				' property again.
				_BusinessObjectEvaluated = True
				Try
					' GetService returns Nothing for an unsited control, and CType passes it on
					' unchanged. Any exception from the helper is discarded, and the field is
					' returned either way.
					VelmeNex.StrataFrame.Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
				Catch ex As System.Exception
					'This may swallow exceptions caused by code generated form issues.
				End Try
			End If
			Return _BusinessObject
		End Get
		Set(ByVal Value As BusinessLayerBase)
			' Registration happens only at run time and only for a non-Nothing object; repeating
			' the same assignment repeats the registration.
			If Not (Me.DesignMode) AndAlso Value IsNot Nothing Then
				'Add this control to the list of controls to bind to when the primary is set.
				Value.AddToListOfBoundControls(Me)
			End If
			_BusinessObject = Value
		End Set
	End Property


	<Browsable(False)> _
	Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
		Get
			Return _BindingProperty
		End Get
		Set(ByVal Value As String)
			_BindingProperty = Value
		End Set
	End Property

	''' <summary>
	''' Equal to the initializer, so the designer emits this property only when it is set to True.
	''' </summary>
	<DefaultValue(False)> _
	<Category("StrataFrame: Framework Settings")> _
	<Description("When True, the business object does not manage the read-only state of this control.")> _
	Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
		Get
			Return _IgnoreManageUIReadOnlyState
		End Get
		Set(ByVal Value As Boolean)
			_IgnoreManageUIReadOnlyState = Value
		End Set
	End Property

	<Browsable(False)> _
	Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
		Get
			Return _BindingFormat
		End Get
		Set(ByVal Value As String)
			_BindingFormat = Value
		End Set
	End Property

#End Region
#Region "Property Implementation Hiding Methods"

	''' <summary>
	''' True only when the mode differs from OnPropertyChanged; OnValidation, for instance, gives
	''' True.
	''' </summary>
	Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		If _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Back to the OnPropertyChanged default.
	''' </summary>
	Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
		_BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	End Sub

	Private Sub ResetControlSourceUpdateMode()
		_ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Sub

	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		If _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' A Nothing object is not serialized; ResetBusinessObject sets the field to Nothing and leaves
	''' the evaluated flag as it is.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		If _BusinessObject Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

#End Region
#Region "Non Overriden Property Implementations"

	''' <summary>
	''' Resetting this to False causes the next BusinessObject read to call the defaulting helper
	''' again.
	''' </summary>
	Public Property BusinessObjectEvaluated() As Boolean Implements VelmeNex.StrataFrame.UI.Windows.Forms.IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return _BusinessObjectEvaluated
		End Get
		Set(ByVal Value As Boolean)
			_BusinessObjectEvaluated = Value
		End Set
	End Property

#End Region

End Class
