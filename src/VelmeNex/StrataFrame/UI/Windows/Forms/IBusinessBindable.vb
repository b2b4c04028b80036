Imports VelmeNex.StrataFrame.Business
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A control that a business object binds to one of its fields and whose read-only state it
    ''' manages.
    ''' </summary>
    Public Interface IBusinessBindable
        Property BindingEditable() As Boolean
        Property BindingField() As String
        Property BindingFormat() As String
        Property BindingProperty() As String
        Property BindingUpdateMode() As DataSourceUpdateMode
        Property ControlSourceUpdateMode() As ControlUpdateMode
        Property IgnoreManageUIReadOnlyState() As Boolean
        Property BusinessObject() As BusinessLayerBase
        Function ShouldSerializeBindingUpdateMode() As Boolean
        Sub ResetBindingUpdateMode()
    End Interface

End Namespace
