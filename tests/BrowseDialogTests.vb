Imports DevExpress.XtraEditors
Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' Jobs J9 and J10: browsing for a record, and choosing and ordering the search fields.
''' </summary>
Public Class BrowseDialogTests

    ''' <summary>
    ''' Four accepted rows: three names contain "an" in some case and two cities are Rome, which the
    ''' search and grouping tests rely on.
    ''' </summary>
    Private Shared Function People() As BrowseDialog
        Dim t As New DataTable
        t.Columns.Add("Name", GetType(String))
        t.Columns.Add("City", GetType(String))
        t.Rows.Add("Ann", "Paris")
        t.Rows.Add("Bob", "Rome")
        t.Rows.Add("Anna", "Rome")
        t.Rows.Add("Hannah", "Oslo")
        ' Accepting makes every row Unchanged, so a later Delete marks a row as Deleted and leaves
        ' it in the table instead of removing it.
        t.AcceptChanges()
        Dim d As New BrowseDialog
        d.BusinessObject = New BusinessLayer
        d.BusinessObject.CurrentDataTable = t
        d.SearchFields.Add(New SearchFieldItem("Name", "Name:"))
        d.SearchFields.Add(New SearchFieldItem("City", "City:"))
        Return d
    End Function

    ''' <summary>
    ''' Searches nested controls too and returns Nothing when no control has that name, which the
    ''' tests use to see that an entry box was removed.
    ''' </summary>
    Private Shared Function Box(ByVal w As Form, ByVal name As String) As Control
        Return w.Controls.Find(name, True).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Gives the adjusted field order as one string, with "-" after each field that is not visible,
    ''' e.g. "Name,City,Zip-".
    ''' </summary>
    Private Shared Function Names(ByVal w As BrowseDialogWindow) As String
        Return String.Join(",", w.FieldSelection.AdjsutedSearchFields.Select(Function(f) f.FieldName & If(f.Visible, "", "-")))
    End Function

    <Fact>
    Public Sub J9_BrowseButtonSearchesDecoratesAndOkMakesTheChoiceCurrent()
        Dim d As BrowseDialog = People()
        ' The handler turns on grouping and row appearance, so the header, image and colour it
        ' sets must show on every result.
        AddHandler d.EnhancedRowPopulating,
            Sub(e)
                e.UseGroup = True
                e.GroupHeaderText = CStr(DirectCast(e.RowTag, DataRow)("City"))
                e.ImageIndex = 1
                e.UseRowAppearance = True
                e.RowAppearance.BackColor = Color.Yellow
            End Sub
        Dim items As ListViewItem() = Nothing
        ' Clicking the browse button blocks until the window closes, so the timer's tick, run
        ' while the window is up, drives the window.
        Using form As New BaseForm, bar As New DevEx.MaintenanceFormBarManager, timer As New Timer
            Dim edit As New DevEx.TextEdit
            form.PrimaryBusinessObject = d.BusinessObject
            form.Controls.Add(edit)
            edit.BindingField = "Name"
            edit.BusinessObject = d.BusinessObject
            bar.Form = form
            bar.ParentContainer = form
            bar.BrowseDialog = d
            form.Show()
            AddHandler timer.Tick,
                Sub()
                    ' The timer is stopped first so the tick runs once, even if the window is
                    ' still open when it would fire again.
                    timer.Stop()
                    Dim w = Application.OpenForms.OfType(Of BrowseDialogWindow).Last()
                    Try
                        ' "AN" matches Ann, Anna and Hannah regardless of case, but not Bob.
                        Box(w, "txtName").Text = "AN"
                        w.Search()
                        items = w.ResultsList.Items.Cast(Of ListViewItem).ToArray()
                        ' The last result is Hannah, the table's fourth row, so accepting should
                        ' make row index 3 current.
                        items.Last().Selected = True
                        w.AcceptButton.PerformClick()
                    Finally
                        ' Closing here keeps a failed step from leaving the window open and the
                        ' browse click blocked.
                        If w.Visible Then w.Close()
                    End Try
                End Sub
            timer.Start()
            form.Controls.OfType(Of ToolStrip).Single().Items("cmdBrowse").PerformClick()
            Assert.Equal({"Ann", "Anna", "Hannah"}, items.Select(Function(i) i.Text))
            Assert.Equal({"Paris", "Rome", "Oslo"}, items.Select(Function(i) i.Group.Header))
            Assert.All(items, Sub(i) Assert.Equal(1, i.ImageIndex))
            Assert.All(items, Sub(i) Assert.Equal(Color.Yellow, i.BackColor))
            Assert.Equal(3, d.BusinessObject.CurrentRowIndex)
            ' The editor bound to Name follows the record the dialog made current.
            Assert.Equal("Hannah", edit.Text)
        End Using
    End Sub

    <Fact>
    Public Sub J9_EveryFilledBoxMustMatchAndDeletedRowsAreSkipped()
        Dim d As BrowseDialog = People()
        ' Row 2 is Anna in Rome, which would otherwise match both boxes.
        d.BusinessObject.CurrentDataTable.Rows(2).Delete()
        Using w As BrowseDialogWindow = d.CreateWindow()
            ' Every filled box must match. Ann fails on Paris, Bob has no "n", Anna is deleted,
            ' and Hannah in Oslo passes.
            Box(w, "txtName").Text = "N"
            Box(w, "txtCity").Text = "o"
            w.Search()
            Assert.Equal({"Hannah"}, w.ResultsList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        End Using
    End Sub

    <Fact>
    Public Sub J9_UnsetFlagsLeaveRowsPlainAndHandlerTextsAreShown()
        Dim d As BrowseDialog = People()
        AddHandler d.EnhancedRowPopulating,
            Sub(e)
                ' Texts and colours are set without UseGroup or UseRowAppearance, so they must not
                ' show. The image index and the changed values are applied anyway.
                e.GroupHeaderText = "G"
                e.RowAppearance.BackColor = Color.Yellow
                If e.Values(0) = "Ann" Then e.ImageIndex = 0
                e.Values(1) = e.Values(1).ToUpper()
            End Sub
        Using w As BrowseDialogWindow = d.CreateWindow()
            w.Search()
            Dim items = w.ResultsList.Items.Cast(Of ListViewItem)()
            ' Only Ann's row got an image index; the others keep -1, the ListViewItem default.
            Assert.Equal({0, -1, -1, -1}, items.Select(Function(i) i.ImageIndex))
            Assert.All(items, Sub(i) Assert.Null(i.Group))
            Assert.All(items, Sub(i) Assert.NotEqual(Color.Yellow, i.BackColor))
            ' The first result is Ann, whose city the handler upper-cased before the row was
            ' shown.
            Assert.Equal("PARIS", items.First().SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub J9_OkWithoutAChoiceKeepsTheWindowOpen()
        Using w As BrowseDialogWindow = People().CreateWindow()
            w.Show()
            ' Search fills the list but selects nothing, so the accept button must neither set a
            ' result nor close the window.
            w.Search()
            w.AcceptButton.PerformClick()
            Assert.Equal(DialogResult.None, w.DialogResult)
            Assert.True(w.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J10_ChecksRegroupUpDownMoveAndResetRestores()
        Dim d As BrowseDialog = People()
        ' Zip starts hidden, and checking it makes it visible.
        d.SearchFields.Add(New SearchFieldItem("Zip", "Zip:") With {.Visible = False})
        Using w As BrowseDialogWindow = d.CreateWindow()
            w.Show()
            Dim list = DirectCast(Box(w, "lstFields"), CheckedListBoxControl)
            Dim up = DirectCast(Box(w, "cmdMoveUp"), Button)
            Dim down = DirectCast(Box(w, "cmdMoveDown"), Button)
            Assert.Equal("Name,City,Zip-", Names(w))
            ' Unchecking a field hides it and moves it after every checked field.
            list.SetItemChecked(0, False)
            Assert.Equal("City,Name-,Zip-", Names(w))
            ' Checking the third entry makes Zip visible and places it after City and before the
            ' hidden Name.
            list.SetItemChecked(2, True)
            Assert.Equal("City,Zip,Name-", Names(w))
            list.SetItemChecked(0, True)
            Assert.Equal("Name,City,Zip", Names(w))
            ' With no entry selected, neither move button is enabled.
            Assert.False(up.Enabled OrElse down.Enabled)
            list.SelectedIndex = 0
            ' The first entry cannot move up.
            Assert.False(up.Enabled)
            ' Each click moves Name one place down: first after City, then after Zip.
            down.PerformClick()
            Assert.Equal("City,Name,Zip", Names(w))
            down.PerformClick()
            Assert.Equal("City,Zip,Name", Names(w))
            ' At the bottom, only moving up is possible.
            Assert.True(up.Enabled And Not down.Enabled)
            list.SetItemChecked(0, False)
            up.PerformClick()
            Assert.Equal("Name,Zip,City-", Names(w))
            ' Reset brings back the order and visibility the dialog started with, hiding Zip
            ' again.
            DirectCast(Box(w, "cmdResetFields"), Button).PerformClick()
            Assert.Equal("Name,City,Zip-", Names(w))
        End Using
    End Sub

    <Fact>
    Public Sub J10_TheWindowsEntryBoxesFollowTheSelection()
        Dim d As BrowseDialog = People()
        Using w As BrowseDialogWindow = d.CreateWindow()
            w.Show()
            Dim list = DirectCast(Box(w, "lstFields"), CheckedListBoxControl)
            ' Text typed here is kept when its box moves.
            Box(w, "txtName").Text = "Bob"
            list.SelectedIndex = 0
            DirectCast(Box(w, "cmdMoveDown"), Button).PerformClick()
            Assert.Equal("Bob", Box(w, "txtName").Text)
            ' After the move, the Name box sits below the City box, following the new order.
            Assert.True(Box(w, "txtName").Top > Box(w, "txtCity").Top)
            ' Index 1 is now Name, and unchecking it removes its entry box.
            list.SetItemChecked(1, False)
            Assert.Null(Box(w, "txtName"))
            w.Search()
            ' The "Bob" typed earlier no longer filters, so all four rows come back.
            Assert.Equal(4, w.ResultsList.Items.Count)
        End Using
    End Sub

End Class
