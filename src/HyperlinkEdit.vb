' Wraps the hyperlink editor so it can be bound to a business object through IBusinessBindable and
' IInitializeBusinessObject. The properties only hold binding settings: the field name, the
' control property, the format, the two update modes and the read-only opt-out. At run time,
' assigning BusinessObject registers the control with that object through
' AddToListOfBoundControls. The first read of BusinessObject runs a one-time defaulting step,
' guarded by the BusinessObjectEvaluated flag. The ShouldSerialize/Reset methods keep default
' values out of designer-generated code.
Imports System.Windows.Forms.Design
Imports VelmeNex.StrataFrame.Business
Imports System.ComponentModel
Imports System.ComponentModel.Design

'''<summary>A DevExpress HyperlinkEdit that is capable of declaratively binding to objects.</summary>
Public Class HyperLinkEdit
    Inherits DevExpress.XtraEditors.HyperLinkEdit
    Implements IBusinessBindable
    Implements IInitializeBusinessObject

#Region " Field Members "

    ''' <summary>
    ''' The bound object. It stays Nothing until assigned or defaulted, and
    ''' ShouldSerializeBusinessObject treats Nothing as "not set", so no designer code is written
    ''' for it.
    ''' </summary>
    Private _BusinessObject As BusinessLayerBase
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' Names the control property that takes part in the binding. It defaults to Text, so the
    ''' hyperlink's displayed text carries the bound value unless this is changed.
    ''' </summary>
    Private _BindingProperty As String = "Text"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    ''' <summary>
    ''' One-shot flag for the defaulting step in the BusinessObject getter. False means the next
    ''' read runs the step; it is exposed as BusinessObjectEvaluated so callers can reset or preset
    ''' it.
    ''' </summary>
    Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region " Property Overrides "

#Region " ControlSourceUpdateMode Property "

''' <summary>
''' Only stored here. Browsable(False) hides it from the property grid, while the
''' ShouldSerialize/Reset pair below lets the designer skip and restore the OnPropertyChanged
''' default.
''' </summary>
<Browsable(False)> _
Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
Get
Return _ControlSourceUpdateMode
End Get
Set(ByVal Value As ControlUpdateMode)
_ControlSourceUpdateMode = Value
End Set
End Property

#End Region

#End Region

#Region " Property Defaults "

#Region " DataSourceUpdateMode Property "

''' <summary>Defaults the DataSourceUpdateMode property to OnPropertyChanged.</summary>
<Category("StrataFrame: Framework Settings")> _
<Description("Determines how the data source will be updated from the interaction with the control.")> _
Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
Get
' Exposed to the interface under the name BindingUpdateMode; OnPropertyChanged is the starting
' value from the field initializer.
Return _BindingUpdateMode
End Get
Set(ByVal value As DataSourceUpdateMode)
_BindingUpdateMode = value
End Set
End Property

#End Region

#Region " BindingEditable Property "

''' <summary>
''' Editability is mapped onto Enabled, so setting False disables the whole control rather than
''' making it read-only. Reading returns the current Enabled state, whatever last set it.
''' </summary>
<Browsable(False)> _
Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
Get
Return Me.Enabled
End Get
Set(ByVal value As Boolean)
Me.Enabled = value
End Set
End Property

#End Region

#End Region

#Region " Property Implementations "

#Region " BindingField Property "

    <Browsable(False)> _
    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get
        Set(ByVal Value As String)
            _BindingField = Value
        End Set
    End Property

#End Region

#Region " BusinessObject Property "
    '''<exclude />
    <Browsable(False)> _
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject, IInitializeBusinessObject.BusinessObject
        Get
            'This is to get around a problems with the order designer code is generated.
            If (Not _BusinessObjectEvaluated) Then
                ' Set before the helper runs, so a helper that throws, or that reads this property
                ' again, does not start the step a second time.
                _BusinessObjectEvaluated = True
                Try
                    ' Hands the helper the design-mode flag, the current field and the designer
                    ' host. GetService gives Nothing when the control is not sited, and CType
                    ' passes that through. Any exception is swallowed, so the getter still returns
                    ' the field.
                    VelmeNex.StrataFrame.Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
                Catch ex As System.Exception
                    'This may swallow exceptions caused by code generated form issues.
                End Try
            End If
            Return _BusinessObject
        End Get
        Set(ByVal Value As BusinessLayerBase)
            ' A non-Nothing object is registered only outside design mode, and before it is
            ' stored. Assigning the same object twice calls AddToListOfBoundControls twice.
            If Not (Me.DesignMode) AndAlso Value IsNot Nothing Then
                'Add this control to the list of controls to bind to when the primary is set.
                Value.AddToListOfBoundControls(Me)
            End If
            _BusinessObject = Value
        End Set
    End Property

#End Region

#Region " ControlSourceProperty Property "

    <Browsable(False)> _
    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal Value As String)
            _BindingProperty = Value
        End Set
    End Property

#End Region

#Region " IgnoreManageUIReadOnlyState Property "
    ''' <summary>
    ''' DefaultValue(False) matches the field initializer, so the designer writes this property only
    ''' when it is True.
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

#End Region

#Region " BindingFormat Property "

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

#End Region

#Region " Property Implementation Hiding Methods "

#Region " ShouldSerializeBindingUpdateMode "

    ''' <summary>
    ''' Reachable through IBusinessBindable. Returns True only when the mode differs from
    ''' OnPropertyChanged; for example Never gives True and OnPropertyChanged gives False.
    ''' </summary>
    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        If _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Restores the same value the field starts with.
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
    ''' Paired by name with BusinessObject, so a Nothing object is left out of designer code.
    ''' ResetBusinessObject clears the object but leaves the evaluated flag as it is.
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

#End Region

#Region " Non Overriden Property Implementations "

#Region " BindingAlternateField Property Implementation "

''' <summary>
''' Setting this to False makes the next BusinessObject read run the defaulting step again; setting
''' it to True beforehand skips the step.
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

#End Region

End Class
