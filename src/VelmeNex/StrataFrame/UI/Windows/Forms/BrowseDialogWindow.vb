Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The window of a BrowseDialog: an entry box per visible search field, the field selection,
    ''' a Search button, the results list, and OK and Cancel. OK makes the selected result row the
    ''' business object's current record.
    ''' </summary>
    Public Class BrowseDialogWindow
        Inherits Form

        ''' <summary>
        ''' The dialog supplies the business object, the search fields, the image list and the
        ''' row-populating event that this window uses.
        ''' </summary>
        Private _BrowseDialog As BrowseDialog
        Private _SearchFieldsContainer As BrowseDialogSearchFieldsContainer
        Private _FieldSelection As BrowseDialogFieldSelection
        Private _ResultsList As New ListView
        ''' <summary>
        ''' Entry boxes keyed by field name; BuildEntryBoxes rebuilds this, and IsMatch reads it, so
        ''' only the fields shown filter a search.
        ''' </summary>
        Private _EntryBoxes As New Dictionary(Of String, TextBox)
        ''' <summary>
        ''' Groups keyed by header text, so rows with the same header share one group; Search clears
        ''' it each time.
        ''' </summary>
        Private _Groups As New Dictionary(Of String, ListViewGroup)
        ''' <summary>
        ''' cmdCancel needs no handler because its DialogResult closes the window, while cmdOK has
        ''' none, so its click handler decides whether to close.
        ''' </summary>
        Private WithEvents cmdSearch As New Button
        Private WithEvents cmdOK As New Button
        Private cmdCancel As New Button

        Public Sub New(ByVal Dialog As BrowseDialog)
            Dim pnlCriteria As New Panel
            Dim pnlButtons As New Panel

            _BrowseDialog = Dialog
            Me.Text = "Browse"
            Me.Size = New Size(640, 480)
            Me.StartPosition = FormStartPosition.CenterParent

            _SearchFieldsContainer = New BrowseDialogSearchFieldsContainer(Me)
            _SearchFieldsContainer.Name = "SearchFieldsContainer"
            _SearchFieldsContainer.Dock = DockStyle.Fill
            ' The field panel is docked at the top of the container, and BuildEntryBoxes sets its
            ' height.
            _SearchFieldsContainer.FieldPanel.Dock = DockStyle.Top

            _FieldSelection = New BrowseDialogFieldSelection
            _FieldSelection.Name = "FieldSelection"
            _FieldSelection.Dock = DockStyle.Right
            _FieldSelection.LoadSelectionFields(Dialog.SearchFields, Dialog.SearchFields)
            ' Checking a field, moving one up or down, or resetting them all rebuilds the entry
            ' boxes.
            AddHandler _FieldSelection.lstFields.ItemCheck, AddressOf FieldSelection_Changed
            AddHandler _FieldSelection.cmdMoveUp.Click, AddressOf FieldSelection_Changed
            AddHandler _FieldSelection.cmdMoveDown.Click, AddressOf FieldSelection_Changed
            AddHandler _FieldSelection.cmdResetFields.Click, AddressOf FieldSelection_Changed

            pnlCriteria.Dock = DockStyle.Top
            pnlCriteria.Height = 190
            pnlCriteria.Controls.Add(_SearchFieldsContainer)
            pnlCriteria.Controls.Add(_FieldSelection)

            _ResultsList.Name = "lstResults"
            _ResultsList.Dock = DockStyle.Fill
            _ResultsList.View = View.Details
            _ResultsList.FullRowSelect = True
            _ResultsList.MultiSelect = False
            _ResultsList.HideSelection = False
            _ResultsList.SmallImageList = Dialog.ImageList
            For Each oField As SearchFieldItem In Dialog.SearchFields
                ' Columns are keyed by field name in SearchFields order, the same order Search
                ' fills each row in; a label "Amount:" becomes the header "Amount".
                _ResultsList.Columns.Add(oField.FieldName, oField.FieldLabelText.Replace(":", ""), 120)
            Next

            cmdSearch.Name = "cmdSearch"
            cmdSearch.Text = "Search"
            cmdSearch.Location = New Point(8, 6)
            cmdOK.Name = "cmdOK"
            cmdOK.Text = "OK"
            cmdOK.Location = New Point(460, 6)
            cmdOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            cmdCancel.Name = "cmdCancel"
            cmdCancel.Text = "Cancel"
            cmdCancel.Location = New Point(545, 6)
            cmdCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Cancel closes the modal window through this DialogResult alone.
            cmdCancel.DialogResult = DialogResult.Cancel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 36
            pnlButtons.Width = Me.ClientSize.Width
            pnlButtons.Controls.AddRange(New Control() {cmdSearch, cmdOK, cmdCancel})

            ' The list is added first so it fills what the docked panels leave.
            Me.Controls.Add(_ResultsList)
            Me.Controls.Add(pnlCriteria)
            Me.Controls.Add(pnlButtons)
            ' Enter goes through cmdOK_Click, so it closes the window only when a result is
            ' selected.
            Me.AcceptButton = cmdOK
            Me.CancelButton = cmdCancel

            ' This runs last, once the field panel and the field selection exist, since it reads
            ' both.
            BuildEntryBoxes()
        End Sub

        Public ReadOnly Property SearchFieldsContainer() As BrowseDialogSearchFieldsContainer
            Get
                Return _SearchFieldsContainer
            End Get
        End Property

        Public ReadOnly Property FieldSelection() As BrowseDialogFieldSelection
            Get
                Return _FieldSelection
            End Get
        End Property

        Public ReadOnly Property ResultsList() As ListView
            Get
                Return _ResultsList
            End Get
        End Property

        Private Sub FieldSelection_Changed(ByVal sender As Object, ByVal e As EventArgs)
            BuildEntryBoxes()
        End Sub

        ''' <summary>
        ''' Puts a label and an entry box (named "txt" and the field name) in the field panel for
        ''' each visible field, in the field selection's order. Texts already typed stay with their
        ''' field.
        ''' </summary>
        Private Sub BuildEntryBoxes()
            ' Texts typed so far are kept by field name, so a box rebuilt for the same field gets
            ' its text back.
            Dim oTexts As New Dictionary(Of String, String)
            Dim oPanel As Control = _SearchFieldsContainer.FieldPanel
            ' Each visible field takes 26 pixels from 24 down: with two visible fields, the boxes
            ' sit at 24 and 50, nTop ends at 76 and the panel becomes 84 high.
            Dim nTop As Integer = 24

            For Each oPair As KeyValuePair(Of String, TextBox) In _EntryBoxes
                oTexts(oPair.Key) = oPair.Value.Text
            Next
            _EntryBoxes.Clear()

            oPanel.SuspendLayout()
            ' The control list is copied first because removing from a collection while
            ' enumerating it fails; the old controls are disposed, not just dropped.
            For Each oOld As Control In oPanel.Controls.Cast(Of Control).ToList()
                oPanel.Controls.Remove(oOld)
                oOld.Dispose()
            Next

            For Each oField As SearchFieldItem In _FieldSelection.AdjsutedSearchFields
                If oField.Visible Then
                    Dim oLabel As New Label
                    Dim oBox As New TextBox
                    oLabel.Text = oField.FieldLabelText
                    oLabel.SetBounds(8, nTop + 3, 110, 20)
                    oBox.Name = "txt" & oField.FieldName
                    ' The box fills the panel's width less 130 pixels, which leaves a 10-pixel
                    ' right margin past the 120-pixel label area, and the anchors keep it
                    ' stretching with the panel.
                    oBox.SetBounds(120, nTop, oPanel.Width - 130, 20)
                    oBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    If oTexts.ContainsKey(oField.FieldName) Then oBox.Text = oTexts(oField.FieldName)
                    oPanel.Controls.Add(oLabel)
                    oPanel.Controls.Add(oBox)
                    ' Only visible fields get an entry here, so the text of a field that is hidden
                    ' and then shown again is not kept.
                    _EntryBoxes(oField.FieldName) = oBox
                    nTop += 26
                End If
            Next

            oPanel.Height = nTop + 8
            oPanel.ResumeLayout()
        End Sub

        ''' <summary>
        ''' Lists the business object's records that are not deleted and whose fields contain,
        ''' ignoring case, the text of every entry box that is not empty. Each row raises
        ''' EnhancedRowPopulating, and its group, image and appearance are applied.
        ''' </summary>
        Public Sub Search()
            ' The dialog's BusinessObject must be set before a search.
            Dim oBusinessObject As VelmeNex.StrataFrame.Business.BusinessLayer = _BrowseDialog.BusinessObject

            ' Repainting is suspended while the list is cleared and refilled, and resumes at
            ' EndUpdate.
            _ResultsList.BeginUpdate()
            _ResultsList.Items.Clear()
            _ResultsList.Groups.Clear()
            _Groups.Clear()

            ' The table's rows are read in table order rather than through the binding source;
            ' deleted rows are skipped because their current values cannot be read.
            For Each oRow As DataRow In oBusinessObject.CurrentDataTable.Rows
                If oRow.RowState <> DataRowState.Deleted AndAlso IsMatch(oRow) Then
                    Dim oValues As New ListViewPopulationColumnValueCollection
                    For Each oField As SearchFieldItem In _BrowseDialog.SearchFields
                        oValues.Add(FieldText(oRow, oField.FieldName))
                    Next

                    ' ToArray is taken only after the event, so a handler's changes to the values
                    ' show in the row.
                    Dim e As New EnhancedRowPopulatingEventArgs(oRow, oValues, oBusinessObject)
                    _BrowseDialog.RaiseEnhancedRowPopulating(e)

                    Dim oItem As New ListViewItem(oValues.ToArray())
                    ' The row travels in Tag so that OK can make it current.
                    oItem.Tag = oRow
                    If e.UseGroup Then
                        ' A group is created the first time its header text appears, and groups
                        ' are turned on only once a row asks for one.
                        If Not _Groups.ContainsKey(e.GroupHeaderText) Then
                            _Groups(e.GroupHeaderText) = New ListViewGroup(e.GroupHeaderText, e.GroupHeaderText)
                            _ResultsList.Groups.Add(_Groups(e.GroupHeaderText))
                            _ResultsList.ShowGroups = True
                        End If
                        oItem.Group = _Groups(e.GroupHeaderText)
                    End If
                    ' A setting that is neither Key nor Index leaves the row without an image.
                    If e.ImageKeyOrIndex = ListViewImageKeyOrIndex.Key Then
                        oItem.ImageKey = e.ImageKey
                    ElseIf e.ImageKeyOrIndex = ListViewImageKeyOrIndex.Index Then
                        oItem.ImageIndex = e.ImageIndex
                    End If
                    If e.UseRowAppearance AndAlso e.RowAppearance IsNot Nothing Then
                        ' Color.Empty and a missing font keep the list's own appearance for that
                        ' part.
                        If e.RowAppearance.BackColor <> Color.Empty Then oItem.BackColor = e.RowAppearance.BackColor
                        If e.RowAppearance.ForeColor <> Color.Empty Then oItem.ForeColor = e.RowAppearance.ForeColor
                        If e.RowAppearance.Font IsNot Nothing Then oItem.Font = e.RowAppearance.Font
                    End If
                    _ResultsList.Items.Add(oItem)
                End If
            Next

            _ResultsList.EndUpdate()
        End Sub

        ''' <summary>
        ''' Empty boxes are ignored, and every non-empty box must appear in its field, ignoring
        ''' case. For example, "ar" matches "Garden" and "CAR" but not "rain"; numbers are compared
        ''' as their current-culture text.
        ''' </summary>
        Private Function IsMatch(ByVal Row As DataRow) As Boolean
            For Each oPair As KeyValuePair(Of String, TextBox) In _EntryBoxes
                If oPair.Value.Text.Length > 0 AndAlso _
                   FieldText(Row, oPair.Key).IndexOf(oPair.Value.Text, StringComparison.CurrentCultureIgnoreCase) < 0 Then
                    Return False
                End If
            Next
            Return True
        End Function

        Private Function FieldText(ByVal Row As DataRow, ByVal FieldName As String) As String
            ' A null field reads as empty text, so it shows blank and fails any non-empty box.
            If Row.IsNull(FieldName) Then Return ""
            Return Row(FieldName).ToString()
        End Function

        Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
            Search()
        End Sub

        ''' <summary>
        ''' With a result selected, makes its row current and closes with OK; otherwise stays open.
        ''' </summary>
        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            ' With no selection, DialogResult stays unset and the modal window stays open.
            If _ResultsList.SelectedItems.Count = 0 Then Return
            ' MoveToRow finds the row in the binding source and makes it current, which raises
            ' Navigated; setting OK then closes the window.
            _BrowseDialog.BusinessObject.MoveToRow(DirectCast(_ResultsList.SelectedItems(0).Tag, DataRow))
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
