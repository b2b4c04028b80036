' Wraps the library's radio group so the business layer can bind its EditValue to a business
' object field, keeping the binding settings behind IBusinessBindable and
' IInitializeBusinessObject. The first read of BusinessObject passes the design-mode flag, the
' stored object and the designer host to BusinessBasics.DefaultBusinessObjectToFormPrimary. It
' then latches _BusinessObjectEvaluated so later reads skip that call. Assigning an object at run
' time passes the control to AddToListOfBoundControls before storing it. The ShouldSerialize and
' Reset members compare or restore values against OnPropertyChanged or Nothing for the designer.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports System.Windows.Forms

#Region " Dev Express "

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

#End Region

Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI.Windows.Forms

#End Region

Public Class RadioGroup

    Inherits DevExpress.XtraEditors.RadioGroup

    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable, _
    VelmeNex.StrataFrame.UI.Windows.Forms.IInitializeBusinessObject

#Region " Implement IBusinessBindable "

#Region " Variables "

    ' Business Object and Property to Bind To
    Private _BusinessObject As VelmeNex.StrataFrame.Business.BusinessLayerBase
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' The default target is EditValue rather than Text, unlike the popup editor and button classes
    ''' that share this code.
    ''' </summary>
    Private _BindingProperty As String = "EditValue"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

#End Region

#Region " Properties "

    <Description("Determines how the data source will be updated from the interaction with the control.")> _
    <Category("StrataFrame: Framework Settings")> _
    Public Property DataSourceUpdateMode() As System.Windows.Forms.DataSourceUpdateMode _
    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BindingUpdateMode

        Get

            Return _BindingUpdateMode

        End Get
        Set(ByVal Value As System.Windows.Forms.DataSourceUpdateMode)

            _BindingUpdateMode = Value

        End Set

    End Property

    ''' <summary>
    ''' Editability maps to Enabled, so a non-editable group also refuses focus and selection
    ''' changes from the user.
    ''' </summary>
    Public Property BindingEditable() As Boolean _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BindingEditable

        Get

            '  No specific "Editable" property, so just use 'enabled' property
            Return Me.Enabled

        End Get
        Set(ByVal Value As Boolean)

            Me.Enabled = Value

        End Set

    End Property

    Public Property BindingField() As String _
    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BindingField

        Get

            Return _BindingField

        End Get
        Set(ByVal Value As String)

            _BindingField = Value

        End Set

    End Property

    ''' <summary>
    ''' This one property satisfies both interfaces, so IBusinessBindable and
    ''' IInitializeBusinessObject callers see the same lazily evaluated value.
    ''' </summary>
    Public Property BusinessObject() As VelmeNex.StrataFrame.Business.BusinessLayerBase _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BusinessObject, VelmeNex.StrataFrame.UI.Windows.Forms.IInitializeBusinessObject.BusinessObject

        Get

            ' The flag is set before the lookup. A read that re-enters this getter during
            ' DefaultBusinessObjectToFormPrimary therefore returns the current field at once, and
            ' a lookup that throws is never retried.
            If _BusinessObjectEvaluated = False Then

                ' Mark the business object as evaluated so that when we exit out of the
                ' call again, we don't keep re-evaluating it again and again (which
                ' happens if it does not get assigned below)
                _BusinessObjectEvaluated = True

                ' detect if this is a primary business object for the form
                Try

                    ' GetService returns Nothing when the control has no site, so outside a
                    ' designer the helper receives no host. Any exception it raises is swallowed
                    ' and the stored value, possibly Nothing, is returned.
                    BusinessBasics. _
                    DefaultBusinessObjectToFormPrimary(DesignMode, _
                    _BusinessObject, _
                    GetService(GetType(System.ComponentModel.Design. _
                        IDesignerHost)))

                Catch ex As Exception

                    ' do nothing

                End Try

            End If

            Return _BusinessObject

        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.BusinessLayerBase)

            ' Only a run-time, non-Nothing assignment is registered. Design-time values are merely
            ' stored, and clearing to Nothing calls nothing on the previous object.
            If DesignMode = False _
            AndAlso Value IsNot Nothing Then

                Value.AddToListOfBoundControls(Me)

            End If

            _BusinessObject = Value

        End Set

    End Property


    Public Property BindingProperty() As String _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BindingProperty

        Get

            Return _BindingProperty

        End Get
        Set(ByVal Value As String)

            _BindingProperty = Value

        End Set

    End Property

    ''' <summary>
    ''' DefaultValue(False) gives the designer its default here, so this property needs no
    ''' ShouldSerialize or Reset method.
    ''' </summary>
    <Category("StrataFrame: Framework Settings")> _
    <Description("When True, the business object does not manage the read-only state of this control.")> _
    <DefaultValue(False)> _
Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get

        Set(ByVal Value As Boolean)
            _IgnoreManageUIReadOnlyState = Value
        End Set
    End Property

    Public Property BindingFormat() As String _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BindingFormat

        Get

            Return _BindingFormat

        End Get
        Set(ByVal Value As String)

            _BindingFormat = Value

        End Set

    End Property

#End Region

#Region " Serialization "

#Region " Binding Inherited UI Form Serialization "

#Region " Not Serialized At Design Time Due To Inheritance "

    ''' <summary>
    ''' True only when the mode differs from the OnPropertyChanged value the field starts with;
    ''' ResetBindingUpdateMode restores that same value.
    ''' </summary>
    Private Function ShouldSerializeBindingUpdateMode() As Boolean _
       Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.ShouldSerializeBindingUpdateMode

        Return (_BindingUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged)

    End Function

    Private Sub ResetBindingUpdateMode() _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.ResetBindingUpdateMode

        _BindingUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged

    End Sub

#Region " Control Source Update Mode "

    Public Property ControlSourceUpdateMode() As System.Windows.Forms.ControlUpdateMode _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.ControlSourceUpdateMode

        Get

            Return _ControlSourceUpdateMode

        End Get
        Set(ByVal value As System.Windows.Forms.ControlUpdateMode)

            _ControlSourceUpdateMode = value

        End Set

    End Property

    ''' <summary>
    ''' Named after ControlSourceUpdateMode, so the Windows Forms designer finds this Reset and the
    ''' ShouldSerialize function below by reflection despite their private scope.
    ''' </summary>
    Private Sub ResetControlSourceUpdateMode()

        _ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean

        Return (_ControlSourceUpdateMode <> System.Windows.Forms.ControlUpdateMode.OnPropertyChanged)

    End Function

#End Region

    ''' <summary>
    ''' A set business object is written to designer code; Nothing counts as the default and is
    ''' omitted.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean

        Return (_BusinessObject IsNot Nothing)

    End Function

    ''' <summary>
    ''' Resetting does not touch _BusinessObjectEvaluated, so a later read does not repeat the
    ''' primary-object lookup unless that flag is cleared too.
    ''' </summary>
    Private Sub ResetBusinessObject()

        _BusinessObject = Nothing

    End Sub

#End Region

#End Region

#End Region

#End Region

#Region " Implement IInitializeBusinessObject "

    ' A variable used for tracking whether the business object has been evaluated to see if this
    ' control is primary or not (to avoid infinite recursion the first time it is evaluated and discovered
    ' to be primary, because the business object will check to see if it needs to be initialized
    ' since this control is primary).
    Private _BusinessObjectEvaluated As Boolean = False

    ''' <summary>
    ''' Setting this back to False makes the next BusinessObject read call
    ''' DefaultBusinessObjectToFormPrimary again; leaving it True keeps the getter a plain field
    ''' read.
    ''' </summary>
    Public Property BusinessObjectEvaluated() As Boolean _
    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IInitializeBusinessObject.BusinessObjectEvaluated

        Get

            Return Me._BusinessObjectEvaluated

        End Get
        Set(ByVal Value As Boolean)

            Me._BusinessObjectEvaluated = Value

        End Set

    End Property

#End Region

End Class
