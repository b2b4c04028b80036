Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' Jobs J1 to J3: editors bound to a business object's fields, the read-only state it manages,
''' and the default to the form's primary business object in the designer; then the business
''' object's rules.
''' </summary>
Public Class BusinessBindingTests

    Friend Shared Function SampleBusinessObject() As BusinessLayer
        Dim t As New DataTable
        t.Columns.Add("Name", GetType(String))
        t.Columns.Add("Amount", GetType(Decimal))
        t.Columns.Add("Active", GetType(Boolean))
        t.Columns.Add("Shade", GetType(Color))
        t.Columns.Add("Due", GetType(DateTime))
        t.Columns.Add("Photo", GetType(Image))
        t.Rows.Add("Ann", 1.5D, True, Color.Red, #1/2/2020#, New Bitmap(2, 2))
        t.Rows.Add("Bob", 2.5D, False, Color.Blue, #3/4/2021#, New Bitmap(3, 3))
        t.Rows.Add("Cy", 9D, True, Color.Green, #5/6/2022#, New Bitmap(4, 4))
        t.AcceptChanges()
        Dim bo As New BusinessLayer
        bo.CurrentDataTable = t
        Return bo
    End Function

    <Fact>
    Public Sub J1_EachEditorShowsItsFieldWritesBackAndFollowsTheRecord()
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

        For Each c As Object() In cases
            Dim control As Control = DirectCast(c(0), Control)
            Dim bindable As IBusinessBindable = DirectCast(control, IBusinessBindable)
            Dim field As String = CStr(c(1))
            Dim bo As BusinessLayer = SampleBusinessObject()
            Using form As New BaseForm
                form.Controls.Add(control)
                bindable.BindingField = field
                bindable.BusinessObject = bo
                form.Show()
                Dim name As String = control.GetType().Name
                Assert.True(Object.Equals(bo.CurrentRow(field), CallByName(control, bindable.BindingProperty, CallType.Get)), name & " shows the field")
                bo.Edit()
                CallByName(control, bindable.BindingProperty, CallType.Let, c(2))
                Assert.True(Object.Equals(c(2), bo.CurrentRow(field)), name & " writes back")
                bo.MoveNext()
                Assert.True(Object.Equals(bo.CurrentDataTable.Rows(1)(field), CallByName(control, bindable.BindingProperty, CallType.Get)), name & " follows the record")
            End Using
        Next
    End Sub

End Class
