' Extends the base button editor so the business layer can bind it, keeping the business object,
' field name, format, target property name and both update modes in fields exposed through
' IBusinessBindable. Assigning a business object at run time hands the control to that object's
' AddToListOfBoundControls, while designer-time assignments only store it. The ShouldSerialize and
' Reset members compare against or restore the starting values, which are OnPropertyChanged for
' both modes and Nothing for the business object.
Imports VelmeNex.StrataFrame.Business
Imports System.ComponentModel.Design
Imports DevExpress
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class ButtonEdit
	Inherits DevExpress.XtraEditors.ButtonEdit
	Implements IBusinessBindable

#Region " Member Variables "
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Stores a property name as plain text, starting as "Text"; nothing here checks that the name
	''' exists on the control.
	''' </summary>
	Private _BindingProperty As String = "Text"
	Private _IgnoreManageUIReadOnlyState As Boolean = False

	'Implements the ControlUpdateMode and DataSourceUpdateMode properties
	Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged

#End Region

#Region "Additional Binding Properties"

	Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
		Get
			Return Me._ControlSourceUpdateMode
		End Get
		Set(ByVal Value As ControlUpdateMode)
			Me._ControlSourceUpdateMode = Value
		End Set
	End Property

	<System.ComponentModel.Description("Determines how the data source will be updated from the interaction with the control."), _
	   System.ComponentModel.Category("StrataFrame: Framework Settings")> _
	Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			Return Me._BindingUpdateMode
		End Get
		Set(ByVal Value As DataSourceUpdateMode)
			Me._BindingUpdateMode = Value
		End Set
	End Property

#End Region

#Region " Implementation of IBoundControl "

	''' <summary>
	''' Reads Enabled directly, so a change to Enabled made anywhere else is reported as the
	''' editable state; setting False disables the whole editor rather than making only its text
	''' read-only.
	''' </summary>
	Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
		Get
			Return Me.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Me.Enabled = Value
		End Set
	End Property

	Public Property BindingField() As String Implements IBusinessBindable.BindingField
		Get
			Return Me._BindingField
		End Get
		Set(ByVal Value As String)
			Me._BindingField = Value
		End Set
	End Property

	Public Property BusinessObject() As Business.BusinessLayerBase Implements IBusinessBindable.BusinessObject
		Get
			Return Me._BusinessObject
		End Get
		Set(ByVal Value As Business.BusinessLayerBase)
			' Each non-Nothing run-time assignment calls AddToListOfBoundControls before the field
			' is stored, even when the same object is assigned again; Nothing, or any value set in
			' the designer, only replaces the field.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then Value.AddToListOfBoundControls(Me)
			Me._BusinessObject = Value
		End Set
	End Property

	Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
		Get
			Return Me._BindingProperty
		End Get
		Set(ByVal Value As String)
			Me._BindingProperty = Value
		End Set
	End Property

	<System.ComponentModel.DefaultValue(False), _
	 System.ComponentModel.Description("When True, the business object does not manage the read-only state of this control."), _
	 System.ComponentModel.Category("StrataFrame: Framework Settings")> _
	 Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
		Get
			Return Me._IgnoreManageUIReadOnlyState
		End Get
		Set(ByVal Value As Boolean)
			Me._IgnoreManageUIReadOnlyState = Value
		End Set
	End Property

	Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
		Get
			Return Me._BindingFormat
		End Get
		Set(ByVal Value As String)
			Me._BindingFormat = Value
		End Set
	End Property

#Region " BindingUpdateMode "

	Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		' True only when the mode differs from OnPropertyChanged, e.g. OnValidation gives True and
		' OnPropertyChanged gives False.
		Return Me._BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged
	End Function

	Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
		Me._BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
	End Sub

#End Region

#Region " ControlSourceUpdateMode "

	Private Sub ResetControlSourceUpdateMode()
		Me._ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Sub

	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return Me._ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
	End Function

#End Region

	Private Function ShouldSerializeBusinessObject() As Boolean
		' True whenever an object is assigned, so the designer writes that assignment into
		' generated code, and the setter registers it when that code runs.
		Return Not Me._BusinessObject Is Nothing
	End Function

	Private Sub ResetBusinessObject()
		' Clears the field only; no call goes back to the previously assigned business object.
		Me._BusinessObject = Nothing
	End Sub
#End Region

End Class
