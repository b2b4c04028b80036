Imports System.Globalization
Imports System.Threading
Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' Jobs J4 and J5: initialization of registered objects when the form loads, and localized
''' captions; then the base form's actions on its business objects.
''' </summary>
Public Class BaseFormTests

    ''' <summary>
    ''' The expected order puts the bar manager first, then the button with priority 10, then the
    ''' combo with no priority set, and the check with priority 30 last.
    ''' </summary>
    <Fact>
    Public Sub J4_RegisteredObjectsAreToldAndInitializedInPriorityOrder()
        Using form As New BaseForm
            Dim check As New DevEx.CheckEdit With {.InitializationPriority = 30}
            Dim button As New DevEx.SimpleButton With {.InitializationPriority = 10}
            Dim combo As New DevEx.ComboBoxEdit With {.Name = "cboShipping"}
            Dim bar As New DevEx.MaintenanceFormBarManager
            Dim order As New List(Of String)
            For Each item As Object In New Object() {check, button, combo, bar}
                ' Each listener logs the type name of the object it is attached to and the check's
                ' caption at that moment. The log therefore shows both which object was told and
                ' whether localization had already run.
                AddHandler DirectCast(item, IInitOnFormLoad).ParentFormLoading, Sub() order.Add(item.GetType().Name & ":" & check.Text)
            Next
            form.Controls.AddRange(New Control() {check, button, combo})
            check.ParentContainer = form
            button.ParentContainer = form
            combo.ParentContainer = form
            bar.Form = form
            bar.ParentContainer = form
            ' The key is set before "Keep", so the caption stays "Keep" until the form loads.
            check.LocalizationKey = "Caption.Active"
            check.Text = "Keep"
            form.Show()
            ' Every entry reads "Keep", so no caption had been localized while any object was
            ' being told. The check takes the text for its key only afterwards.
            Assert.Equal({"MaintenanceFormBarManager:Keep", "SimpleButton:Keep", "ComboBoxEdit:Keep", "CheckEdit:Keep"}, order.ToArray())
            Assert.Equal("Active", check.Text)
        End Using
    End Sub

    <Fact>
    Public Sub J5_CaptionsTakeTheTextOfTheCurrentUICulture()
        ' The thread's culture is saved here and put back in the Finally block, so other tests on
        ' this thread keep their culture.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            Thread.CurrentThread.CurrentUICulture = CultureInfo.InvariantCulture
            ' The initializer sets Text first and LocalizationKey second, so assigning a key that
            ' exists for the current culture replaces the caption at once.
            Dim found As New DevEx.SimpleButton With {.Text = "Default", .LocalizationKey = "Caption.Save"}
            Assert.Equal("Save", found.Text)
            ' A key with no entry leaves the caption the control already had.
            Dim missing As New DevEx.CheckEdit With {.Text = "Default", .LocalizationKey = "Caption.Missing"}
            Assert.Equal("Default", missing.Text)

            ' After the form is shown, the found key yields its fr-FR text while the missing key
            ' still leaves the default.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("fr-FR")
            Using form As New BaseForm
                form.Controls.AddRange(New Control() {found, missing})
                found.ParentContainer = form
                missing.ParentContainer = form
                form.Show()
                Assert.Equal("Enregistrer", found.Text)
                Assert.Equal("Default", missing.Text)
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub TheFormsListsPickItsBusinessObjectsAndItActsOnThemAndRelaysTheirChanges()
        Dim primary As BusinessLayer = BusinessBindingTests.SampleBusinessObject()
        Dim child As BusinessLayer = BusinessBindingTests.SampleBusinessObject()
        Dim lookup As BusinessLayer = BusinessBindingTests.SampleBusinessObject()
        ' This object is taken out of form deletes only; it still takes part in save and undo, as
        ' the lists below show.
        lookup.IncludeInFormDelete = False
        Using form As New BaseForm
            form.PrimaryBusinessObject = primary
            form.BusinessObjects.Add(child)
            form.BusinessObjects.Add(lookup)
            ' Adding, editing and navigating act on the primary object alone. Deleting acts on
            ' every object not excluded from it, and saving and undoing act on all of them.
            Assert.Equal({primary}, form.GetListOfAddBOs().ToArray())
            Assert.Equal({primary}, form.GetListOfEditBOs().ToArray())
            Assert.Equal({primary}, form.GetListOfNavigateBOs().ToArray())
            Assert.Equal({primary, child}, form.GetListOfDeleteBOs().ToArray())
            Assert.Equal({primary, child, lookup}, form.GetListOfSaveBOs().ToArray())
            Assert.Equal({primary, child, lookup}, form.GetListOfUndoBOs().ToArray())

            Dim relayed As New List(Of String)
            AddHandler form.FormEditingStateChanged, Sub(e) relayed.Add(e.EditingState.ToString())
            AddHandler form.FormNavigated, Sub(e) relayed.Add(e.NavigatedPosition.ToString())

            ' Only the primary gets a new row, going from 3 to 4, while the child stays at 3.
            form.Add(True)
            Assert.Equal(4, primary.Count)
            Assert.Equal(3, child.Count)
            ' The child is edited directly so that the form's save must clear it too.
            child.Edit()
            form.Save()
            Assert.False(primary.IsDirty OrElse child.IsDirty)

            form.NavigateFirst()
            ' With both flags true, the current row goes from the primary (4 to 3) and the child
            ' (3 to 2) while the lookup keeps its 3 rows. Both changed objects stay dirty until
            ' saved or undone.
            form.Delete(True, True)
            Assert.Equal({3, 2, 3}, {primary.Count, child.Count, lookup.Count})
            Assert.True(primary.IsDirty AndAlso child.IsDirty)
            form.Undo()
            Assert.Equal({4, 3}, {primary.Count, child.Count})
            ' With both flags false only the primary loses a row, 4 to 3, and it is left clean.
            form.Delete(False, False)
            Assert.Equal({3, 3}, {primary.Count, child.Count})
            Assert.False(primary.IsDirty)

            ' Once the child is removed, its own state change is no longer relayed, so the log
            ' holds only the navigation and the edit raised through the form.
            form.BusinessObjects.Remove(child)
            relayed.Clear()
            child.Edit()
            form.NavigateLast()
            form.Edit(True)
            Assert.Equal({"Last", "Editing"}, relayed.ToArray())
        End Using
    End Sub

End Class
