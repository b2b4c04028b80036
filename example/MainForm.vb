''' <summary>
''' A maintenance form as an application's designer code builds it: a business object with a few
''' customers, the maintenance toolbar with a browse dialog, and one of each editor bound to a
''' field, with a label beside it.
''' </summary>
Public Class MainForm
    Inherits BaseForm

    Private Customers As New BusinessLayer
    Private Toolbar As New MaintenanceFormBarManager
    Private Browser As New BrowseDialog
    ''' <summary>
    ''' Placed counts the controls laid out so far, and Bind turns it into a grid cell of nine rows
    ''' per column: the tenth control (Placed = 9) goes to column 1 at left 12 + 385 = 397 and back
    ''' to the top row at 40.
    ''' </summary>
    Private Placed As Integer = 0

    Public Sub New()
        Me.Text = "VelmeNex StrataFrame DevEx example"
        Me.ClientSize = New Size(980, 340)
        ' The table is assigned before the object becomes primary, and the assignment makes its
        ' first row current, so every editor bound below shows that record.
        Customers.CurrentDataTable = SampleCustomers()
        Me.PrimaryBusinessObject = Customers

        Browser.BusinessObject = Customers
        Browser.SearchFields.Add(New SearchFieldItem("Name", "Name:"))
        Browser.SearchFields.Add(New SearchFieldItem("Amount", "Amount:"))
        Toolbar.Form = Me
        Toolbar.ParentContainer = Me
        Toolbar.BrowseDialog = Browser

        Dim chkActive As New CheckEdit
        chkActive.LocalizationKey = "Example.Active"
        chkActive.ParentContainer = Me
        Dim cmdGreet As New SimpleButton
        cmdGreet.LocalizationKey = "Example.Greet"
        cmdGreet.ParentContainer = Me
        Dim cmdCustomer As New SimpleButton
        ' The Never update mode applies to this button's binding to Name below, so nothing shown
        ' through the button is written back to the record.
        cmdCustomer.DataSourceUpdateMode = DataSourceUpdateMode.Never
        Dim cboShipping As New ComboBoxEdit
        cboShipping.Name = "cboShipping"
        ' The items come from the ShippingMethod enumeration, with Pascal-case names split into
        ' words, and are filled in when the form loads rather than here.
        cboShipping.PopulationType = ListPopulationType.Enumeration
        cboShipping.PopulationEnumName = GetType(ShippingMethod).FullName
        cboShipping.EnumSeparatePascalCase = True
        cboShipping.PopulateOnLoad = PopulateOnLoadOptions.PopulateOnLoad
        cboShipping.ParentContainer = Me

        ' The order of these calls is the on-screen order: with eighteen controls, the first nine
        ' fill column 0 and the rest fill column 1.
        Bind(New TextEdit, "Name")
        Bind(New ButtonEdit, "Name")
        Bind(New HyperLinkEdit, "Name")
        Bind(New MRUEdit, "Name")
        Bind(New MemoEdit, "Name")
        Bind(New MemoExEdit, "Name")
        Bind(New PopupContainerEdit, "Name")
        Bind(cmdCustomer, "Name")
        Bind(New CalcEdit, "Amount")
        Bind(New SpinEdit, "Amount")
        Bind(chkActive, "Active")
        Bind(New ColorEdit, "Shade")
        Bind(New DateEdit, "Due")
        Bind(New TimeEdit, "Due")
        Bind(New PictureEdit, "Photo")
        Bind(cboShipping, "Shipping")
        Dim grpShipping As New RadioGroup
        ' Each radio item's value is the enum's integer, which matches the Integer Shipping column
        ' the group is bound to.
        For Each method As ShippingMethod In [Enum].GetValues(GetType(ShippingMethod))
            grpShipping.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem(CInt(method), method.ToString()))
        Next
        Bind(grpShipping, "Shipping")
        ' With no field, the button is laid out but never bound, and its label says localized
        ' because its text comes from its LocalizationKey instead.
        Bind(cmdGreet, Nothing)
    End Sub

    ''' <summary>
    ''' Binds the editor to the field (if any) as designer code does, then puts it with a label in the next
    ''' cell of a two-column grid below the toolbar.
    ''' </summary>
    Private Sub Bind(ByVal Editor As IBusinessBindable, ByVal Field As String)
        ' The editor must also be a Control, or this cast throws InvalidCastException.
        Dim control As Control = DirectCast(Editor, Control)
        Dim label As New Label
        ' Column is Placed \ 9 and row is Placed Mod 9; the last control (Placed = 17) lands at
        ' left 397, top 40 + 8 * 32 = 296.
        Dim left As Integer = 12 + (Placed \ 9) * 385
        Dim top As Integer = 40 + (Placed Mod 9) * 32

        ' A Nothing field leaves both BindingField and BusinessObject unset, so the control stays
        ' unbound.
        If Field IsNot Nothing Then
            Editor.BindingField = Field
            Editor.BusinessObject = Customers
        End If
        label.Text = control.GetType().Name & " (" & If(Field, "localized") & ")"
        label.SetBounds(left, top + 4, 175, 20)
        ' A RadioGroup gets 390 pixels of width so its four items fit; in column 1 it ends at 397
        ' + 180 + 390 = 967, inside the 980-wide client area.
        control.SetBounds(left + 180, top, If(TypeOf control Is RadioGroup, 390, 190), 26)
        Me.Controls.Add(label)
        Me.Controls.Add(control)
        Placed += 1
    End Sub

    ''' <summary>
    ''' Builds the sample table with one column per bound field; Shipping is stored as an Integer,
    ''' so the ShippingMethod values passed to Rows.Add are kept as their numbers.
    ''' </summary>
    Private Shared Function SampleCustomers() As DataTable
        Dim table As New DataTable("Customers")
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Amount", GetType(Decimal))
        table.Columns.Add("Active", GetType(Boolean))
        table.Columns.Add("Shade", GetType(Color))
        table.Columns.Add("Due", GetType(DateTime))
        table.Columns.Add("Photo", GetType(Image))
        table.Columns.Add("Shipping", GetType(Integer))
        table.Rows.Add("Ada Lovelace", 120.5D, True, Color.SteelBlue, #3/14/2024 9:30:00 AM#, Swatch(Color.SteelBlue), ShippingMethod.Ground)
        table.Rows.Add("Charles Babbage", 75D, False, Color.Orange, #7/1/2024 2:15:00 PM#, Swatch(Color.Orange), ShippingMethod.NextDayAir)
        table.Rows.Add("Grace Hopper", 310.25D, True, Color.SeaGreen, #12/9/2024 11:00:00 AM#, Swatch(Color.SeaGreen), ShippingMethod.PickUpInStore)
        ' Accepting the changes leaves every row Unchanged, so the business object does not report
        ' itself dirty at start-up.
        table.AcceptChanges()
        Return table
    End Function

    ''' <summary>
    ''' Returns a 20 by 20 bitmap filled with one colour; only the Graphics is disposed here, and
    ''' the bitmap goes to the caller.
    ''' </summary>
    Private Shared Function Swatch(ByVal Shade As Color) As Image
        Dim picture As New Bitmap(20, 20)
        Using g As Graphics = Graphics.FromImage(picture)
            g.Clear(Shade)
        End Using
        Return picture
    End Function

End Class
