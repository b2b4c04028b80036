Imports System.Collections.ObjectModel
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' One entry of a combo box: the text shown and the value it stands for.
    ''' </summary>
    Public Class ComboBoxItem

        Private _Display As String
        Private _Value As Object

        Public Sub New(ByVal Display As String, ByVal Value As Object)
            _Display = Display
            _Value = Value
        End Sub

        Public Property Display() As String
            Get
                Return _Display
            End Get
            Set(ByVal Value As String)
                _Display = Value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal Value As Object)
                _Value = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A combo box's entries in list order, reachable by position or by value.
    ''' </summary>
    Public Class ComboBoxItemCollection
        Inherits Collection(Of ComboBoxItem)

        ''' <summary>
        ''' The first entry whose value equals the given one, or Nothing. An Integer argument picks
        ''' the position overload instead.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal ItemValue As Object) As ComboBoxItem
            Get
                For Each cbi As ComboBoxItem In Me
                    If Object.Equals(cbi.Value, ItemValue) Then Return cbi
                Next
                Return Nothing
            End Get
        End Property

        Public Function ContainsValue(ByVal Value As Object) As Boolean
            Return Me(Value) IsNot Nothing
        End Function

    End Class

End Namespace
