' Adds business-object binding to the library's popup container editor. The class stores the
' settings that IBusinessBindable exposes: business object, field name, format, target property
' and the two update modes. It does no binding work itself and only holds values that outside code
' reads. Its side effects are two: it hands itself to a newly assigned business object at run
' time, and it maps BindingEditable onto Enabled. The ShouldSerialize and Reset members compare or
' restore each value against its default, so changed settings can be told apart from untouched
' ones.
#Region " Imports "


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

Public Class PopupContainerEdit

    Inherits DevExpress.XtraEditors.PopupContainerEdit

    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable

#Region " Implement IBusinessBindable "

#Region " Variables "

    ' Business Object and Property to Bind To
    Private _BusinessObject As VelmeNex.StrataFrame.Business.BusinessLayerBase
    ''' <summary>
    ''' Name of the business object field to bind; it starts empty, and nothing here checks that it
    ''' names a real field.
    ''' </summary>
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' Control property that receives the bound value; "Text" makes the editor's displayed text the
    ''' target unless changed.
    ''' </summary>
    Private _BindingProperty As String = "Text"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    ''' <summary>
    ''' Both update modes start at OnPropertyChanged, which is the value the ShouldSerialize and
    ''' Reset members below treat as the default.
    ''' </summary>
    Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

#End Region

#Region " Properties "

    <Category("StrataFrame: Framework Settings")> _
    <Description("Determines how the data source will be updated from the interaction with the control.")> _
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
    ''' Editability is expressed through Enabled, so turning it off blocks focus and input for the
    ''' whole editor, not just typing.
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

    Public Property BusinessObject() As VelmeNex.StrataFrame.Business.BusinessLayerBase _
        Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable.BusinessObject

        Get

            Return _BusinessObject

        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.BusinessLayerBase)

            ' Registration happens only at run time with a real object. On the design surface the
            ' value is just stored so the designer can serialize it, and assigning Nothing clears
            ' the field without calling anything on the previous object.
            If DesignMode = False _
            AndAlso Value IsNot Nothing Then

                Value.AddToListOfBoundControls(Me)

            End If

            ' Stored after registration, so assigning the same object twice calls
            ' AddToListOfBoundControls twice.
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
''' DefaultValue(False) lets the designer decide serialization and reset for this property on its
''' own, which is why no ShouldSerialize or Reset pair exists for it.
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
    ''' Returns True only when the mode was changed away from OnPropertyChanged, the field's initial
    ''' value.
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
    ''' ResetControlSourceUpdateMode and ShouldSerializeControlSourceUpdateMode follow the Windows
    ''' Forms naming convention for ControlSourceUpdateMode, so the designer finds them by
    ''' reflection even though they are private; both use OnPropertyChanged as the default.
    ''' </summary>
    Private Sub ResetControlSourceUpdateMode()

        _ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean

        Return (_ControlSourceUpdateMode <> System.Windows.Forms.ControlUpdateMode.OnPropertyChanged)

    End Function

#End Region

    ''' <summary>
    ''' Any assigned business object counts as a value worth writing into designer-generated code;
    ''' Nothing is the default.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean

        Return (_BusinessObject IsNot Nothing)

    End Function

    ''' <summary>
    ''' Clears only the stored reference; unlike the setter, it calls nothing on the business
    ''' object.
    ''' </summary>
    Private Sub ResetBusinessObject()

        _BusinessObject = Nothing

    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
