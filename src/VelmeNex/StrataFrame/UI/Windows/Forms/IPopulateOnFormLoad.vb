Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A list control that its parent container can populate when the container loads.
    ''' </summary>
    Public Interface IPopulateOnFormLoad
        Inherits VelmeNex.StrataFrame.UI.IInitOnFormLoad
    End Interface

End Namespace
