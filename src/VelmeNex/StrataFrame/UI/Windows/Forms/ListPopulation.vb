Imports VelmeNex.StrataFrame.Business
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Whether a list control populates itself when its form loads.
    ''' </summary>
    Public Enum PopulateOnLoadOptions
        UseInheritedDefault
        PopulateOnLoad
    End Enum

    ''' <summary>
    ''' Where a list control takes its items from.
    ''' </summary>
    Public Enum ListPopulationType
        BusinessObject = 0
        Enumeration = 1
    End Enum

    ''' <summary>
    ''' The business object a list is filled from, and the fields of its records that give each
    ''' item's display text and value.
    ''' </summary>
    Public Class ListPopulationSettings

        Private _BusinessObject As BusinessLayer
        Private _DisplayMember As String = ""
        Private _ValueMember As String = ""

        Public Property BusinessObject() As BusinessLayer
            Get
                Return _BusinessObject
            End Get
            Set(ByVal Value As BusinessLayer)
                _BusinessObject = Value
            End Set
        End Property

        Public Property DisplayMember() As String
            Get
                Return _DisplayMember
            End Get
            Set(ByVal Value As String)
                _DisplayMember = Value
            End Set
        End Property

        Public Property ValueMember() As String
            Get
                Return _ValueMember
            End Get
            Set(ByVal Value As String)
                _ValueMember = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Hands the business object to be filled, and the parameters of the population, to the
    ''' ListPopulating handler.
    ''' </summary>
    Public Class ListPopulatingEventArgs
        Inherits EventArgs

        Private _BusinessObject As BusinessLayer
        Private _Parameters() As Object

        Public Sub New(ByVal BusinessObject As BusinessLayer, ByVal Parameters() As Object)
            _BusinessObject = BusinessObject
            _Parameters = Parameters
        End Sub

        Public ReadOnly Property BusinessObject() As BusinessLayer
            Get
                Return _BusinessObject
            End Get
        End Property

        Public ReadOnly Property Parameters() As Object()
            Get
                Return _Parameters
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An item placed before all the others of a list, such as "(None)". An empty one adds nothing.
    ''' </summary>
    Public Class TopMostListItem
        Inherits ComboBoxItem

        Public Sub New(ByVal Display As String, ByVal Value As Object)
            MyBase.New(Display, Value)
        End Sub

        ''' <summary>
        ''' True when the display text is empty and the value is Nothing or an empty string.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return String.IsNullOrEmpty(Display) AndAlso (Value Is Nothing OrElse "".Equals(Value))
            End Get
        End Property

    End Class

End Namespace
