' Extends the base check editor with bindable storage bound by default through the name "Checked",
' with business-object defaulting done lazily on the first get, and adds localization and
' form-load initialization. At run time a ParentContainer assignment passes the control to
' AddObjectToInitOnLoad; InitializeObject, reached through IInitOnFormLoad, then calls
' Localization.SetLocalizationOnControl, which setting LocalizationKey also calls at once outside
' the designer. In the designer, the ParentContainer getter derives the container from the
' designer host's root component and warns when that root cannot serve as one.
Imports VelmeNex.StrataFrame.Business
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class CheckEdit
	Inherits DevExpress.XtraEditors.CheckEdit
	Implements IBusinessBindable, IInitializeBusinessObject, ILocalizable, IInitOnFormLoad

#Region " Member Variables "
	Private _BusinessObject As BusinessLayerBase
	Private _BindingField As String = ""
	Private _BindingFormat As String = ""
	Private _BindingProperty As String = "Checked"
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
	''' Editability is Enabled itself: setting False disables the whole check box, and any other
	''' change to Enabled shows up here.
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
			' Defaulting runs on the first get only; the flag is raised before the call, so a
			' swallowed exception is not retried and a get that re-enters during the call just
			' returns the field.
			If Not Me._BusinessObjectEvaluated Then
				Me._BusinessObjectEvaluated = True
				Try
					'Defaults the business object to the <FormPrimary> object
					BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, Me._BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
				Catch ex As Exception
					'<FormPrimary> function not implemented on the form
				End Try
			End If
			Return Me._BusinessObject
		End Get
		Set(ByVal Value As Business.BusinessLayerBase)
			' Only a non-Nothing value assigned outside the designer is registered.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then Value.AddToListOfBoundControls(Me)
			' The evaluated flag is untouched, so an assignment made before any get is what the
			' first get hands to the defaulting call.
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
		Return Not Me._BusinessObject Is Nothing
	End Function

	''' <summary>
	''' Leaves _BusinessObjectEvaluated set, so a later get returns Nothing without retrying
	''' defaulting until BusinessObjectEvaluated is set False.
	''' </summary>
	Private Sub ResetBusinessObject()
		Me._BusinessObject = Nothing
	End Sub
#End Region

	Private _BusinessObjectEvaluated As Boolean = False
	Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return Me._BusinessObjectEvaluated
		End Get
		Set(ByVal Value As Boolean)
			Me._BusinessObjectEvaluated = Value
		End Set
	End Property

#Region " Localization "

#Region "Public Properties"

	''' <summary>
	''' The field is written before the localization call in the setter, so LocalizationKey already
	''' returns the new key during that call.
	''' </summary>
	Private _LocalizationKey As String = ""
	Public Property LocalizationKey() As String Implements ILocalizable.LocalizationKey
		Get
			Return Me._LocalizationKey
		End Get
		Set(ByVal Value As String)
			Me._LocalizationKey = Value
			' Outside the designer the key is applied at once, and any exception from the call is
			' discarded, leaving the key stored with no error raised; at run time localization can
			' therefore run here and again in InitializeObject on form load.
			Try
				If Not Me.DesignMode Then
					Localization.SetLocalizationOnControl(Me)
				End If
			Catch
			End Try
		End Set
	End Property

	''' <summary>
	''' Defaults to "Text"; SetLocalization compares against that literal rather than this property,
	''' so changing it alone does not widen what SetLocalization accepts.
	''' </summary>
	Private _PropertyToLocalize As String = "Text"
	Public Property PropertyToLocalize() As String Implements ILocalizable.PropertyToLocalize
		Get
			Return Me._PropertyToLocalize
		End Get
		Set(ByVal Value As String)
			Me._PropertyToLocalize = Value
		End Set
	End Property

	' As opposed to a ComboBox which does need to have members initialized
	' This is no need for something that can be expressed as another data type
	' If you have a specific need you should override this behavior in the 
	' control you are using for your specific need
	' In other words don't enable it globally at this level.
	Public ReadOnly Property HasAdditionalLocalizations() As Boolean Implements ILocalizable.HasAdditionalLocalizations
		Get
			Return False ' False in this case
		End Get
	End Property
#End Region

	''' <summary>
	''' Returns True and sets Text only when PropertyName is exactly "Text" by case-sensitive
	''' ordinal comparison, so "text" or "ToolTip" return False and change nothing; PropertyName
	''' must not be Nothing, because Equals is called on it.
	''' </summary>
	Public Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean Implements ILocalizable.SetLocalization
		Dim LocalizationSet As Boolean = False

		If PropertyName.Equals("Text") Then
			LocalizationSet = True
			Me.Text = LocalizedText
		End If

		Return LocalizationSet
	End Function
#End Region

#Region " Form Initialization Order "

#Region " Parent Container "

	Private _ParentContainer As IContainerControl
	Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
		Get
			Try
				' Derivation happens only in the designer and only while the field is empty; at
				' run time the getter returns whatever the setter stored.
				If Me._ParentContainer Is Nothing AndAlso Me.DesignMode Then
					Dim host As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
					If Not host Is Nothing Then
						' Array.IndexOf gives -1 when the root's type lacks IContainerControl; a
						' root that is this control itself skips the warning and goes to the
						' branch below, which still leaves the field Nothing.
						If Array.IndexOf(host.RootComponent.GetType().GetInterfaces(), GetType(IContainerControl)) = -1 AndAlso Not host.RootComponent Is Me Then
							Dim ErrorMessage As String = "The object that the business object has been dropped on must implement " & vbNewLine
							ErrorMessage &= "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
							' Because the field stays Nothing, every later designer get repeats
							' this check and shows the message again.
							MsgBox(ErrorMessage, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")
							Me._ParentContainer = Nothing
						Else
							If host.RootComponent Is Me Then
								Me._ParentContainer = Nothing
							Else
								' Example: a designed form implementing IContainerControl becomes
								' the container, and later designer gets return it without
								' querying the host.
								Me._ParentContainer = CType(host.RootComponent, IContainerControl)
							End If
						End If
					End If
				End If
			Catch ex As Exception
			End Try
			' Any exception in the lookup is discarded, and the current field, possibly Nothing,
			' is returned.
			Return Me._ParentContainer
		End Get
		Set(ByVal Value As IContainerControl)
			' At run time a non-Nothing container receives the control through
			' AddObjectToInitOnLoad before the field is stored; designer and Nothing assignments
			' only store it.
			If Not Me.DesignMode AndAlso Not Value Is Nothing Then Value.AddObjectToInitOnLoad(Me)
			Me._ParentContainer = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Starts at 150; it is only stored and read here, with no range check.
	''' </summary>
	Private _InitializationPriority As Integer = 150
	Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
		Get
			Return Me._InitializationPriority
		End Get
		Set(ByVal Value As Integer)
			Me._InitializationPriority = Value
		End Set
	End Property

	Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

	''' <summary>
	''' Private and bound to the interface member, so the event can be raised only through an
	''' IInitOnFormLoad reference.
	''' </summary>
	Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
		RaiseEvent ParentFormLoading()
	End Sub

	''' <summary>
	''' Protected and not overridable, so subclasses can call it but not replace it; unlike the
	''' LocalizationKey setter it catches nothing, so exceptions reach the caller.
	''' </summary>
	Protected Sub InitializeObject()
		Localization.SetLocalizationOnControl(Me)
	End Sub
	Private Sub InitializeObjectOnFormLoad() Implements IInitOnFormLoad.InitializeObject
		Call Me.InitializeObject()
	End Sub

#End Region

End Class
