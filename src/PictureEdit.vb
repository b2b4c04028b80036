' Makes the image editor bindable to a business object, binding its Image property by default
' instead of Text. The fields hold binding settings exposed through IBusinessBindable. Run-time
' assignment of BusinessObject registers the control with that object. The first read of
' BusinessObject calls a defaulting helper once, guarded by BusinessObjectEvaluated. The private
' ShouldSerialize/Reset methods keep the OnPropertyChanged modes and a Nothing object out of
' designer code.
#Region "Imports Statements:"

Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Business

#End Region

#Region "Namespace VelmeNex.StrataFrame.UI.WinForms"
'''<summary>A DevExpress PictureEdit that is capable of declaratively binding to objects.</summary>
Public Class PictureEdit
	Inherits DevExpress.XtraEditors.PictureEdit
	Implements IBusinessBindable, IInitializeBusinessObject

#Region "Field Members:"

	''' <summary>
	''' Unset while Nothing; the designer skips it then.
	''' </summary>
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Image is bound by default, so the bound value is the picture object rather than any text.
	''' </summary>
	Private _BindingProperty As String = "Image"
	Private _IgnoreManageUIReadOnlyState As Boolean = False
	Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
	''' <summary>
	''' Becomes True after the BusinessObject getter has attempted its defaulting step once.
	''' </summary>
	Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region "Property Overrides"

	''' <summary>
	''' No Browsable attribute, so it is listed in the property grid; the private pair below defines
	''' OnPropertyChanged as its default.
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
			' Implements the interface's BindingUpdateMode under a different name.
			Return _BindingUpdateMode
		End Get
		Set(ByVal Value As DataSourceUpdateMode)
			_BindingUpdateMode = Value
		End Set
	End Property


	<Browsable(False)> _
	Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
		Get
			' Uses Enabled directly, so False disables the picture editor rather than locking only
			' the image.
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
				' Set before the call, so neither an exception nor a re-entrant read runs the step
				' a second time.
				_BusinessObjectEvaluated = True
				Try
					' The host is Nothing when the control has no site. A failing helper is
					' ignored, so the getter still returns the field below.
					VelmeNex.StrataFrame.Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
				Catch ex As System.Exception
					'This may swallow exceptions caused by code generated form issues.
				End Try
			End If

			Return _BusinessObject
		End Get
		Set(ByVal Value As BusinessLayerBase)
			' Only a non-Nothing object assigned outside design mode is told about the control;
			' assigning it again repeats that call.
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
	''' Matches the False initializer, so only True is persisted.
	''' </summary>
	<DefaultValue(False)> _
	<Description("When True, the business object does not manage the read-only state of this control.")> _
	<Category("StrataFrame: Framework Settings")> _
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

#Region  "Property Implementation Hiding methods"

	''' <summary>
	''' True whenever the mode is not OnPropertyChanged; for example, Never gives True.
	''' </summary>
	Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		If _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Restores OnPropertyChanged, the field's initial value.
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
	''' Returns False when no object is assigned, so nothing is written for it.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		If _BusinessObject Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Clears the object; the evaluated flag keeps its current value.
	''' </summary>
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

#End Region

#Region  "Non Override Overriden Property Implementations"

	''' <summary>
	''' A False value here re-enables the one-time defaulting step on the next BusinessObject read.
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

#End Region
