Imports VelmeNex.StrataFrame.UI.Windows.Forms
Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' An object that its parent container tells and initializes when the container loads, lowest
    ''' InitializationPriority first.
    ''' </summary>
    Public Interface IInitOnFormLoad
        Property ParentContainer() As IContainerControl
        Property InitializationPriority() As Integer
        Event ParentFormLoading()
        Sub RaiseParentFormLoadingEvent()
        Sub InitializeObject()
    End Interface

End Namespace
