Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' NoChanges is the first member and so the default; BusinessLayer treats any other state as
    ''' editing and makes the bound controls editable.
    ''' </summary>
    Public Enum BusinessEditingState
        NoChanges
        Adding
        Editing
    End Enum

    ''' <summary>
    ''' BusinessLayer picks First for a position of 0 or less, Last for Count - 1 or more, and
    ''' Middle otherwise; with a single record, First wins.
    ''' </summary>
    Public Enum BusinessNavigatedPosition
        First
        Middle
        Last
    End Enum

    ''' <summary>
    ''' Carries the business object and its new state; BusinessLayer raises it each time it sets a
    ''' state, including an unchanged one after a delete, and BaseForm relays it.
    ''' </summary>
    Public Class EditingStateChangedEventArgs
        Inherits EventArgs

        Private _BusinessObject As BusinessLayer
        Private _EditingState As BusinessEditingState

        Public Sub New(ByVal BusinessObject As BusinessLayer, ByVal EditingState As BusinessEditingState)
            _BusinessObject = BusinessObject
            _EditingState = EditingState
        End Sub

        Public ReadOnly Property BusinessObject() As BusinessLayer
            Get
                Return _BusinessObject
            End Get
        End Property

        Public ReadOnly Property EditingState() As BusinessEditingState
            Get
                Return _EditingState
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries only where the current record now stands, as worked out in BusinessLayer when its
    ''' position changes.
    ''' </summary>
    Public Class NavigatedEventArgs
        Inherits EventArgs

        Private _NavigatedPosition As BusinessNavigatedPosition

        Public Sub New(ByVal NavigatedPosition As BusinessNavigatedPosition)
            _NavigatedPosition = NavigatedPosition
        End Sub

        Public ReadOnly Property NavigatedPosition() As BusinessNavigatedPosition
            Get
                Return _NavigatedPosition
            End Get
        End Property
    End Class

End Namespace
