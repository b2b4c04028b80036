' Declares an empty IconFinder class in the forms namespace, with no members.
Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    Public Class IconFinder

    End Class

End Namespace
