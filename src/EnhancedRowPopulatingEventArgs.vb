' Holds the data for one row while a list is being populated. The constructor fixes the row tag,
' the column values and the business object, and a handler can then set grouping, image and
' appearance options for code that reads them back. Setting ImageKey or ImageIndex records in
' ImageKeyOrIndex which of the two was assigned last. If neither setter runs, that marker stays
' Unspecified.
Imports DevExpress.Utils
Imports VelmeNex.StrataFrame.Business

''' <summary>
''' Use this event args with EnhancedRowPopulating, which allows the use of group headers
''' as well as any other enhanced logic you might wish to apply.
''' </summary>
Public Class EnhancedRowPopulatingEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Set only by the constructor, so handlers can read it but not replace it.
    ''' </summary>
    Private _RowTag As Object
    ''' <summary>
    ''' Gets the row tag, which will be set automatically by the collection populator.
    ''' </summary>
    Public ReadOnly Property RowTag() As Object
        Get
            Return _RowTag
        End Get
    End Property

    Private _Values As ListViewPopulationColumnValueCollection
    Public ReadOnly Property Values() As ListViewPopulationColumnValueCollection
        Get
            Return _Values
        End Get
    End Property

    Private _ImageKey As String = ""
    ''' <summary>
    ''' Friend, so only code in this assembly can assign a key. Any assignment, even "", marks Key
    ''' as the current choice and overrides an earlier ImageIndex.
    ''' </summary>
    Friend Property ImageKey() As String
        Get
            Return _ImageKey
        End Get
        Set(ByVal Value As String)
            _ImageKey = Value
            _ImageKeyOrIndex = ListViewImageKeyOrIndex.Key
        End Set
    End Property

    Private _ImageIndex As Integer = 0
    ''' <summary>
    ''' Assigning this, even the value 0, marks Index as the current choice. The default of 0 alone
    ''' does not, because the field initializer bypasses the setter.
    ''' </summary>
    Public Property ImageIndex() As Integer
        Get
            Return _ImageIndex
        End Get
        Set(ByVal Value As Integer)
            _ImageIndex = Value
            _ImageKeyOrIndex = ListViewImageKeyOrIndex.Index
        End Set
    End Property

    ''' <summary>
    ''' Follows whichever image setter ran last. For example, setting ImageIndex = 3 and then
    ''' ImageKey = "x" leaves Key.
    ''' </summary>
    Private _ImageKeyOrIndex As ListViewImageKeyOrIndex = ListViewImageKeyOrIndex.Unspecified
    Friend ReadOnly Property ImageKeyOrIndex() As ListViewImageKeyOrIndex
        Get
            Return _ImageKeyOrIndex
        End Get
    End Property

    Private _BusinessObject As BusinessLayer
    Public ReadOnly Property BusinessObject() As BusinessLayer
        Get
            Return _BusinessObject
        End Get
    End Property

    Private _GroupHeaderText As String = ""
    Public Property GroupHeaderText() As String
        Get
            Return _GroupHeaderText
        End Get
        Set(ByVal Value As String)
            _GroupHeaderText = Value
        End Set
    End Property

    Private _UseGroup As Boolean = False
    Public Property UseGroup() As Boolean
        Get
            Return _UseGroup
        End Get
        Set(ByVal Value As Boolean)
            _UseGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' A new AppearanceObjectEx is created for each instance, so changing one row's appearance in
    ''' place does not affect another row.
    ''' </summary>
    Private _Appearance As New AppearanceObjectEx
    Public Property RowAppearance() As AppearanceObjectEx
        Get
            Return _Appearance
        End Get
        Set(ByVal value As AppearanceObjectEx)
            _Appearance = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from RowAppearance, so editing the appearance object alone does not turn this
    ''' flag on.
    ''' </summary>
    Private _UseRowAppearance As Boolean = False
    Public Property UseRowAppearance() As Boolean
        Get
            Return _UseRowAppearance
        End Get
        Set(ByVal value As Boolean)
            _UseRowAppearance = value
        End Set
    End Property

    ''' <summary>
    ''' The arguments are stored exactly as given, with no checks for Nothing.
    ''' </summary>
    Public Sub New(ByVal Tag As Object, _
                   ByVal Values As ListViewPopulationColumnValueCollection, _
                   ByVal BusinessObject As BusinessLayer)
        MyBase.New()

        _RowTag = Tag
        _Values = Values
        _BusinessObject = BusinessObject
    End Sub

End Class
