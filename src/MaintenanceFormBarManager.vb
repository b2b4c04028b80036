Imports DevExpress.XtraBars
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports VelmeNex.StrataFrame.UI.Windows.Forms.Designers

Imports VelmeNex.StrataFrame.Business


''' <summary>
''' A bar manager that hides buttons from its Include settings and the browse dialog. It enables
''' them from the parent BaseForm's business object lists whenever the editing state changes or the
''' form navigates.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(IconFinder), "maintenance_toolstrip.bmp")> _
Public Class MaintenanceFormBarManager : Inherits BarManager : Implements VelmeNex.StrataFrame.UI.IInitOnFormLoad

#Region "Private Attributes"

    ''' <summary>
    ''' Created at field initialization so InitializeComponent can register its bar and items during
    ''' construction.
    ''' </summary>
    Friend WithEvents _Toolbar As MaintenanceFormToolbar = New MaintenanceFormToolbar
    Private components As System.ComponentModel.IContainer
    Private _ParentContainer As IContainerControl
    Private _IncludeNewButton As Boolean = True
    Private _IncludeEditButton As Boolean = True
    Private _IncludeDeleteButton As Boolean = True
    Private _IncludeSaveAndUndoButtons As Boolean = True
    Private _IncludeNavigationButtons As Boolean = True
    Private _AllowMultipleModifiedRecords As Boolean = False
    Private _BrowseDialog As BrowseDialog = Nothing
    Private _ShowBrowseBeforeNew As Boolean = False

#End Region

#Region "Constructors"

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)

        ' Me.New() has already applied visibility, and repeating it changes nothing. Adding to the
        ' container ties this component's disposal to the container.
        Me.New()

        Container.Add(Me)

        Me.SetObjectVisibility()

    End Sub

    Public Sub New()

        'Call default constructor
        MyBase.New()

        'Required for design
        Me.InitializeComponent()

        'Set the visibility of the toolbar buttons
        Me.SetObjectVisibility()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        'Check disposing status
        If disposing AndAlso Not components Is Nothing Then

            'Dispose components
            components.Dispose()

        End If

        'Call base Dispose procedure
        MyBase.Dispose(disposing)

    End Sub

#End Region

#Region "Designer Generated Code"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        '
        'DevExMaintenanceFormToolstrip
        '
        Me.Bars.AddRange(New Bar() {Me._Toolbar})
        Me.Items.AddRange(New BarItem() {Me._Toolbar.cmdNew, _
                                         Me._Toolbar.cmdBrowse, _
                                         Me._Toolbar.cmdEdit, _
                                         Me._Toolbar.cmdDelete, _
                                         Me._Toolbar.cmdSave, _
                                         Me._Toolbar.cmdUndo, _
                                         Me._Toolbar.cmdFirst, _
                                         Me._Toolbar.cmdPrevious, _
                                         Me._Toolbar.cmdNext, _
                                         Me._Toolbar.cmdLast})
        Me.MaxItemId = 12


    End Sub

#End Region

#Region " Danger:  Ref counted references ahead..."

    ''' <summary>
    ''' WithEvents means assigning this field attaches the Handles methods below, and setting it to
    ''' Nothing detaches them.
    ''' </summary>
    Dim WithEvents _ParentForm As BaseForm = Nothing

#End Region

#Region "Methods"

    ''' <summary>
    ''' The designer finds ShouldSerialize and Reset methods by property name. An unset dialog is
    ''' therefore not written to designer code, and resetting it also hides the Browse button.
    ''' </summary>
    Private Function ShouldSerializeBrowseDialog() As Boolean
        Return Not _BrowseDialog Is Nothing
    End Function

    Private Sub ResetBrowseDialog()
        _BrowseDialog = Nothing
        Me.SetObjectVisibility()
    End Sub

    ''' <summary>
    ''' A container that is not a BaseForm makes DirectCast throw. A missing container makes the
    ''' member access throw. Both cases yield Nothing instead.
    ''' </summary>
    Private ReadOnly Property _PrimaryBusinessObject() As BusinessLayer
        Get
            Try
                Return DirectCast(_ParentContainer, BaseForm).PrimaryBusinessObject
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region "Properties"

#Region "New"

    <System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.Description("When True, the browse button will appear in front of the new button when a browse dialog is attached to the toolstrip.")> _
        Public Property ShowBrowseBeforeNew() As Boolean
        Get
            Return _ShowBrowseBeforeNew
        End Get
        Set(ByVal Value As Boolean)
            _ShowBrowseBeforeNew = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Browse"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.Description("The browse dialog form to display when the Browse button is clicked by the user.")> _
    Public Property BrowseDialog() As BrowseDialog
        Get
            Return _BrowseDialog
        End Get
        Set(ByVal value As BrowseDialog)
            _BrowseDialog = value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Allow Multiple Modified Records"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("When True, more than a single record can be added or edited at a time before Save or Undo is called.  When False, only a single record may be added or edited before a Save or Undo is required.")> _
        Public Property AllowMultipleModifiedRecords() As Boolean
        Get
            Return _AllowMultipleModifiedRecords
        End Get
        Set(ByVal Value As Boolean)
            _AllowMultipleModifiedRecords = Value
        End Set
    End Property

#End Region

#Region "New Button"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Determines if the New button will be included on the toolbar.")> _
    Public Property IncludeNewButton() As Boolean
        Get
            Return _IncludeNewButton
        End Get
        Set(ByVal Value As Boolean)
            _IncludeNewButton = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Edit Button"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Determines if the Edit button will be included on the toolbar.")> _
    Public Property IncludeEditButton() As Boolean
        Get
            Return _IncludeEditButton
        End Get
        Set(ByVal Value As Boolean)
            _IncludeEditButton = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Delete Button"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Determines if the Delete button will be included on the toolbar.")> _
    Public Property IncludeDeleteButton() As Boolean
        Get
            Return _IncludeDeleteButton
        End Get
        Set(ByVal Value As Boolean)
            _IncludeDeleteButton = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Save and Undo Buttons"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Determines if the Save and Undo buttons will be included on the toolbar.")> _
        Public Property IncludeSaveAndUndoButtons() As Boolean
        Get
            Return _IncludeSaveAndUndoButtons
        End Get
        Set(ByVal Value As Boolean)
            _IncludeSaveAndUndoButtons = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Navigate Buttons"

    <System.ComponentModel.Category("StrataFrame: Framework Settings"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Determines if the Navigation buttons will be included on the toolbar.")> _
        Public Property IncludeNavigationButtons() As Boolean
        Get
            Return _IncludeNavigationButtons
        End Get
        Set(ByVal Value As Boolean)
            _IncludeNavigationButtons = Value
            Me.SetObjectVisibility()
        End Set
    End Property

#End Region

#Region "Parent Container"

    <System.ComponentModel.Category("StrataFrame: Framework Settings")> _
    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get

            'Try to set parent form automatically if not already set and object is being 
            'manipulated in design mode.
            If _ParentContainer Is Nothing And Me.DesignMode Then

                'Create variable pointing to the parent IDE form
                Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost

                'Set the variable using the current component object
                oDesignerHost = DirectCast(GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)

                'Check that the designer host is not nothing
                If Not oDesignerHost Is Nothing Then

                    'Try to set the parent form to the root designer component
                    Try
                        ' When the toolbar is itself the designer root it cannot be its own
                        ' container. A root that does not implement IContainerControl makes
                        ' DirectCast throw, which shows the message below.
                        If Not Me Is oDesignerHost.RootComponent Then _ParentContainer = DirectCast(oDesignerHost.RootComponent, IContainerControl)
                    Catch ex As Exception

                        'Create message string
                        Dim sMsgText As String

                        'Populate message string
                        sMsgText = "The object that the maintenace form tool strip has been dropped on does not " & vbNewLine
                        sMsgText = sMsgText & "implement the interface VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."

                        'Display message
                        MsgBox(sMsgText, MsgBoxStyle.Critical, "Invalid Framework Container")

                        'Set the parent form to nothing
                        _ParentContainer = Nothing

                    End Try

                End If

            End If

            'Return parent form
            Return _ParentContainer

        End Get

        Set(ByVal value As IContainerControl)

            'Set internal reference
            _ParentContainer = value

            'Set the parent form
            Try

                'Only set this if the parent form has not
                'already been set...
                If _ParentForm Is Nothing Then

                    'Set the parent form using the _ParentContainer value
                    If _ParentContainer.GetType Is GetType(BaseForm) _
                    OrElse _ParentContainer.GetType.IsSubclassOf(GetType(BaseForm)) Then
                        ' A BaseForm container is used directly. Any other container must be a
                        ' ContainerControl whose ParentForm is a BaseForm. A failed cast leaves
                        ' the field Nothing, so no form events are handled.
                        _ParentForm = CType(_ParentContainer, BaseForm)
                    Else : _ParentForm = CType(CType(_ParentContainer, System.Windows.Forms.ContainerControl).ParentForm, BaseForm)
                    End If

                End If

            Catch ex As Exception
                ' The registration below still runs even when the form could not be resolved.
                _ParentForm = Nothing
            End Try

            'Add object to form init management
            If _ParentContainer IsNot Nothing Then _ParentContainer.AddObjectToInitOnLoad(Me)

        End Set
    End Property

    ''' <summary>
    ''' The parent form is resolved on demand with the same rules as the ParentContainer setter. It
    ''' returns Nothing when resolution fails.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ParentForm() As BaseForm
        Get

            'Set the parent form using the _ParentContainer value
            Try

                'Only set this if the parent form has not
                'already been set...
                If _ParentForm Is Nothing Then

                    'Set the parent form using the _ParentContainer value
                    If _ParentContainer.GetType Is GetType(BaseForm) _
                    OrElse _ParentContainer.GetType.IsSubclassOf(GetType(BaseForm)) Then
                        _ParentForm = CType(_ParentContainer, BaseForm)
                    Else : _ParentForm = CType(CType(_ParentContainer, System.Windows.Forms.ContainerControl).ParentForm, BaseForm)
                    End If

                End If

            Catch ex As Exception
                _ParentForm = Nothing
            End Try

            Return _ParentForm

        End Get
    End Property

#End Region

#End Region

#Region "Private Methods"

#Region "SetButtonVisibility Method"

    Private Sub SetButtonVisibility(ByVal ToolButton As BarButtonItem, ByVal Visible As Boolean)

        ' Never removes the button from the bar entirely. Always shows it regardless of
        ' customization mode.
        If Visible Then ToolButton.Visibility = BarItemVisibility.Always Else ToolButton.Visibility = BarItemVisibility.Never

    End Sub

#End Region

#Region "SetObjectVisibility Method"

    Private Sub SetObjectVisibility()

        'Set the visibility of toolstrip items
        SetButtonVisibility(_Toolbar.cmdNew, _IncludeNewButton)
        ' Browse has no Include setting. It is visible exactly when a browse dialog is attached.
        If _BrowseDialog Is Nothing Then SetButtonVisibility(_Toolbar.cmdBrowse, False) Else SetButtonVisibility(_Toolbar.cmdBrowse, True)
        SetButtonVisibility(_Toolbar.cmdEdit, _IncludeEditButton)
        SetButtonVisibility(_Toolbar.cmdDelete, _IncludeDeleteButton)
        SetButtonVisibility(_Toolbar.cmdSave, _IncludeSaveAndUndoButtons)
        SetButtonVisibility(_Toolbar.cmdUndo, _IncludeSaveAndUndoButtons)
        SetButtonVisibility(_Toolbar.cmdFirst, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdPrevious, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdNext, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdLast, _IncludeNavigationButtons)
        ' New and Browse are assumed to hold the first two link slots. Moving slot 0 to slot 1
        ' swaps them, and the name check on slot 0 keeps repeated calls from swapping back. The
        ' toolbar needs at least two links for RemoveAt(0) followed by Insert(1).
        If _ShowBrowseBeforeNew = True Then
            If _Toolbar.LinksPersistInfo(0).Item.Name.Equals("cmdNew", StringComparison.OrdinalIgnoreCase) = True Then
                Dim objToMove As DevExpress.XtraBars.LinkPersistInfo = _Toolbar.LinksPersistInfo(0)
                _Toolbar.LinksPersistInfo.RemoveAt(0)
                _Toolbar.LinksPersistInfo.Insert(1, objToMove)
            End If
        Else
            If _Toolbar.LinksPersistInfo(0).Item.Name.Equals("cmdBrowse", StringComparison.OrdinalIgnoreCase) = True Then
                Dim objToMove As DevExpress.XtraBars.LinkPersistInfo = _Toolbar.LinksPersistInfo(0)
                _Toolbar.LinksPersistInfo.RemoveAt(0)
                _Toolbar.LinksPersistInfo.Insert(1, objToMove)
            End If
        End If
    End Sub

#End Region

#Region "HandleEditStateChanged Method"

    ''' <summary>
    ''' This runs through the WithEvents field _ParentForm, so it only fires while that field holds
    ''' a form. InitializeObject also calls it directly to set the first state.
    ''' </summary>
    Private Sub HandleEditingStateChanged(ByVal e As EditingStateChangedEventArgs) Handles _ParentForm.FormEditingStateChanged

        'Define new record settings
        Dim oBusinessObject As BusinessLayer
        Dim NewEnabled As Boolean = False
        Dim BrowseEnabled As Boolean = False
        Dim DeleteEnabled As Boolean = False
        Dim EditEnabled As Boolean = False
        Dim SaveEnabled As Boolean = False
        Dim UndoEnabled As Boolean = False

        'Enable the browse button when the record has no pending changes
        If e.EditingState = BusinessEditingState.NoChanges Then
            BrowseEnabled = True
        End If

        'Turn the new button on depending on the AllowMultipleModifiedRecords
        'setting.  If set to True, the add button is always available.  If this
        'is set to False, the new button is only available when there are no records
        'in an editing state.
        For Each oBusinessObject In Me.ParentForm.GetListOfAddBOs
            ' With AllowMultipleModifiedRecords on, any entry in the add list enables New. An
            ' empty add list leaves New disabled in either mode.
            If oBusinessObject.EditingState = BusinessEditingState.NoChanges OrElse _AllowMultipleModifiedRecords Then
                NewEnabled = True
                'We found an editable record.  Exit this event
                'since we enable the new row button if we find
                'a single record.
                Exit For
            End If
        Next

        'The delete button is enabled if there are any records to delete in the list...
        For Each oBusinessObject In Me.ParentForm.GetListOfDeleteBOs
            ' Delete needs at least one record in the object. An empty business object never
            ' enables it, even when multiple modified records are allowed.
            If oBusinessObject.Count > 0 AndAlso (oBusinessObject.EditingState = BusinessEditingState.NoChanges OrElse _AllowMultipleModifiedRecords) Then
                DeleteEnabled = True
                'We found editable and existing records to be deleted
                'Exit this event since we enable the delete row button
                'if a single delete record is found
                Exit For
            End If
        Next

        'The edit button is enabled if there are existing records in the edit records list...
        For Each oBusinessObject In Me.ParentForm.GetListOfEditBOs
            ' Edit ignores AllowMultipleModifiedRecords. It needs at least one record and an
            ' object with no pending changes.
            If oBusinessObject.Count > 0 AndAlso oBusinessObject.EditingState = BusinessEditingState.NoChanges Then
                EditEnabled = True
                'We found an editable record.  Exit this event
                'since we enable the edit button if we find
                'a single record.
                Exit For
            End If
        Next

        'Enable the save button if any BO in the save list is dirty
        For Each oBusinessObject In Me.ParentForm.GetListOfSaveBOs
            If oBusinessObject.IsDirty Then
                SaveEnabled = True
                'We found a save enabled record.  
                Exit For
            End If
        Next

        'Enable the undo button if any BO in the undo list is dirty
        For Each oBusinessObject In Me.ParentForm.GetListOfUndoBOs
            If oBusinessObject.IsDirty Then
                UndoEnabled = True
                'We found an undo enabled record.  
                Exit For
            End If
        Next

        'Enable the buttons depending on the status of the record positions
        'and edit status.
        If _Toolbar.cmdBrowse.Enabled <> BrowseEnabled Then
            _Toolbar.cmdBrowse.Enabled = BrowseEnabled
        End If
        If _Toolbar.cmdNew.Enabled <> NewEnabled Then
            _Toolbar.cmdNew.Enabled = NewEnabled
        End If
        If _Toolbar.cmdEdit.Enabled <> EditEnabled Then
            _Toolbar.cmdEdit.Enabled = EditEnabled
        End If
        If _Toolbar.cmdDelete.Enabled <> DeleteEnabled Then
            _Toolbar.cmdDelete.Enabled = DeleteEnabled
        End If
        If _Toolbar.cmdSave.Enabled <> SaveEnabled Then
            _Toolbar.cmdSave.Enabled = SaveEnabled
        End If
        If _Toolbar.cmdUndo.Enabled <> UndoEnabled Then
            _Toolbar.cmdUndo.Enabled = UndoEnabled
        End If

        'Update the navigation toolstrip buttons
        HandleNavigated(Nothing)

    End Sub

    ''' <summary>
    ''' This repeats the save-list scan so HandleNavigated can gate navigation without reading
    ''' cmdSave.Enabled. A button hidden by IncludeSaveAndUndoButtons would otherwise still drive
    ''' navigation.
    ''' </summary>
    Private Function IsSaveEnabled() As Boolean

        'Define new record settings
        Dim SaveEnabled As Boolean = False
        Dim oBusinessObject As BusinessLayer

        'Enable the save button if any BO in the save list is dirty
        For Each oBusinessObject In Me.ParentForm.GetListOfSaveBOs
            If oBusinessObject.IsDirty Then
                SaveEnabled = True
                'We found a save enabled record.  
                Exit For
            End If
        Next

        Return SaveEnabled

    End Function

#End Region

#Region "HandleNavigated Method"

    Private Sub HandleNavigated(ByVal e As NavigatedEventArgs) Handles _ParentForm.FormNavigated

        'Navigation settings
        Dim NavFirst As Boolean = False
        Dim NavPrev As Boolean = False
        Dim NavNext As Boolean = False
        Dim NavLast As Boolean = False

        'Local members
        Dim Index As Integer
        Dim Count As Integer
        Dim oBusinessObject As BusinessLayer

        'Only allow navigation when nothing needs saving or multiple modified records are allowed
        If Me.IsSaveEnabled = False OrElse _AllowMultipleModifiedRecords Then

            'Set the navigation options from the first navigation business object
            For Each oBusinessObject In Me.ParentForm.GetListOfNavigateBOs

                If oBusinessObject.EditingState = BusinessEditingState.NoChanges OrElse _AllowMultipleModifiedRecords Then
                    Index = oBusinessObject.CurrentRowIndex
                    Count = oBusinessObject.Count
                    ' Worked example: with Count 5, Index 0 turns on Next and Last only, Index 4
                    ' turns on First and Previous only, and Index 2 turns on all four. With Count
                    ' 1 or Count 0 all four stay off.
                    If Count > 0 AndAlso Index < Count - 1 Then
                        NavNext = True
                        NavLast = True
                    End If
                    If Count > 0 AndAlso Index > 0 Then
                        NavFirst = True
                        NavPrev = True
                    End If
                End If
                ' The loop always stops after the first navigate business object, whether or not
                ' it qualified. If that object has pending changes and multiple modified records
                ' are not allowed, every navigation button stays off and later objects are never
                ' checked.
                Exit For

            Next

        End If

        'Set the enabled state of the navigation buttons
        If Me._Toolbar.cmdFirst.Enabled <> NavFirst Then
            Me._Toolbar.cmdFirst.Enabled = NavFirst
        End If
        If Me._Toolbar.cmdPrevious.Enabled <> NavPrev Then
            Me._Toolbar.cmdPrevious.Enabled = NavPrev
        End If
        If Me._Toolbar.cmdNext.Enabled <> NavNext Then
            Me._Toolbar.cmdNext.Enabled = NavNext
        End If
        If Me._Toolbar.cmdLast.Enabled <> NavLast Then
            Me._Toolbar.cmdLast.Enabled = NavLast
        End If

    End Sub

#End Region

#End Region

#Region "IInitializeOnFormLoad Implementation"

    ''' <summary>
    ''' The priority is fixed at 0, and assigned values are discarded.
    ''' </summary>
    Private Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Sets the first enabled state when the form loads. Without a primary business object,
    ''' NoChanges is assumed, so Browse starts enabled.
    ''' </summary>
    Private Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject

        If Not Me._PrimaryBusinessObject Is Nothing Then
            'Initialize management of form editing state
            Me.HandleEditingStateChanged(New EditingStateChangedEventArgs(Me._PrimaryBusinessObject, Me._PrimaryBusinessObject.EditingState))
        Else
            Me.HandleEditingStateChanged(New EditingStateChangedEventArgs(Nothing, BusinessEditingState.NoChanges))
        End If

    End Sub

    Private Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

    Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub


#End Region

End Class
