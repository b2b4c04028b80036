' Extends the base calculator editor with the same IBusinessBindable storage as a plain bound
' editor, and adds IInitializeBusinessObject so an unset business object can be defaulted lazily.
' The first get of BusinessObject passes the design-mode flag, the field and the designer host to
' BusinessBasics.DefaultBusinessObjectToFormPrimary, then returns the field. The
' _BusinessObjectEvaluated flag limits that to once until something resets it through
' BusinessObjectEvaluated. Setting the property at run time passes the control to the assigned
' object's AddToListOfBoundControls.
Imports VelmeNex.StrataFrame.Business
Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class CalcEdit
	Inherits DevExpress.XtraEditors.CalcEdit
	Implements IBusinessBindable, IInitializeBusinessObject

#Region " Member Variables "
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	''' <summary>
	''' Starts as the name "Value" instead of "Text"; overwriting it changes only the stored string.
	''' </summary>
	Private _BindingProperty As String = "Value"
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

	<Description("Determines how the data source will be updated from the interaction with the control."), _
	 Category("StrataFrame: Framework Settings")> _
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
	''' Gets/sets the Enabled property of the control.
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

	Public Property BusinessObject() As Business.BusinessLayerBase Implements IBusinessBindable.BusinessObject, IInitializeBusinessObject.BusinessObject
		Get
			' The flag is set before the call, so an exception swallowed below is not retried on
			' later gets, and a get that re-enters during the call returns the current field
			' instead of looping.
			If Not Me._BusinessObjectEvaluated Then
				Me._BusinessObjectEvaluated = True
				Try
					'Defaults the business object to the <FormPrimary> object
					BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, Me._BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
				Catch ex As Exception
					'<FormPrimary> function not implemented on the form
				End Try
			End If
			' Returns the field whether or not defaulting succeeded, so the result can still be
			' Nothing.
			Return Me._BusinessObject
		End Get
		Set(ByVal Value As Business.BusinessLayerBase)
			' Only a non-Nothing value assigned outside the designer is registered.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then Value.AddToListOfBoundControls(Me)
			' Assigning leaves _BusinessObjectEvaluated as it is; if no get has run yet, the first
			' one passes this assigned value to the defaulting call.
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

	<Description("When True, the business object does not manage the read-only state of this control."), _
	 DefaultValue(False), _
	 Category("StrataFrame: Framework Settings")> _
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
		' Compares with OnPropertyChanged, the mode the field starts with; any other mode reports
		' True.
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
		' False exactly when the mode is back at OnPropertyChanged, which
		' ResetControlSourceUpdateMode restores.
		Return Me._ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
	End Function

#End Region

	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not Me._BusinessObject Is Nothing
	End Function

	Private Sub ResetBusinessObject()
		' Clears only the field and leaves the evaluated flag set, so the next get returns Nothing
		' without running defaulting again unless the flag is reset too.
		Me._BusinessObject = Nothing
	End Sub
#End Region

	''' <summary>
	''' Starts False so the first BusinessObject get performs defaulting; read and written by that
	''' getter and by the BusinessObjectEvaluated property.
	''' </summary>
	Private _BusinessObjectEvaluated As Boolean = False
	''' <summary>
	''' Through IInitializeBusinessObject a caller can mark defaulting as done, or set False so the
	''' next BusinessObject get runs it again.
	''' </summary>
	Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return Me._BusinessObjectEvaluated
		End Get
		Set(ByVal Value As Boolean)
			Me._BusinessObjectEvaluated = Value
		End Set
	End Property

End Class
