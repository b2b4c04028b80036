' Provides a DevExpress bar whose buttons pass their clicks to the parent form: new, edit, delete,
' save, undo, four record moves, and browse. ParentForm and ParentManager both cast the bar's
' Manager to MaintenanceFormBarManager, so the bar must belong to such a manager before any button
' is clicked. InitializeComponent creates the items and links them in a fixed order, with Browse
' placed right after New. The constructor that takes a container also registers the bar with that
' container.
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI.Windows.Forms


''' <summary>
''' This class provides the toolbar buttons that are shared by all business 
''' maintenance forms and the multiform.
''' </summary>
Public Class MaintenanceFormToolbar
    Inherits DevExpress.XtraBars.Bar

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdEdit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdSave As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdUndo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdFirst As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdPrevious As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdNext As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdLast As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdBrowse As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' Shadows the base member. It throws if Manager is Nothing (null reference) or is another type
    ''' (invalid cast).
    ''' </summary>
    Public Shadows ReadOnly Property ParentForm() As VelmeNex.StrataFrame.UI.Windows.Forms.BaseForm
        Get
            Return DirectCast(Me.Manager, MaintenanceFormBarManager).ParentForm
        End Get
    End Property

    Public ReadOnly Property ParentManager() As MaintenanceFormBarManager
        Get
            Return DirectCast(Me.Manager, MaintenanceFormBarManager)
        End Get
    End Property

    ''' <summary>
    ''' MyClass.New runs the parameterless constructor, and so InitializeComponent, before the bar
    ''' is added to the container. A Nothing container throws.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub


    'Overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container

        Me.cmdNew = New DevExpress.XtraBars.BarButtonItem
        Me.cmdEdit = New DevExpress.XtraBars.BarButtonItem
        Me.cmdDelete = New DevExpress.XtraBars.BarButtonItem
        Me.cmdSave = New DevExpress.XtraBars.BarButtonItem
        Me.cmdUndo = New DevExpress.XtraBars.BarButtonItem
        Me.cmdFirst = New DevExpress.XtraBars.BarButtonItem
        Me.cmdPrevious = New DevExpress.XtraBars.BarButtonItem
        Me.cmdNext = New DevExpress.XtraBars.BarButtonItem
        Me.cmdLast = New DevExpress.XtraBars.BarButtonItem
        Me.cmdBrowse = New DevExpress.XtraBars.BarButtonItem

        '
        'Bar1
        '
        Me.BarName = "MaintenanceFormTools"
        Me.DockCol = 0
        Me.DockRow = 0
        Me.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdNew, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdBrowse, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdEdit, "", True, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdDelete, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdSave, "", True, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdUndo, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(Me.cmdFirst, True), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, Me.cmdPrevious, "", False, False, True, 0), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, Me.cmdNext, "", False, False, True, 0), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, Me.cmdLast, "", False, False, True, 0)})
        Me.OptionsBar.AllowQuickCustomization = False
        Me.OptionsBar.DisableClose = True
        Me.OptionsBar.DisableCustomization = True
        Me.OptionsBar.UseWholeRow = True
        Me.OptionsBar.DrawDragBorder = False


        Me.Text = "Maintenance Form Toolstrip"

        '
        'cmdNew
        '
        Me.cmdNew.Caption = "New"
        Me.cmdNew.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconNew
        Me.cmdNew.Id = 2
        Me.cmdNew.Name = "cmdNew"

        '
        'cmdEdit
        '
        Me.cmdEdit.Caption = "Edit"
        Me.cmdEdit.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconEdit
        Me.cmdEdit.Id = 3
        Me.cmdEdit.Name = "cmdEdit"

        '
        'cmdDelete
        '
        Me.cmdDelete.Caption = "Delete"
        Me.cmdDelete.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconDelete
        Me.cmdDelete.Id = 4
        Me.cmdDelete.Name = "cmdDelete"

        '
        'cmdSave
        '
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconSave
        Me.cmdSave.Id = 5
        Me.cmdSave.Name = "cmdSave"

        '
        'cmdUndo
        '
        Me.cmdUndo.Caption = "Undo"
        Me.cmdUndo.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconUndo
        Me.cmdUndo.Id = 6
        Me.cmdUndo.Name = "cmdUndo"

        '
        'cmdFirst
        '
        Me.cmdFirst.Caption = "First"
        Me.cmdFirst.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconFirst
        Me.cmdFirst.Id = 7
        Me.cmdFirst.Name = "cmdFirst"


        '
        'cmdPrevious
        '
        Me.cmdPrevious.Caption = "Previous"
        Me.cmdPrevious.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconPrevious
        Me.cmdPrevious.Id = 8
        Me.cmdPrevious.Name = "cmdPrevious"

        '
        'cmdNext
        '
        Me.cmdNext.Caption = "Next"
        Me.cmdNext.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconNext
        Me.cmdNext.Id = 9
        Me.cmdNext.Name = "cmdNext"

        '
        'cmdLast
        '
        Me.cmdLast.Caption = "Last"
        Me.cmdLast.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconLast
        Me.cmdLast.Id = 10
        Me.cmdLast.Name = "cmdLast"


        '
        'cmdBrowse
        '
        Me.cmdBrowse.Caption = "Browse"
        Me.cmdBrowse.Glyph = Global.VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.My.Resources.Resources.IconBrowse
        Me.cmdBrowse.Id = 11
        Me.cmdBrowse.Name = "cmdBrowse"


    End Sub

#Region " New, Edit, Delete "

    Private Sub cmdNew_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdNew.ItemClick
        Me.ParentForm.Add(True)
    End Sub

    Private Sub cmdEdit_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdEdit.ItemClick
        Me.ParentForm.Edit(True)
    End Sub

    ''' <summary>
    ''' Decides the first argument passed to Delete by checking the business objects on the parent
    ''' form.
    ''' </summary>
    Private Sub cmdDelete_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdDelete.ItemClick
        ' Determine if we need to passback the "managed" parameter. (Does anything
        ' but the parent form need to take care of delete?)
        ' First assume that everything is in the form.
        Dim AllDeletedByForm As Boolean = True

        ' Only objects with IncludeInFormDelete set can clear the flag. The flag is cleared only
        ' when the manager allows multiple modified records and the object's EditingState is not
        ' NoChanges.
        For Each Obj As BusinessLayer In Me.ParentForm.BusinessObjects
            If Obj.IncludeInFormDelete Then
                ' Set to false if anything other form isn't deleting as well.
                If Me.ParentManager.AllowMultipleModifiedRecords _
                    AndAlso Obj.EditingState <> BusinessEditingState.NoChanges _
                    Then
                    AllDeletedByForm = False
                End If
            End If
        Next

        ' The first argument is the negation of the flag. For example, with
        ' AllowMultipleModifiedRecords True and one included object holding changes, the call is
        ' Delete(True, True). With no business objects, it is Delete(False, True).
        Me.ParentForm.Delete(Not AllDeletedByForm, _
                             True)


    End Sub

#End Region

#Region " Save, Undo "

    Private Sub cmdSave_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdSave.ItemClick
        Me.ParentForm.Save()
    End Sub

    Private Sub cmdUndo_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdUndo.ItemClick
        Me.ParentForm.Undo()
    End Sub

#End Region

#Region " Move "

    Private Sub cmdFirst_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdFirst.ItemClick
        Me.ParentForm.NavigateFirst()
    End Sub

    Private Sub cmdPrevious_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdPrevious.ItemClick
        Me.ParentForm.NavigatePrior()
    End Sub

    Private Sub cmdNext_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdNext.ItemClick
        Me.ParentForm.NavigateNext()
    End Sub

    Private Sub cmdLast_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdLast.ItemClick
        Me.ParentForm.NavigateLast()
    End Sub

#End Region

#Region " Browse "

    Private Sub cmdBrowse_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdBrowse.ItemClick
        ' The browse dialog comes from the manager, not the form. ShowDialog blocks until the
        ' dialog closes.
        Me.ParentManager.BrowseDialog.ShowDialog()
    End Sub

#End Region

End Class
