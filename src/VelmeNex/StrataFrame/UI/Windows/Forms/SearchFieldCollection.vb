Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The search fields of a browse dialog, in order. Items are found by index or by field name.
    ''' </summary>
    Public Class SearchFieldCollection
        Inherits System.Collections.ObjectModel.Collection(Of SearchFieldItem)

        ''' <summary>
        ''' The first item with the given field name (compared exactly), or Nothing.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal FieldName As String) As SearchFieldItem
            Get
                For Each oItem As SearchFieldItem In Me
                    If oItem.FieldName = FieldName Then Return oItem
                Next
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
