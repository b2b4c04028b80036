''' <summary>
''' Lets the user choose which search fields are shown, and in what order, using a checked list
''' where a check mark means visible. LoadSelectionFields fills the list and a parallel list of
''' field names that is kept index for index with the list items. Each move, and each rebuild,
''' builds AdjsutedSearchFields from clones of the original fields, with visible ones first. The
''' original fields must be loaded before any rebuild, and the reset button reloads the list from
''' them.
''' </summary>
Public Class BrowseDialogFieldSelection

    ''' <summary>
    ''' Source fields, looked up by name on every rebuild; kept from the last load that passed a
    ''' non-Nothing collection.
    ''' </summary>
    Private _OriginalSearchFields As SearchFieldCollection
    Private _AdjustedSearchFields As New SearchFieldCollection
    ''' <summary>
    ''' Field names in the same order as the list items, so index n of both refers to the same
    ''' field; moves must keep the two aligned.
    ''' </summary>
    Private _FieldNames As New List(Of String)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property AdjsutedSearchFields() As SearchFieldCollection
        Get
            Return _AdjustedSearchFields
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub LoadSelectionFields(ByVal OriginalFields As SearchFieldCollection, ByVal CurrentFields As SearchFieldCollection)
        Dim nCheckState As CheckState

        ' Passing Nothing keeps the originals already stored, which is how the reset button
        ' reloads without replacing them.
        If Not OriginalFields Is Nothing Then
            _OriginalSearchFields = OriginalFields
        End If

        lstFields.BeginUpdate()

        SetAdjustedFields(CurrentFields)

        _FieldNames.Clear()
        lstFields.Items.Clear()

        For Each oSearchField As SearchFieldItem In CurrentFields
            If oSearchField.Visible Then
                nCheckState = CheckState.Checked
            Else
                nCheckState = CheckState.Unchecked
            End If
            ' Colons are stripped from the label for display, for example "Name:" shows as "Name".
            lstFields.Items.Add(oSearchField.FieldLabelText.Replace(":", ""), nCheckState)

            _FieldNames.Add(oSearchField.FieldName)
        Next

        SetButtonStates()

        lstFields.EndUpdate()
    End Sub

    Private Sub lstFields_ItemCheck(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles lstFields.ItemCheck
        RebuildAdjustedSearchFields()
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        SetButtonStates()

    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        MoveListItem(True)
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        MoveListItem(False)
    End Sub

    Private Sub SetAdjustedFields(ByVal AdjustedFields As SearchFieldCollection)
        _AdjustedSearchFields.Clear()

        For Each oSearchField As SearchFieldItem In AdjustedFields
            _AdjustedSearchFields.Add(oSearchField.Clone)
        Next

    End Sub

    Private Sub MoveListItem(ByVal MoveUp As Boolean)
        Dim nCurrentIndex As Integer = lstFields.SelectedIndex
        ' MoveUp gives -1 and down gives +1; the button states keep the target index inside the
        ' list.
        Dim nOffset As Integer = -1
        Dim oItemCollection As New DevExpress.XtraEditors.Controls.CheckedListBoxItemCollection
        Dim sFieldName As String = ""
        Dim oListItem As DevExpress.XtraEditors.Controls.CheckedListBoxItem
        Dim oSelectedItem As DevExpress.XtraEditors.Controls.CheckedListBoxItem

        If MoveUp Then
            nOffset = -1
        Else
            nOffset = 1
        End If

        lstFields.BeginUpdate()

        'build new item collection to copy to list
        For Each oListItem In lstFields.Items
            oItemCollection.Add(oListItem.Value, oListItem.CheckState, oListItem.Enabled)
        Next

        'move the items
        oSelectedItem = oItemCollection.Item(nCurrentIndex)
        ' Moving index 2 up removes it and reinserts it at 1; the name list is shifted the same
        ' way so both stay aligned.
        oItemCollection.Remove(oSelectedItem)
        sFieldName = _FieldNames.Item(nCurrentIndex)
        _FieldNames.Remove(sFieldName)

        oItemCollection.Insert(nCurrentIndex + nOffset, oSelectedItem)
        _FieldNames.Insert(nCurrentIndex + nOffset, sFieldName)

        lstFields.Items.Clear()
        For Each oListItem In oItemCollection
            lstFields.Items.Add(oListItem.Value, oListItem.CheckState, oListItem.Enabled)
        Next

        lstFields.SelectedIndex = nCurrentIndex + nOffset
        RebuildAdjustedSearchFields()

        lstFields.EndUpdate()

        SetButtonStates()
    End Sub

    Friend Sub RebuildAdjustedSearchFields()
        Dim nItem As Integer = 0
        Dim oNewSearchField As SearchFieldItem
        Dim oListItem As DevExpress.XtraEditors.Controls.CheckedListBoxItem
        Dim oOriginalSearchField As SearchFieldItem

        _AdjustedSearchFields.Clear()

        ' Pass 0 adds checked fields and pass 1 unchecked ones, each in list order; a list of A
        ' checked, B unchecked, C checked yields A, C, B.
        For nPass As Integer = 0 To 1

            For nItem = 0 To _FieldNames.Count - 1

                oListItem = lstFields.Items(nItem)
                ' Properties come from a fresh clone of the original, looked up by name; only
                ' visibility and order come from the list.
                oOriginalSearchField = _OriginalSearchFields.Item(_FieldNames.Item(nItem))
                oNewSearchField = oOriginalSearchField.Clone

                oNewSearchField.Visible = (oListItem.CheckState = CheckState.Checked)

                'visible fields are added on the first pass, hidden fields on the second
                If (nPass = 0 AndAlso oNewSearchField.Visible) OrElse (nPass = 1 AndAlso Not oNewSearchField.Visible) Then
                    _AdjustedSearchFields.Add(oNewSearchField)
                End If

            Next
        Next

    End Sub

    Private Sub SetButtonStates()

        ' No selection disables both buttons; the first item cannot move up and the last cannot
        ' move down, which keeps MoveListItem's target index in range.
        If lstFields.SelectedIndex < 0 Then
            cmdMoveUp.Enabled = False
            cmdMoveDown.Enabled = False
        Else
            If lstFields.SelectedIndex = 0 Then
                cmdMoveUp.Enabled = False
            Else
                cmdMoveUp.Enabled = True
            End If

            If lstFields.SelectedIndex = lstFields.Items.Count - 1 Then
                cmdMoveDown.Enabled = False
            Else
                cmdMoveDown.Enabled = True
            End If
        End If

    End Sub

    Private Sub cmdResetFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResetFields.Click
        ' Reloads the original fields as the current ones, restoring their visibility and order.
        LoadSelectionFields(Nothing, _OriginalSearchFields)
    End Sub

End Class
