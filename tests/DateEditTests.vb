Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>Job J7: a DateEdit starts blank and shows a bound date, blank again for the null date.</summary>
Public Class DateEditTests

    <Fact>
    Public Sub J7_DateEditShowsNullTextForTheNullDateAndTheBoundDateOtherwise()
        ' A fresh DateEdit that was never bound displays its NullText, and its EditValue starts as
        ' 1 January 1800, the value the control treats as the null date.
        Dim d As New DevEx.DateEdit
        Assert.Equal(d.Properties.NullText, d.Text)
        Assert.Equal(New Date(1800, 1, 1), d.EditValue)

        Dim t As New DataTable
        t.Columns.Add("Due", GetType(Date))
        ' The second row holds that same null date, so moving to it must blank the text again
        ' rather than show a date from 1800.
        t.Rows.Add(#3/4/2021#) : t.Rows.Add(New Date(1800, 1, 1))
        Dim bo As New BusinessLayer With {.CurrentDataTable = t}
        Using f As New BaseForm With {.PrimaryBusinessObject = bo}
            f.Controls.Add(d)
            d.BindingField = "Due"
            d.BusinessObject = bo
            f.Show()
            ' After the form is shown, the first row's value appears in short-date format for the
            ' current culture.
            Assert.Equal(#3/4/2021#.ToShortDateString(), d.Text)
            bo.MoveNext()
            Assert.Equal(d.Properties.NullText, d.Text)
        End Using
    End Sub

End Class
