Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Lets the user search a business object's records by its search fields and makes the chosen
    ''' record current. ShowDialog opens a BrowseDialogWindow for it.
    ''' </summary>
    Public Class BrowseDialog
        Inherits System.ComponentModel.Component

        Private _BusinessObject As BusinessLayer
        Private _SearchFields As New SearchFieldCollection
        Private _ImageList As ImageList

        ''' <summary>
        ''' Raised for each result row before it is added to the list; the handler may change the
        ''' row's texts and set its group, image and appearance.
        ''' </summary>
        Public Event EnhancedRowPopulating(ByVal e As EnhancedRowPopulatingEventArgs)

        ''' <summary>
        ''' The business object whose records are searched and whose current record the choice sets.
        ''' </summary>
        Public Property BusinessObject() As BusinessLayer
            Get
                Return _BusinessObject
            End Get
            Set(ByVal Value As BusinessLayer)
                _BusinessObject = Value
            End Set
        End Property

        ''' <summary>
        ''' The fields searched on, in order; the results list has one column for each.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property SearchFields() As SearchFieldCollection
            Get
                Return _SearchFields
            End Get
        End Property

        ''' <summary>
        ''' The small images of the results list.
        ''' </summary>
        Public Property ImageList() As ImageList
            Get
                Return _ImageList
            End Get
            Set(ByVal Value As ImageList)
                _ImageList = Value
            End Set
        End Property

        Friend Sub RaiseEnhancedRowPopulating(ByVal e As EnhancedRowPopulatingEventArgs)
            RaiseEvent EnhancedRowPopulating(e)
        End Sub

        ''' <summary>
        ''' A new browse window for this dialog, not yet shown.
        ''' </summary>
        Public Function CreateWindow() As BrowseDialogWindow
            Return New BrowseDialogWindow(Me)
        End Function

        ''' <summary>
        ''' Shows a browse window modally; OK means the chosen record is now current.
        ''' </summary>
        Public Function ShowDialog() As DialogResult
            Using oWindow As BrowseDialogWindow = CreateWindow()
                Return oWindow.ShowDialog()
            End Using
        End Function

    End Class

End Namespace
