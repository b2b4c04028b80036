Imports VelmeNex.StrataFrame.Business
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A control whose business object defaults, on its first read, to the primary business object
    ''' of the form it is designed on.
    ''' </summary>
    Public Interface IInitializeBusinessObject
        Property BusinessObject() As BusinessLayerBase
        Property BusinessObjectEvaluated() As Boolean
    End Interface

End Namespace
