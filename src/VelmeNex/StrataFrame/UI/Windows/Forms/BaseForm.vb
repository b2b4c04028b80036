Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports VelmeNex.StrataFrame.Business
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A form that holds business objects, acts on them for its maintenance commands, relays their
    ''' editing-state and position changes, and initializes its registered objects when it loads.
    ''' </summary>
    Public Class BaseForm
        Inherits Form
        Implements IContainerControl

        Private _InitOnLoad As New List(Of IInitOnFormLoad)
        Private _PrimaryBusinessObject As BusinessLayer
        Private WithEvents _BusinessObjects As New ObservableCollection(Of BusinessLayer)

        Public Event FormEditingStateChanged(ByVal e As EditingStateChangedEventArgs)
        Public Event FormNavigated(ByVal e As NavigatedEventArgs)

        ''' <summary>
        ''' The business object that the form's add, edit and navigation act on. It joins
        ''' BusinessObjects when set.
        ''' </summary>
        Public Property PrimaryBusinessObject() As BusinessLayer
            Get
                Return _PrimaryBusinessObject
            End Get
            Set(ByVal Value As BusinessLayer)
                _PrimaryBusinessObject = Value
                If Value IsNot Nothing AndAlso Not _BusinessObjects.Contains(Value) Then _BusinessObjects.Add(Value)
            End Set
        End Property

        Public ReadOnly Property BusinessObjects() As ObservableCollection(Of BusinessLayer)
            Get
                Return _BusinessObjects
            End Get
        End Property

        Private Sub BusinessObjects_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles _BusinessObjects.CollectionChanged
            If e.OldItems IsNot Nothing Then
                For Each bo As BusinessLayer In e.OldItems
                    RemoveHandler bo.EditingStateChanged, AddressOf BusinessObject_EditingStateChanged
                    RemoveHandler bo.Navigated, AddressOf BusinessObject_Navigated
                Next
            End If
            If e.NewItems IsNot Nothing Then
                For Each bo As BusinessLayer In e.NewItems
                    AddHandler bo.EditingStateChanged, AddressOf BusinessObject_EditingStateChanged
                    AddHandler bo.Navigated, AddressOf BusinessObject_Navigated
                Next
            End If
        End Sub

        Private Sub BusinessObject_EditingStateChanged(ByVal e As EditingStateChangedEventArgs)
            RaiseEvent FormEditingStateChanged(e)
        End Sub

        Private Sub BusinessObject_Navigated(ByVal e As NavigatedEventArgs)
            RaiseEvent FormNavigated(e)
        End Sub

#Region " Lists of business objects "

        Private Function PrimaryList() As List(Of BusinessLayer)
            Dim list As New List(Of BusinessLayer)
            If _PrimaryBusinessObject IsNot Nothing Then list.Add(_PrimaryBusinessObject)
            Return list
        End Function

        Public Function GetListOfAddBOs() As List(Of BusinessLayer)
            Return PrimaryList()
        End Function

        Public Function GetListOfEditBOs() As List(Of BusinessLayer)
            Return PrimaryList()
        End Function

        Public Function GetListOfNavigateBOs() As List(Of BusinessLayer)
            Return PrimaryList()
        End Function

        ''' <summary>
        ''' The business objects that a form delete includes.
        ''' </summary>
        Public Function GetListOfDeleteBOs() As List(Of BusinessLayer)
            Return New List(Of BusinessLayer)(_BusinessObjects.Where(Function(bo) bo.IncludeInFormDelete))
        End Function

        Public Function GetListOfSaveBOs() As List(Of BusinessLayer)
            Return New List(Of BusinessLayer)(_BusinessObjects)
        End Function

        Public Function GetListOfUndoBOs() As List(Of BusinessLayer)
            Return New List(Of BusinessLayer)(_BusinessObjects)
        End Function

#End Region

#Region " Actions "

        ''' <summary>
        ''' Managed acts on the form's add list, otherwise on the primary business object alone.
        ''' </summary>
        Public Sub Add(ByVal Managed As Boolean)
            For Each bo As BusinessLayer In If(Managed, GetListOfAddBOs(), PrimaryList())
                bo.Add()
            Next
        End Sub

        Public Sub Edit(ByVal Managed As Boolean)
            For Each bo As BusinessLayer In If(Managed, GetListOfEditBOs(), PrimaryList())
                If bo.Count > 0 Then bo.Edit()
            Next
        End Sub

        ''' <summary>
        ''' Deletes the current record of each business object in the form's delete list (Managed) or
        ''' of the primary one. OnlyMarkAsDeleted leaves the deletions pending for a later Save, for
        ''' when other records are still being edited.
        ''' </summary>
        Public Sub Delete(ByVal OnlyMarkAsDeleted As Boolean, ByVal Managed As Boolean)
            For Each bo As BusinessLayer In If(Managed, GetListOfDeleteBOs(), PrimaryList())
                If bo.Count > 0 Then bo.DeleteCurrentRow(OnlyMarkAsDeleted)
            Next
        End Sub

        Public Sub Save()
            For Each bo As BusinessLayer In GetListOfSaveBOs()
                If bo.IsDirty Then bo.Save()
            Next
        End Sub

        Public Sub Undo()
            For Each bo As BusinessLayer In GetListOfUndoBOs()
                If bo.IsDirty Then bo.Undo()
            Next
        End Sub

        Public Sub NavigateFirst()
            For Each bo As BusinessLayer In GetListOfNavigateBOs()
                bo.MoveFirst()
            Next
        End Sub

        Public Sub NavigatePrior()
            For Each bo As BusinessLayer In GetListOfNavigateBOs()
                bo.MovePrevious()
            Next
        End Sub

        Public Sub NavigateNext()
            For Each bo As BusinessLayer In GetListOfNavigateBOs()
                bo.MoveNext()
            Next
        End Sub

        Public Sub NavigateLast()
            For Each bo As BusinessLayer In GetListOfNavigateBOs()
                bo.MoveLast()
            Next
        End Sub

#End Region

#Region " Initialization on load "

        Public Sub AddObjectToInitOnLoad(ByVal InitObject As IInitOnFormLoad) Implements IContainerControl.AddObjectToInitOnLoad
            If Not _InitOnLoad.Contains(InitObject) Then _InitOnLoad.Add(InitObject)
        End Sub

        ''' <summary>
        ''' After the Load event, tells and initializes each registered object, lowest
        ''' InitializationPriority first, then shows each business object's current record again in
        ''' the controls that initialization filled. A missing localization keeps the object's text.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            For Each obj As IInitOnFormLoad In _InitOnLoad.OrderBy(Function(o) o.InitializationPriority).ToList()
                obj.RaiseParentFormLoadingEvent()
                Try
                    obj.InitializeObject()
                Catch ex As KeyNotFoundException
                End Try
            Next
            For Each bo As BusinessLayer In _BusinessObjects
                bo.RefreshBoundControls()
            Next
        End Sub

#End Region

    End Class

End Namespace
