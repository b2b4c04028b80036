Imports System.Text.RegularExpressions
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Fills list controls from an enumeration or from a business object.
    ''' </summary>
    Public NotInheritable Class ListControl

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds the control's items as its PopulationType says, sorts them when Sorted, puts a
        ''' non-empty TopMostItem first, and hands them to the control as a table of "Display" and
        ''' "Value" columns. The parameters go to the ListPopulating handler.
        ''' </summary>
        Public Shared Sub PopulateCombo(ByVal Control As IListControl, ByVal ParamArray Parameters() As Object)
            Dim items As New List(Of ComboBoxItem)
            If Control.PopulationType = ListPopulationType.Enumeration Then
                AddEnumItems(Control, items)
            Else
                AddBusinessObjectItems(Control, items, Parameters)
            End If

            If Control.Sorted Then
                If Control.SortDirection = System.Windows.Forms.SortOrder.Descending Then
                    items = items.OrderByDescending(Function(i) i.Display, StringComparer.CurrentCultureIgnoreCase).ToList()
                Else
                    items = items.OrderBy(Function(i) i.Display, StringComparer.CurrentCultureIgnoreCase).ToList()
                End If
            End If
            If Not Control.TopMostItem.IsEmpty Then
                items.Insert(0, Control.TopMostItem)
            End If

            Dim table As New DataTable
            table.Columns.Add("Display", GetType(String))
            table.Columns.Add("Value", GetType(Object))
            For Each cbi As ComboBoxItem In items
                table.Rows.Add(cbi.Display, cbi.Value)
            Next

            ' The control repopulates whenever one of the three is set while all three are set, so
            ' the old table goes first and the new one comes last.
            Dim target As IListDataSource = CType(Control, IListDataSource)
            target.DataSource = Nothing
            target.DisplayMember = "Display"
            target.ValueMember = "Value"
            target.DataSource = table
        End Sub

        ''' <summary>
        ''' One item per member of the enumeration named by PopulationEnumName, in value order, less
        ''' the omitted names. The value is the member's underlying integer value.
        ''' </summary>
        Private Shared Sub AddEnumItems(ByVal Control As IListControl, ByVal Items As List(Of ComboBoxItem))
            Dim enumType As Type = FindType(Control.PopulationEnumName)
            Dim underlying As Type = [Enum].GetUnderlyingType(enumType)
            For Each name As String In [Enum].GetNames(enumType)
                If Array.IndexOf(Control.EnumItemsToOmit, name) >= 0 Then Continue For
                Dim display As String = name
                If Control.EnumSeparatePascalCase Then display = Regex.Replace(name, "(?<=.)([A-Z])", " $1")
                Items.Add(New ComboBoxItem(display, Convert.ChangeType([Enum].Parse(enumType, name), underlying)))
            Next
        End Sub

        Private Shared Function FindType(ByVal TypeName As String) As Type
            Dim found As Type = Type.GetType(TypeName)
            If found IsNot Nothing Then Return found
            For Each asm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                found = asm.GetType(TypeName)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Lets the ListPopulating handler fill the settings' business object, then adds one item
        ''' per record that is not deleted.
        ''' </summary>
        Private Shared Sub AddBusinessObjectItems(ByVal Control As IListControl, ByVal Items As List(Of ComboBoxItem), ByVal Parameters() As Object)
            Dim settings As ListPopulationSettings = Control.PopulationDataSourceSettings
            Control.RaiseListPopulatingEvent(New ListPopulatingEventArgs(settings.BusinessObject, Parameters))
            For Each row As DataRow In settings.BusinessObject.CurrentDataTable.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Items.Add(New ComboBoxItem(Convert.ToString(row(settings.DisplayMember)), row(settings.ValueMember)))
            Next
        End Sub

    End Class

End Namespace
