Imports System.ComponentModel.Design
Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' Jobs J1 to J3: editors bound to a business object's fields, the read-only state it manages,
''' and the default to the form's primary business object in the designer; then the business
''' object's rules.
''' </summary>
Public Class BusinessBindingTests

    ''' <summary>
    ''' Three accepted rows with one column per editor value type. Every row is Unchanged, so the
    ''' object starts clean.
    ''' </summary>
    Friend Shared Function SampleBusinessObject() As BusinessLayer
        Dim t As New DataTable
        t.Columns.Add("Name", GetType(String))
        t.Columns.Add("Amount", GetType(Decimal))
        t.Columns.Add("Active", GetType(Boolean))
        t.Columns.Add("Shade", GetType(Color))
        t.Columns.Add("Due", GetType(DateTime))
        t.Columns.Add("Photo", GetType(Image))
        ' Each row holds its own bitmap, and Object.Equals compares bitmaps by reference. The
        ' photo case therefore sees whether the editor shows the very image of the current row.
        t.Rows.Add("Ann", 1.5D, True, Color.Red, #1/2/2020#, New Bitmap(2, 2))
        t.Rows.Add("Bob", 2.5D, False, Color.Blue, #3/4/2021#, New Bitmap(3, 3))
        t.Rows.Add("Cy", 9D, True, Color.Green, #5/6/2022#, New Bitmap(4, 4))
        t.AcceptChanges()
        Dim bo As New BusinessLayer
        bo.CurrentDataTable = t
        Return bo
    End Function

    ''' <summary>
    ''' A business object that derives from BusinessLayerBase but not from BusinessLayer.
    ''' </summary>
    Public Class OtherBusinessObject
        Inherits BusinessLayerBase
        ''' <summary>
        ''' The override does nothing, so assigning this object to an editor registers nothing with
        ''' it. The test only needs the property to hold it.
        ''' </summary>
        Public Overrides Sub AddToListOfBoundControls(ByVal Control As IBusinessBindable)
        End Sub
    End Class

    <Fact>
    Public Sub J1_EachEditorShowsItsFieldWritesBackAndFollowsTheRecord()
        ' The combo is bound by value, so its list must contain each Amount value it will show:
        ' 1.5 and 2.5 for the first two rows, and 7 for the value written back.
        Dim combo As New DevEx.ComboBoxEdit
        Dim amounts As New DataTable
        amounts.Columns.Add("Text", GetType(String))
        amounts.Columns.Add("Value", GetType(Decimal))
        amounts.Rows.Add("one and a half", 1.5D)
        amounts.Rows.Add("two and a half", 2.5D)
        amounts.Rows.Add("nine", 9D)
        amounts.Rows.Add("seven", 7D)
        combo.DataSource = amounts
        combo.DisplayMember = "Text"
        combo.ValueMember = "Value"
        Dim newImage As New Bitmap(5, 5)
        ' Each case gives the editor, the field it binds to, and a new value of that field's type
        ' to write through the editor.
        Dim cases As Object()() = {
            New Object() {New DevEx.TextEdit, "Name", "Zed"},
            New Object() {New DevEx.ButtonEdit, "Name", "Zed"},
            New Object() {New DevEx.HyperLinkEdit, "Name", "Zed"},
            New Object() {New DevEx.MRUEdit, "Name", "Zed"},
            New Object() {New DevEx.MemoEdit, "Name", "Zed"},
            New Object() {New DevEx.MemoExEdit, "Name", "Zed"},
            New Object() {New DevEx.PopupContainerEdit, "Name", "Zed"},
            New Object() {New DevEx.SimpleButton, "Name", "Zed"},
            New Object() {New DevEx.RadioGroup, "Name", "Zed"},
            New Object() {New DevEx.CalcEdit, "Amount", 7D},
            New Object() {New DevEx.SpinEdit, "Amount", 7D},
            New Object() {combo, "Amount", 7D},
            New Object() {New DevEx.CheckEdit, "Active", False},
            New Object() {New DevEx.ColorEdit, "Shade", Color.Yellow},
            New Object() {New DevEx.DateEdit, "Due", #7/8/2023#},
            New Object() {New DevEx.TimeEdit, "Due", #7/8/2023 10:30:00 AM#},
            New Object() {New DevEx.PictureEdit, "Photo", newImage}}

        ' Every case gets a fresh business object and form, so a value written in one case cannot
        ' leak into the next.
        For Each c As Object() In cases
            Dim control As Control = DirectCast(c(0), Control)
            Dim bindable As IBusinessBindable = DirectCast(control, IBusinessBindable)
            Dim field As String = CStr(c(1))
            Dim bo As BusinessLayer = SampleBusinessObject()
            Using form As New BaseForm
                form.Controls.Add(control)
                bindable.BindingField = field
                Dim other As New OtherBusinessObject
                ' Assigning an object that is not a BusinessLayer checks that the property keeps
                ' it as given. It is then replaced by the real object.
                bindable.BusinessObject = other
                Assert.Same(other, bindable.BusinessObject)
                bindable.BusinessObject = bo
                form.Show()
                Dim name As String = control.GetType().Name
                ' BindingProperty names the property that carries the value, so reading it by name
                ' works for every editor kind.
                Assert.True(Object.Equals(bo.CurrentRow(field), CallByName(control, bindable.BindingProperty, CallType.Get)), name & " shows the field")
                ' Edit comes first so the record is in editing state when the editor writes to it.
                bo.Edit()
                CallByName(control, bindable.BindingProperty, CallType.Let, c(2))
                Assert.True(Object.Equals(c(2), bo.CurrentRow(field)), name & " writes back")
                ' Moving to row 1 must refresh the editor with that row's value instead of keeping
                ' the one just written.
                bo.MoveNext()
                Assert.True(Object.Equals(bo.CurrentDataTable.Rows(1)(field), CallByName(control, bindable.BindingProperty, CallType.Get)), name & " follows the record")
            End Using
        Next
    End Sub

    <Fact>
    Public Sub J1_FormatAndUpdateModesAreHonoured()
        Dim bo As BusinessLayer = SampleBusinessObject()
        Using form As New BaseForm
            ' The format turns the first row's 1.5 into "1.50".
            Dim amount As New DevEx.TextEdit With {.BindingField = "Amount", .BindingFormat = "0.00"}
            Dim name As New DevEx.TextEdit With {.BindingField = "Name"}
            ' With Never, the editor's text is not written to the field, so "Zed" never reaches
            ' the row and the save keeps "Ann".
            name.DataSourceUpdateMode = DataSourceUpdateMode.Never
            form.Controls.AddRange(New Control() {amount, name})
            amount.BusinessObject = bo
            name.BusinessObject = bo
            form.Show()
            Assert.Equal("1.50", amount.Text)
            bo.Edit()
            name.Text = "Zed"
            bo.Save()
            Assert.Equal("Ann", bo.CurrentRow("Name"))
        End Using
    End Sub

    <Fact>
    Public Sub J2_BoundControlsAreEditableOnlyWhileAddingOrEditing()
        Dim bo As BusinessLayer = SampleBusinessObject()
        Using form As New BaseForm
            Dim managed As New DevEx.TextEdit With {.BindingField = "Name"}
            ' Set up in designer order: BusinessObject before IgnoreManageUIReadOnlyState, then onto the form.
            Dim ignoring As New DevEx.TextEdit With {.BindingField = "Amount", .BusinessObject = bo, .IgnoreManageUIReadOnlyState = True}
            form.Controls.AddRange(New Control() {managed, ignoring})
            managed.BusinessObject = bo
            form.Show()
            ' Before Add or Edit the managed editor is read-only, while the one set to ignore
            ' stays editable throughout.
            Assert.False(managed.BindingEditable)
            Assert.True(ignoring.BindingEditable)
            ' Add then Save, and Edit then Undo: the managed editor is editable between each start
            ' and its end.
            bo.Add()
            Assert.True(managed.BindingEditable)
            bo.Save()
            Assert.False(managed.BindingEditable)
            Assert.True(ignoring.BindingEditable)
            bo.Edit()
            Assert.True(managed.BindingEditable)
            bo.Undo()
            Assert.False(managed.BindingEditable)
            Assert.True(ignoring.BindingEditable)
        End Using
    End Sub

    ''' <summary>
    ''' The constructor gives the form a primary object, so the root the design surface creates
    ''' already has one.
    ''' </summary>
    Public Class PrimaryForm
        Inherits BaseForm
        Public Sub New()
            PrimaryBusinessObject = New BusinessLayer
        End Sub
    End Class

    <Fact>
    Public Sub J3_InTheDesignerControlsDefaultToTheFormsPrimaryObjectAndFindTheForm()
        Using surface As New DesignSurface
            ' Loading by type makes the design surface create an instance of that form as its root
            ' component.
            surface.BeginLoad(GetType(PrimaryForm))
            Dim host As IDesignerHost = DirectCast(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim form As BaseForm = DirectCast(host.RootComponent, BaseForm)
            ' A TextEdit created on the surface takes the root's primary object without being
            ' told.
            Dim text As DevEx.TextEdit = DirectCast(host.CreateComponent(GetType(DevEx.TextEdit)), DevEx.TextEdit)
            Assert.Same(form.PrimaryBusinessObject, text.BusinessObject)
            Dim check As DevEx.CheckEdit = DirectCast(host.CreateComponent(GetType(DevEx.CheckEdit)), DevEx.CheckEdit)
            ' The check and the bar manager each find the root form as their container.
            Assert.Same(form, check.ParentContainer)
            Dim bar As DevEx.MaintenanceFormBarManager = DirectCast(host.CreateComponent(GetType(DevEx.MaintenanceFormBarManager)), DevEx.MaintenanceFormBarManager)
            Assert.Same(form, bar.ParentContainer)

            ' With no primary object the default stays empty until BusinessObjectEvaluated is reset.
            Dim calc As DevEx.CalcEdit = DirectCast(host.CreateComponent(GetType(DevEx.CalcEdit)), DevEx.CalcEdit)
            Dim primary As BusinessLayer = form.PrimaryBusinessObject
            form.PrimaryBusinessObject = Nothing
            ' The default is taken at the first read, not at creation. Calc was created while the
            ' form had a primary object, yet this read, made while there is none, gives Nothing.
            Assert.Null(calc.BusinessObject)
            form.PrimaryBusinessObject = primary
            Assert.Null(calc.BusinessObject)
            calc.BusinessObjectEvaluated = False
            Assert.Same(primary, calc.BusinessObject)
        End Using
    End Sub

    <Fact>
    Public Sub J3_ARootThatIsNoContainerIsReported()
        Using surface As New DesignSurface
            ' The root here is a UserControl, which the check does not accept as its container.
            surface.BeginLoad(GetType(UserControl))
            Dim host As IDesignerHost = DirectCast(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim check As DevEx.CheckEdit = DirectCast(host.CreateComponent(GetType(DevEx.CheckEdit)), DevEx.CheckEdit)
            Dim message As String = Nothing
            ' Reading ParentContainer shows a message window and waits until it closes. A timer
            ' started beforehand therefore looks for that window every 200 ms and closes it.
            Using closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub()
                                            ' The open forms are copied to a list first, because
                                            ' closing a form removes it from Application.OpenForms
                                            ' while it is being enumerated.
                                            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                If f.Text = "Invalid StrataFrame Container" Then
                                                    message = f.Text
                                                    f.Close()
                                                End If
                                            Next
                                        End Sub
                closer.Start()
                Assert.Null(check.ParentContainer)
            End Using
            ' A null container alone is not enough; the message window must also have appeared.
            Assert.NotNull(message)
        End Using
    End Sub

    <Fact>
    Public Sub EditingStateAndDirtyTracking()
        Dim bo As BusinessLayer = SampleBusinessObject()
        Dim states As New List(Of BusinessEditingState)
        AddHandler bo.EditingStateChanged, Sub(e) states.Add(e.EditingState)
        Assert.False(bo.IsDirty)
        ' The new row goes to the end, index 3 of now four rows, and makes the object dirty.
        bo.Add()
        Assert.Equal(4, bo.Count)
        Assert.Equal(3, bo.CurrentRowIndex)
        Assert.True(bo.IsDirty)
        ' Undo drops the added row and leaves the object clean.
        bo.Undo()
        Assert.Equal(3, bo.Count)
        Assert.False(bo.IsDirty)
        bo.Edit()
        Assert.True(bo.IsDirty)
        bo.CurrentRow("Name") = "Zed"
        bo.Save()
        Assert.False(bo.IsDirty)
        ' Saving accepts the edited row back to Unchanged.
        Assert.Equal(DataRowState.Unchanged, bo.CurrentRow.RowState)
        ' With True the deleted row is left pending, so the object is dirty until undone. With
        ' False below, the delete leaves it clean.
        bo.DeleteCurrentRow(True)
        Assert.Equal(2, bo.Count)
        Assert.True(bo.IsDirty)
        bo.Undo()
        Assert.Equal(3, bo.Count)
        bo.DeleteCurrentRow(False)
        Assert.Equal(2, bo.Count)
        Assert.False(bo.IsDirty)
        ' Seven calls raise seven changes: Adding for Add, Editing for Edit, and NoChanges for
        ' each undo, save and delete, whether or not the delete left the object dirty.
        Assert.Equal({BusinessEditingState.Adding, BusinessEditingState.NoChanges, BusinessEditingState.Editing, BusinessEditingState.NoChanges,
                      BusinessEditingState.NoChanges, BusinessEditingState.NoChanges, BusinessEditingState.NoChanges}, states.ToArray())
    End Sub

    <Fact>
    Public Sub NavigationStopsAtTheEndsAndReportsThePosition()
        Dim bo As BusinessLayer = SampleBusinessObject()
        Dim positions As New List(Of BusinessNavigatedPosition)
        AddHandler bo.Navigated, Sub(e) positions.Add(e.NavigatedPosition)
        ' Moving before the first row or after the last keeps the position and raises no event, so
        ' six moves report four positions.
        bo.MovePrevious()
        Assert.Equal(0, bo.CurrentRowIndex)
        bo.MoveNext()
        bo.MoveLast()
        bo.MoveNext()
        Assert.Equal(2, bo.CurrentRowIndex)
        bo.MoveFirst()
        bo.MoveToRow(bo.CurrentDataTable.Rows(1))
        ' MoveNext to row 1 reports Middle, MoveLast reports Last, MoveFirst reports First, and
        ' MoveToRow on row 1 reports Middle.
        Assert.Equal({BusinessNavigatedPosition.Middle, BusinessNavigatedPosition.Last, BusinessNavigatedPosition.First, BusinessNavigatedPosition.Middle}, positions.ToArray())
    End Sub

End Class
