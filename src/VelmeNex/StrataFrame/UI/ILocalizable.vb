Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A control whose PropertyToLocalize takes the text of its LocalizationKey.
    ''' </summary>
    Public Interface ILocalizable
        Property LocalizationKey() As String
        Property PropertyToLocalize() As String
        ReadOnly Property HasAdditionalLocalizations() As Boolean
        Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean
    End Interface

End Namespace
