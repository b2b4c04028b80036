Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A container that initializes the objects registered with it when it loads.
    ''' </summary>
    Public Interface IContainerControl
        Sub AddObjectToInitOnLoad(ByVal InitObject As IInitOnFormLoad)
    End Interface

End Namespace
