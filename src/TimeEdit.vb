' Makes the DevExpress time editor bindable to a business layer object by exposing the binding
' settings that the binding interface consumes, with EditValue as the default target property. The
' BusinessObject getter resolves a default object on first read and then sets a flag so the lookup
' is not repeated. Assigning an object at run time adds this control to that object's
' bound-control list. Designer hooks suppress serialization of values still at their defaults.
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI

Public Class TimeEdit
    Inherits DevExpress.XtraEditors.TimeEdit
    Implements IBusinessBindable
    Implements IInitializeBusinessObject

#Region " Member Variables "

    Private _BusinessObject As BusinessLayerBase
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' The bound value goes to EditValue, the editor's typed value, rather than its displayed text.
    ''' </summary>
    Private _BindingProperty As String = "EditValue"
    Private _IgnoreManageUIReadOnlyState As Boolean = False

    ''' <summary>
    ''' OnPropertyChanged is the default for both directions, and the ShouldSerialize and Reset
    ''' members below rely on that value.
    ''' </summary>
    Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

#End Region

    Public Property ControlSourceUpdateMode() As System.Windows.Forms.ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
        Get
            Return _ControlSourceUpdateMode
        End Get
        Set(ByVal Value As System.Windows.Forms.ControlUpdateMode)
            _ControlSourceUpdateMode = Value
        End Set
    End Property

    <System.ComponentModel.Description("Determines how the data source will be updated from the interaction with the control."), _
    System.ComponentModel.Category("StrataFrame: Framework Settings")> _
    Public Property DataSourceUpdateMode() As System.Windows.Forms.DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
        Get
            Return _BindingUpdateMode
        End Get
        Set(ByVal Value As System.Windows.Forms.DataSourceUpdateMode)
            _BindingUpdateMode = Value
        End Set
    End Property

    Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
        Get
            ' Binding editability is the Enabled state, so turning it off disables the editor
            ' entirely.
            Return Me.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.Enabled = Value
        End Set
    End Property

    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get
        Set(ByVal Value As String)
            _BindingField = Value
        End Set
    End Property

    ''' <summary>
    ''' Tells the getter whether the default lookup has already been attempted.
    ''' </summary>
    Private _BusinessObjectEvaluated As Boolean = False
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject, IInitializeBusinessObject.BusinessObject
        Get
            If Not _BusinessObjectEvaluated Then
                ' Marked before the call, so a failed lookup is attempted only once until the flag
                ' is cleared.
                _BusinessObjectEvaluated = True

                Try
                    ' The helper receives the design-mode flag, the current field and the designer
                    ' host obtained through GetService. Exceptions are swallowed, and the getter
                    ' falls through to return the field as it stands.
                    Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
                Catch ex As Exception

                End Try
            End If

            Return _BusinessObject
        End Get
        Set(ByVal Value As BusinessLayerBase)
            ' Registration with the business object is skipped in the designer and for Nothing,
            ' which only clears the field.
            If Me.DesignMode = False AndAlso Not Value Is Nothing Then
                Value.AddToListOfBoundControls(Me)
            End If
            _BusinessObject = Value
        End Set
    End Property

    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal Value As String)
            _BindingProperty = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("StrataFrame: Framework Settings"), _
    System.ComponentModel.Description("When True, the business object does not manage the read-only state of this control.")> _
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get
        Set(ByVal Value As Boolean)
            _IgnoreManageUIReadOnlyState = Value
        End Set
    End Property

    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal Value As String)
            _BindingFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' The designer persists the update mode only when it is not OnPropertyChanged, and
    ''' ResetBindingUpdateMode restores that value.
    ''' </summary>
    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        Return Not _BindingUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    End Function
    Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
        _BindingUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    End Sub
    Private Sub ResetControlSourceUpdateMode()
        _ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
    End Sub
    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
        Return Not _ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
    End Function
    ''' <summary>
    ''' The designer persists the business object only while the field is non-null.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean
        Return Not _BusinessObject Is Nothing
    End Function
    Private Sub ResetBusinessObject()
        _BusinessObject = Nothing
    End Sub

    ''' <summary>
    ''' Clearing this flag to False forces the next BusinessObject read to repeat the default
    ''' lookup.
    ''' </summary>
    Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
        Get
            Return _BusinessObjectEvaluated
        End Get
        Set(ByVal Value As Boolean)
            _BusinessObjectEvaluated = Value
        End Set
    End Property
End Class
