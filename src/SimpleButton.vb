' Extends the library's button with three framework roles: IBusinessBindable binding settings
' targeting Text, ILocalizable text replacement, and IInitOnFormLoad registration with a parent
' container. At run time, assigning BusinessObject or ParentContainer passes the button to
' AddToListOfBoundControls or AddObjectToInitOnLoad before the value is stored. Localization
' reaches the button through Localization.SetLocalizationOnControl when LocalizationKey is set and
' again when InitializeObject runs. SetLocalization accepts only the Text property. In the
' designer, reading ParentContainer finds the root component through IDesignerHost and adopts it
' when it implements IContainerControl.
#Region " Imports "

Imports System

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization

Imports System.Windows.Forms

#Region "Dev Express"

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

#End Region

Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.UI.Windows.Forms

#End Region

Public Class SimpleButton

    Inherits DevExpress.XtraEditors.SimpleButton

    Implements VelmeNex.StrataFrame.UI.Windows.Forms.IBusinessBindable, _
        VelmeNex.StrataFrame.UI.ILocalizable, _
        VelmeNex.StrataFrame.UI.IInitOnFormLoad

#Region " Implement IBusinessBindable "

#Region " Variables "

    ' Business Object and Property to Bind To
    Private _BusinessObject As VelmeNex.StrataFrame.Business.BusinessLayerBase
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' Binding targets the button caption by default, the same property that localization replaces,
    ''' so a bound value and a localized caption both write Text.
    ''' </summary>
    Private _BindingProperty As String = "Text"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

#End Region

#Region " Properties "

    <Description("Determines how the data source will be updated from the interaction " & _
        "with the control.")> _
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
    ''' Editability maps to Enabled, so a non-editable button cannot be clicked or focused.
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

            ' Registration happens only at run time with a real object; assigning Nothing or a
            ' design-time value just stores it, and the previous object is never notified.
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
    ''' DefaultValue(False) lets the designer handle serialization and reset for this property
    ''' without a ShouldSerialize or Reset pair.
    ''' </summary>
    <Description("When True, the business object does not manage the read-only state of this control.")> _
    <DefaultValue(False)> _
    <Category("StrataFrame: Framework Settings")> _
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
    ''' Returns True only when the mode was changed from OnPropertyChanged, the value
    ''' ResetBindingUpdateMode restores.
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
    ''' This method and ShouldSerializeControlSourceUpdateMode match the ControlSourceUpdateMode
    ''' name, so the Windows Forms designer finds them by reflection and treats OnPropertyChanged as
    ''' the default.
    ''' </summary>
    Private Sub ResetControlSourceUpdateMode()

        _ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged

    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean

        Return (_ControlSourceUpdateMode <> System.Windows.Forms.ControlUpdateMode.OnPropertyChanged)

    End Function

#End Region

    ''' <summary>
    ''' A set business object is written into designer code, and Nothing is omitted;
    ''' ResetBusinessObject clears only the reference.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean

        Return (_BusinessObject IsNot Nothing)

    End Function

    Private Sub ResetBusinessObject()

        _BusinessObject = Nothing

    End Sub

#End Region

#End Region

#End Region

#End Region

#Region " Implement ILocalizable "

#Region " Variables "

    ' Localization
    Private _LocalizationKey As String = ""
    ''' <summary>
    ''' Defaults to "Text", but SetLocalization below checks its PropertyName argument against the
    ''' literal "Text" and never reads this field.
    ''' </summary>
    Private _PropertyToLocalize As String = "Text"

#End Region

#Region " Properties "

    Public Property LocalizationKey() As String _
        Implements VelmeNex.StrataFrame.UI.ILocalizable.LocalizationKey

        Get

            Return _LocalizationKey

        End Get
        Set(ByVal Value As String)

            ' The key is stored before the localization call, so it is already in place when the
            ' button is handed to SetLocalizationOnControl.
            _LocalizationKey = Value

            ' Set the button's text for what language is being used by the current thread
            Try

                ' Skipped in design mode so the designer keeps the caption typed on the surface.
                ' Any exception at run time is swallowed and the current Text stays.
                If Not DesignMode Then

                    Localization.SetLocalizationOnControl(Me)

                End If

            Catch ex As System.Exception

                ' Do Nothing - localization not found - default is used

            End Try

        End Set

    End Property

    Public Property PropertyToLocalize() As String _
        Implements VelmeNex.StrataFrame.UI.ILocalizable.PropertyToLocalize

        Get

            Return _PropertyToLocalize

        End Get
        Set(ByVal Value As String)

            _PropertyToLocalize = Value

        End Set

    End Property

    Public ReadOnly Property HasAdditionalLocalizations() As Boolean _
        Implements VelmeNex.StrataFrame.UI.ILocalizable.HasAdditionalLocalizations

        Get

            ' Always False, so the button declares no localizable properties beyond the one
            ' described by PropertyToLocalize.
            Return False

        End Get

    End Property

#End Region

    ''' <summary>
    ''' Example: SetLocalization("Text", "Save") sets Text to "Save" and returns True, while "text"
    ''' or "Caption" returns False and leaves the button unchanged because String.Equals compares
    ''' ordinally and case-sensitively. A Nothing PropertyName throws NullReferenceException.
    ''' </summary>
    Public Function SetLocalization(ByVal PropertyName As String, _
        ByVal LocalizedText As String) As Boolean _
        Implements VelmeNex.StrataFrame.UI.ILocalizable.SetLocalization

        Dim bReturn As Boolean = False

        ' Set the button's text for what language and country is being used by
        ' the current thread
        If PropertyName.Equals("Text") Then

            bReturn = True

            Me.Text = LocalizedText

        End If

        Return bReturn

    End Function

#End Region

#Region " Implement IInitOnFormLoad "

#Region " Variables "

    ''' <summary>
    ''' Starts as Nothing. At run time it is filled only by the setter; in the designer, the getter
    ''' can fill it from the root component.
    ''' </summary>
    Private _ParentContainer As IContainerControl

#End Region

#Region " Properties "

    Public Property ParentContainer() As IContainerControl _
        Implements IInitOnFormLoad.ParentContainer

        Get

            Try

                ' The lookup runs only while the field is still Nothing and the button sits on a
                ' design surface. Once a container is found, later reads return it directly.
                If _ParentContainer Is Nothing _
                AndAlso DesignMode = True Then

                    Dim host As System.ComponentModel.Design.IDesignerHost
                    Dim message As String

                    ' GetService returns Nothing when the button has no site; in that case the
                    ' host check below is skipped and the field stays Nothing.
                    host = _
                    CType(GetService(GetType( _
                        System.ComponentModel.Design.IDesignerHost)), _
                        IDesignerHost)

                    If host IsNot Nothing Then

                        ' Array.IndexOf over the root component's interface list is an exact-type
                        ' test for IContainerControl; the second condition accepts the case where
                        ' this button is itself the root being designed.
                        If Array.IndexOf( _
                            host.RootComponent.GetType.GetInterfaces, _
                            GetType(IContainerControl)) > -1 OrElse _
                            host.RootComponent Is Me Then

                            ' Good - The business object was dropped onto a form
                            ' that implements the container interface
                            If host.RootComponent Is Me Then

                                ' When the button is the root there is no enclosing form, so the
                                ' container stays Nothing.
                                _ParentContainer = Nothing

                            Else

                                _ParentContainer = CType(host.RootComponent, IContainerControl)

                            End If

                        Else

                            message = "The object that the business object has " & _
                                "been dropped on must implement " & vbCrLf

                            message &= "VelmeNex.StrataFrame.UI.Windows.Forms." & _
                            "IContainerControl."

                            ' The warning appears on every design-time read while the root is
                            ' unsuitable, because the field stays Nothing and the check reruns.
                            MsgBox(message, MsgBoxStyle.Exclamation, _
                                "Invalid StrataFrame Container")

                            _ParentContainer = Nothing

                        End If

                    End If

                End If

            Catch ex As Exception

                ' parent container is not set

            End Try

            ' At run time the getter performs no lookup and returns only what the setter stored;
            ' any exception during the design-time lookup also falls through to here.
            Return _ParentContainer

        End Get
        Set(ByVal Value As IContainerControl)

            If DesignMode = False _
            AndAlso Value IsNot Nothing Then

                ' Registration comes before the field is stored and only for a run-time,
                ' non-Nothing container; assigning the same container twice registers the button
                ' twice.
                Value.AddObjectToInitOnLoad(Me)

            End If

            _ParentContainer = Value

        End Set

    End Property

#End Region
    ''' <summary>
    ''' Defaults to 150 and is stored and returned through IInitOnFormLoad without any range check.
    ''' </summary>
    Private _InitializationPriority As Integer = 150
    Public Property InitializationPriority() As Integer _
        Implements IInitOnFormLoad.InitializationPriority
        Get
            Return _InitializationPriority
        End Get
        Set(ByVal Value As Integer)
            _InitializationPriority = Value
        End Set
    End Property

#Region " Events "
    Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading
#End Region

    ''' <summary>
    ''' RaiseEvent runs any ParentFormLoading handlers synchronously on the caller's thread and does
    ''' nothing when none are attached.
    ''' </summary>
    Private Sub IInitOnFormLoad_RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub

    ''' <summary>
    ''' Unlike the LocalizationKey setter, this call is not wrapped in a Try and is not skipped in
    ''' design mode, so an exception from SetLocalizationOnControl reaches whoever invoked
    ''' initialization.
    ''' </summary>
    Protected Sub InitializeObject()

        Localization.SetLocalizationOnControl(Me)

    End Sub

    ''' <summary>
    ''' Forwards the interface call to the protected method so derived classes can run the same step
    ''' directly.
    ''' </summary>
    Private Sub IInitOnFormLoad_InitializeObject() Implements IInitOnFormLoad.InitializeObject
        Me.InitializeObject()
    End Sub

#End Region

End Class
