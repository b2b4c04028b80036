' Makes the multi-line memo editor bindable to a business object, binding its Text by default. The
' properties store the binding settings read through IBusinessBindable. BusinessObject links the
' pieces: assigning it at run time registers the control with the object, and reading it the first
' time runs a defaulting step guarded by BusinessObjectEvaluated. The ShouldSerialize/Reset
' methods keep the OnPropertyChanged modes and a Nothing object out of designer code.
#Region "Imports Statements:"

Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Business


#End Region

#Region "Namespace VelmeNex.StrataFrame.UI.WinForms"
'''<summary>A DevExpress MemoEdit implementation that is capable of declaratively binding to objects.</summary>
Public Class MemoEdit
	Inherits DevExpress.XtraEditors.MemoEdit
	Implements IBusinessBindable, IInitializeBusinessObject

#Region "Field Members:"

	''' <summary>
	''' Nothing means unset; in that state the designer is told not to serialize it.
	''' </summary>
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Text by default, so the whole memo text is the bound value.
	''' </summary>
	Private _BindingProperty As String = "Text"
	Private _IgnoreManageUIReadOnlyState As Boolean = False
	Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
	''' <summary>
	''' False until the BusinessObject getter has run its defaulting step once.
	''' </summary>
	Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region "Property Overrides"


	''' <summary>
	''' Visible in the property grid, since it has no Browsable attribute; the private pair below
	''' defines OnPropertyChanged as its default.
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

#Region "Property Implementations"

	<Category("StrataFrame: Framework Settings")> _
	<Description("Determines how the data source will be updated from the interaction with the control.")> _
	Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			' Surfaces the interface's BindingUpdateMode under the name DataSourceUpdateMode.
			Return _BindingUpdateMode
		End Get
		Set(ByVal Value As DataSourceUpdateMode)
			_BindingUpdateMode = Value
		End Set
	End Property


	<Browsable(False)> _
	Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
		Get
			' Editability is Enabled itself, so turning it off disables the memo, including
			' scrolling, rather than making it read-only.
			Return Me.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Me.Enabled = Value
		End Set
	End Property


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
				' Set ahead of the call so a throwing or re-entrant helper does not run the step
				' again.
				_BusinessObjectEvaluated = True
				Try
					' Passes the design-mode flag, the current field and the designer host, which
					' is Nothing when the control is not sited. Errors are swallowed, so the
					' getter always falls through to return the field.
					VelmeNex.StrataFrame.Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
				Catch ex As System.Exception
					'This may swallow exceptions caused by code generated form issues.
				End Try
			End If
			Return _BusinessObject
		End Get
		Set(ByVal Value As BusinessLayerBase)
			' Runs only outside design mode and for a real object; assigning the same object twice
			' registers the control twice.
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
	''' The attribute value equals the field default, so the designer writes the property only when
	''' it is True.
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

	''' <summary>
	''' Returns True for any mode other than OnPropertyChanged; for example Never gives True.
	''' </summary>
	Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		If _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Resets the mode to OnPropertyChanged, matching the field's starting value.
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
	''' False while no object is assigned, so an unset object produces no designer line.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		If _BusinessObject Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Clears the object but leaves the evaluated flag unchanged.
	''' </summary>
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

#Region  "Non Override Overriden Property Implementations"

	''' <summary>
	''' Setting False makes the next BusinessObject read run the defaulting step again.
	''' </summary>
	Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return _BusinessObjectEvaluated
		End Get
		Set(ByVal Value As Boolean)
			_BusinessObjectEvaluated = Value
		End Set
	End Property

#End Region
   End Class

#End Region
