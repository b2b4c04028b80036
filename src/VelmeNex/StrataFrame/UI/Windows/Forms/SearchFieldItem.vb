Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A field that a browse dialog searches on: the business object's field and the label shown
    ''' beside its entry box.
    ''' </summary>
    Public Class SearchFieldItem

        Private _FieldName As String = ""
        Private _FieldLabelText As String = ""
        Private _Visible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal FieldName As String, ByVal FieldLabelText As String)
            _FieldName = FieldName
            _FieldLabelText = FieldLabelText
        End Sub

        ''' <summary>
        ''' The name of the business object's field (a column of its CurrentDataTable).
        ''' </summary>
        Public Property FieldName() As String
            Get
                Return _FieldName
            End Get
            Set(ByVal Value As String)
                _FieldName = Value
            End Set
        End Property

        Public Property FieldLabelText() As String
            Get
                Return _FieldLabelText
            End Get
            Set(ByVal Value As String)
                _FieldLabelText = Value
            End Set
        End Property

        ''' <summary>
        ''' Whether the browse window shows an entry box for the field.
        ''' </summary>
        <System.ComponentModel.DefaultValue(True)> _
        Public Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal Value As Boolean)
                _Visible = Value
            End Set
        End Property

        ''' <summary>
        ''' A separate copy, so changing it leaves this item as it is.
        ''' </summary>
        Public Function Clone() As SearchFieldItem
            Return DirectCast(Me.MemberwiseClone(), SearchFieldItem)
        End Function

    End Class

End Namespace
