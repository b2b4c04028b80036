Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Which of a result row's image settings applies: none, the image key or the image index.
    ''' </summary>
    Public Enum ListViewImageKeyOrIndex
        Unspecified
        Key
        Index
    End Enum

End Namespace
