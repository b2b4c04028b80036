Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The texts shown for one result row, one per column in column order.
    ''' </summary>
    Public Class ListViewPopulationColumnValueCollection
        Inherits System.Collections.ObjectModel.Collection(Of String)

    End Class

End Namespace
