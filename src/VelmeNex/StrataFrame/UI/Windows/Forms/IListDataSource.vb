Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A list control that shows the DisplayMember column of a table and gives the ValueMember
    ''' column as its value.
    ''' </summary>
    Public Interface IListDataSource
        Property DataSource() As System.Data.DataTable
        Property DisplayMember() As String
        Property ValueMember() As String
    End Interface

End Namespace
