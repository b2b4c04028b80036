Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>Job J8: maintaining records from the toolbar of a shown BaseForm, then its enabling rules.</summary>
Public Class ToolbarTests

    ''' <summary>
    ''' Builds a one-column table from the given names, in order; AcceptChanges marks every row as
    ''' unchanged before the business object sees it.
    ''' </summary>
    Private Shared Function People(ByVal ParamArray names() As String) As BusinessLayer
        Dim t As New DataTable
        t.Columns.Add("Name")
        For Each n As String In names : t.Rows.Add(n) : Next
        t.AcceptChanges()
        Return New BusinessLayer With {.CurrentDataTable = t}
    End Function

    ''' <summary>
    ''' The text box is bound to "Name", and the bar manager is attached to the form; the optional
    ''' setup runs before Show, so each test's settings are in place when the form first appears.
    ''' </summary>
    Private Shared Function Shown(ByVal bo As BusinessLayer, Optional ByVal setup As Action(Of DevEx.MaintenanceFormBarManager) = Nothing) As BaseForm
        Dim f As New BaseForm With {.PrimaryBusinessObject = bo}
        Dim box As New DevEx.TextEdit With {.Name = "NameBox", .BindingField = "Name"}
        f.Controls.Add(box)
        box.BusinessObject = bo
        Dim m As New DevEx.MaintenanceFormBarManager
        m.Form = f
        m.ParentContainer = f
        If setup IsNot Nothing Then setup(m)
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Looks only at ToolStrips that are direct children of the form and returns their
    ''' ToolStripButtons in toolbar order.
    ''' </summary>
    Private Shared Function Buttons(ByVal f As Form) As IEnumerable(Of ToolStripButton)
        Return f.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.OfType(Of ToolStripButton)())
    End Function

    ''' <summary>The shown (and, if asked, enabled) buttons less "cmd", in toolbar order.</summary>
    Private Shared Function Shows(ByVal f As Form, Optional ByVal enabledOnly As Boolean = False) As String
        ' Substring(3) strips the "cmd" prefix, so "cmdNew" becomes "New"; Available means shown,
        ' and enabledOnly further drops disabled buttons.
        Return String.Join(" ", Buttons(f).Where(Function(b) b.Available AndAlso (b.Enabled OrElse Not enabledOnly)).Select(Function(b) b.Name.Substring(3)))
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        ' Single matches on name regardless of visibility and throws if no button or more than one
        ' button matches.
        Buttons(f).Single(Function(b) b.Name = "cmd" & name).PerformClick()
    End Sub

    Private Shared Function Names(ByVal bo As BusinessLayer) As String
        ' Rows are read in table order, so a new record appears at the end of the string.
        Return String.Join(" ", bo.CurrentDataTable.Rows.Cast(Of DataRow).Select(Function(r) r("Name")))
    End Function

    <Fact>
    Public Sub J8_ToolbarAddsSavesEditsUndoesDeletesAndNavigates()
        Dim bo As BusinessLayer = People("Ann", "Bob", "Cy")
        Using f As BaseForm = Shown(bo)
            Dim box As Control = f.Controls("NameBox")
            ' On the first of three records, First and Previous are disabled.
            Assert.Equal("New Edit Delete Next Last", Shows(f, True))
            Click(f, "New")
            Assert.Equal(BusinessEditingState.Adding, bo.EditingState)
            ' While a record is being added, only Save and Undo are enabled.
            Assert.Equal("Save Undo", Shows(f, True))
            box.Text = "Dee"
            Click(f, "Save")
            Assert.Equal("Ann Bob Cy Dee", Names(bo))
            Assert.Equal(BusinessEditingState.NoChanges, bo.EditingState)
            ' The saved record is last, so Next and Last are now disabled.
            Assert.Equal("New Edit Delete First Previous", Shows(f, True))
            Click(f, "Edit")
            Assert.Equal("Save Undo", Shows(f, True))
            box.Text = "Zed"
            Click(f, "Undo")
            ' Undo restores the saved value "Dee" into both the box and the table.
            Assert.Equal("Dee", box.Text)
            Assert.Equal("Ann Bob Cy Dee", Names(bo))
            Click(f, "Delete")
            Assert.Equal("Ann Bob Cy", Names(bo))
            Click(f, "First")
            ' Delete left the current record on "Cy", and First brings the enabling back to the
            ' start-of-list state.
            Assert.Equal("New Edit Delete Next Last", Shows(f, True))
            Click(f, "Next")
            Assert.Equal("Bob", box.Text)
            Assert.Equal("New Edit Delete First Previous Next Last", Shows(f, True))
            Click(f, "Last")
            Assert.Equal("New Edit Delete First Previous", Shows(f, True))
            Click(f, "Previous")
            ' Last moves to "Cy" at index 2, and Previous moves back to index 1.
            Assert.Equal(1, bo.CurrentRowIndex)
            ' All nine shown buttons carry an image.
            Assert.Equal(9, Buttons(f).Where(Function(b) b.Available).Count(Function(b) b.Image IsNot Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub J8_AllowMultipleModifiedRecordsKeepsNewDeleteAndNavigationOnWhileEditing()
        For Each allow As Boolean In {False, True}
            Dim bo As BusinessLayer = People("Ann", "Bob", "Cy")
            Using f As BaseForm = Shown(bo, Sub(m) m.AllowMultipleModifiedRecords = allow)
                Click(f, "Next")
                Click(f, "Edit")
                ' With multiple modified records allowed, editing disables only Edit itself;
                ' otherwise only Save and Undo stay enabled.
                Assert.Equal(If(allow, "New Delete Save Undo First Previous Next Last", "Save Undo"), Shows(f, True))
                If allow Then
                    ' While editing, a Delete stays pending, so Undo brings the record back.
                    Click(f, "Delete")
                    ' The deletion takes effect at once, leaving two records, yet it is undoable.
                    Assert.Equal(2, bo.Count)
                    Click(f, "Undo")
                    Assert.Equal("Ann Bob Cy", Names(bo))
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub J8_AnEmptyBusinessObjectOffersOnlyNewAndOneRecordNoNavigation()
        ' With no names, the table is empty.
        Dim bo As BusinessLayer = People()
        Using f As BaseForm = Shown(bo)
            Assert.Equal("New", Shows(f, True))
            Click(f, "New")
            f.Controls("NameBox").Text = "Ann"
            Click(f, "Save")
            ' With a single record, every navigation button stays disabled.
            Assert.Equal("New Edit Delete", Shows(f, True))
        End Using
    End Sub

    <Fact>
    Public Sub J8_IncludeSettingsHideTheirButtons()
        ' Each pair gives an Include property and the buttons it should hide.
        For Each setting As String() In {({"IncludeNewButton", "New"}), ({"IncludeEditButton", "Edit"}), ({"IncludeDeleteButton", "Delete"}), ({"IncludeSaveAndUndoButtons", "Save Undo"}), ({"IncludeNavigationButtons", "First Previous Next Last"})}
            ' CallByName sets the named property to False on the bar manager.
            Using f As BaseForm = Shown(People("Ann"), Sub(m) CallByName(m, setting(0), CallType.Let, False))
                ' The expected string is the full button list minus the hidden ones; for example,
                ' turning off save and undo gives "New Edit Delete First Previous Next Last", and
                ' disabled buttons still count here.
                Assert.Equal(String.Join(" ", "New Edit Delete Save Undo First Previous Next Last".Split(" "c).Except(setting(1).Split(" "c))), Shows(f))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub J8_BrowseShowsOnlyWithADialogBeforeOrAfterNew()
        For Each before As Boolean In {True, False}
            ' Switched from the other way, then set again: the repeat must not swap back.
            Using f As BaseForm = Shown(People("Ann"), Sub(m)
                                                           m.BrowseDialog = New BrowseDialog
                                                           m.ShowBrowseBeforeNew = Not before
                                                           m.ShowBrowseBeforeNew = before
                                                           m.ShowBrowseBeforeNew = before
                                                       End Sub)
                Assert.StartsWith(If(before, "Browse New Edit", "New Browse Edit"), Shows(f))
            End Using
        Next
        ' With no BrowseDialog assigned, no Browse button appears even when ShowBrowseBeforeNew is
        ' True.
        Using f As BaseForm = Shown(People("Ann"), Sub(m) m.ShowBrowseBeforeNew = True)
            Assert.StartsWith("New Edit", Shows(f))
        End Using
    End Sub

End Class
