Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' The values are out of step with both the declaration order and the alphabetical order. The sort
''' tests can therefore show whether items are ordered by name, by value or left as declared.
''' </summary>
Public Enum ComboShade
    DeepRed = 5
    Green = 1
    SkyBlue = 3
End Enum

''' <summary>Job J6: filling a ComboBoxEdit on a shown BaseForm, then the list rules.</summary>
Public Class ComboBoxEditTests

    ''' <summary>
    ''' Adds each combo and sets its container. It makes the combo an enum list of ComboShade unless
    ''' a name was already given, then shows the form; a test may switch the population type
    ''' afterwards.
    ''' </summary>
    Private Shared Function Shown(ByVal ParamArray combos() As DevEx.ComboBoxEdit) As BaseForm
        Dim f As New BaseForm
        For Each c As DevEx.ComboBoxEdit In combos
            f.Controls.Add(c)
            c.ParentContainer = f
            If c.PopulationEnumName = "" Then c.PopulationEnumName = GetType(ComboShade).FullName
            c.PopulationType = ListPopulationType.Enumeration
        Next
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Joins the display texts of the items in list order.
    ''' </summary>
    Private Shared Function Shows(ByVal c As DevEx.ComboBoxEdit) As String
        Return String.Join(",", c.Properties.Items.Cast(Of String)())
    End Function

    <Fact>
    Public Sub J6_DataSourceFillsItemsInRowOrderAndSelectsByValue()
        Dim t As New DataTable
        t.Columns.Add("N") : t.Columns.Add("V", GetType(Integer))
        t.Rows.Add("b", 20) : t.Rows.Add("a", 10) : t.Rows.Add("c", 30)
        Dim c As New DevEx.ComboBoxEdit
        Using Shown(c)
            c.DataSource = t : c.DisplayMember = "N" : c.ValueMember = "V"
            ' Items follow the table's row order, not the display text, and are chosen by their
            ' value.
            Assert.Equal("b,a,c", Shows(c))
            c.SelectedValue = 10
            Assert.Equal("a", c.Text)
            Assert.Equal(10, c.SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub J6_EnumPopulationListsTheMembersWithTheirValues()
        Dim c As New DevEx.ComboBoxEdit
        Using Shown(c)
            ' Enum lists fill on Requery, which gives the names sorted ascending when nothing else
            ' is set.
            c.Requery()
            Assert.Equal("DeepRed,Green,SkyBlue", Shows(c))
            c.SelectedValue = 3
            Assert.Equal("SkyBlue", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub J6_BusinessObjectPopulationFillsFromTheListPopulatingHandler()
        Dim c As New DevEx.ComboBoxEdit
        Using Shown(c)
            c.PopulationType = ListPopulationType.BusinessObject
            c.PopulationDataSourceSettings = New ListPopulationSettings With {.BusinessObject = New BusinessLayer, .DisplayMember = "N", .ValueMember = "V"}
            ' Arguments passed to Requery arrive in e.Parameters, so the handler builds x1 to x3
            ' from "x".
            AddHandler c.ListPopulating, Sub(e)
                                             Dim t As New DataTable
                                             t.Columns.Add("N") : t.Columns.Add("V", GetType(Integer))
                                             For i As Integer = 1 To 3 : t.Rows.Add(CStr(e.Parameters(0)) & i, i) : Next
                                             t.AcceptChanges()
                                             ' Row 1 is deleted after acceptance, so it stays in
                                             ' the table as Deleted and the list must skip it.
                                             t.Rows(1).Delete()
                                             e.BusinessObject.CurrentDataTable = t
                                         End Sub
            c.Requery("x")
            Assert.Equal("x1,x3", Shows(c))
            c.SelectedValue = 3
            Assert.Equal("x3", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub J6_PopulateOnLoadFillsANamedComboWhenTheFormIsShown()
        Dim t As New DataTable
        t.Columns.Add("Shade", GetType(Integer)) : t.Rows.Add(3)
        Dim bo As New BusinessLayer With {.CurrentDataTable = t}
        ' Only onLoad is both named and set to fill on load. Unnamed has the option but no name,
        ' and inherited has a name but not the option, so only onLoad holds the three members
        ' after showing.
        Dim onLoad As New DevEx.ComboBoxEdit With {.Name = "OnLoad", .PopulateOnLoad = PopulateOnLoadOptions.PopulateOnLoad, .BindingField = "Shade"}
        Dim unnamed As New DevEx.ComboBoxEdit With {.PopulateOnLoad = PopulateOnLoadOptions.PopulateOnLoad}
        Dim inherited As New DevEx.ComboBoxEdit With {.Name = "Inherited"}
        Using f As New BaseForm With {.PrimaryBusinessObject = bo}
            For Each c As DevEx.ComboBoxEdit In {onLoad, unnamed, inherited}
                f.Controls.Add(c)
                c.ParentContainer = f
                c.PopulationType = ListPopulationType.Enumeration
                c.PopulationEnumName = GetType(ComboShade).FullName
            Next
            onLoad.BusinessObject = bo
            f.Show()
            Assert.Equal({3, 0, 0}, {onLoad, unnamed, inherited}.Select(Function(c) c.Properties.Items.Count))
            ' The record's value shows once the list is filled.
            Assert.Equal(3, onLoad.SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub J6_EnumItemsAreOmittedAndPascalCaseSplit()
        ' Green is left out, and each remaining name is split before its inner capitals.
        Dim c As New DevEx.ComboBoxEdit With {.EnumItemsToOmit = {"Green"}, .EnumSeparatePascalCase = True}
        Using Shown(c)
            c.Requery()
            Assert.Equal("Deep Red,Sky Blue", Shows(c))
        End Using
    End Sub

    <Fact>
    Public Sub J6_TopMostItemComesFirstWhateverTheSort()
        Dim c As New DevEx.ComboBoxEdit With {.TopMostItem = New TopMostListItem("None", 0)}
        Using Shown(c)
            c.Requery()
            ' Ascending by name gives DeepRed, Green, SkyBlue, and descending reverses that.
            ' Unsorted gives Green, SkyBlue, DeepRed, the order of their values 1, 3, 5. "None"
            ' stays first each time.
            Assert.Equal("None,DeepRed,Green,SkyBlue", Shows(c))
            c.SortDirection = SortOrder.Descending : c.Requery()
            Assert.Equal("None,SkyBlue,Green,DeepRed", Shows(c))
            c.Sorted = False : c.Requery()
            Assert.Equal("None,Green,SkyBlue,DeepRed", Shows(c))
            ' The top item carries value 0 and can be selected like any member.
            c.SelectedValue = 0
            Assert.Equal("None", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub J6_SelectedValueNotInTheListKeepsTheSelection()
        Dim c As New DevEx.ComboBoxEdit
        Using Shown(c)
            c.Requery()
            ' Nothing is selected right after filling.
            Assert.Null(c.SelectedValue)
            ' A value that no item holds is ignored, neither clearing nor changing the selection.
            c.SelectedValue = 99
            Assert.Null(c.SelectedValue)
            c.SelectedValue = 1
            c.SelectedValue = 99
            Assert.Equal(1, c.SelectedValue)
            Assert.Equal("Green", c.Text)
        End Using
    End Sub

End Class
