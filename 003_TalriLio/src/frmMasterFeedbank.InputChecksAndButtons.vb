' Input filtering, change tracking and button handlers for the master feeds grid. On each
' keystroke in a grid cell, CheckKeyISAllowd runs on KeyDown and sets mbAllowKey, which
' CheckNumericInput reads on the following KeyPress to decide whether to check the character
' itself or the clipboard text. The first edit runs the one-time setup in ChangesDone, and
' ChangeStatus flags each edited row and records its feed and tab pair. A successful save clears
' mbChangesMade so the next edit repeats that setup. Copy and paste go through the row header
' context menu, and checked feeds can be written to a .dat list file.
Imports PriroZo
Imports LanriVex
Imports TORTANO

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Name of the edited-by column; together with msLastUpdateDate it marks the columns where both
    ''' key handlers block typing.
    ''' </summary>
    Const msEditedBy As String = "EditedBy"

    ''' <summary>
    ''' Set by ChangesDone on the first edit and cleared only after a successful save; while it is
    ''' True, later edits skip the one-time setup.
    ''' </summary>
    Dim mbChangesMade As Boolean
    ''' <summary>
    ''' Written on KeyDown by CheckKeyISAllowd and read on the following KeyPress by
    ''' CheckNumericInput; True makes the numeric filter test the clipboard text instead of the
    ''' typed character.
    ''' </summary>
    Dim mbAllowKey As Boolean
    ''' <summary>
    ''' Decides the argument given to PasteSelectedRows; the paste call receives its negation.
    ''' </summary>
    Dim mbControlXPressedOnGrid As Boolean
    ''' <summary>
    ''' Holds one entry per distinct pair of feed index and column tag, added by ChangeStatus;
    ''' Contains compares the structure field by field, so repeated edits of the same pair are
    ''' stored once.
    ''' </summary>
    Dim muChagedFeedsAsPerTab As New System.Collections.ObjectModel.Collection(Of ChangedDataAsPerTab)
    ''' <summary>
    ''' Together with miCurrentColIndex, records the grid position captured at the first edit in
    ''' ChangesDone.
    ''' </summary>
    Dim miCurrentRowIndex As Integer
    Dim miCurrentColIndex As Integer
    ''' <summary>
    ''' Reset after a successful save in btnSave_Click.
    ''' </summary>
    Dim mbDateUpdatedManually As Boolean

    Friend WithEvents oGridContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnDelete As System.Windows.Forms.Button

    ''' <summary>
    ''' When the user sets the msField_uNDF_For_CHO_C combo to "True", the row must already hold
    ''' positive rate values, or the combo is reset to "False" and a warning is shown. For example,
    ''' General_Forage 1 with 30HR 5, 120HR 0 and 240HR 8 fails the check and shows message 735.
    ''' </summary>
    Private Sub Check_uNDF_For_CHO_C_TRUE(ByVal Sendor As System.Object, ByVal e As System.EventArgs)
        Try
            Dim arrCombox As ComboBox = TryCast(Sendor, ComboBox)
            If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msField_uNDF_For_CHO_C Then
                If arrCombox.Text = "True" Then
                    If grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.General_Forage).EditedFormattedValue > 0 Then
                        ' Forage rows need the 30, 120 and 240 hour values; the non-short-circuit
                        ' And reads all three cells even when the first one fails.
                        If grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).EditedFormattedValue > 0 And grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).EditedFormattedValue > 0 And grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).EditedFormattedValue > 0 Then
                        Else
                            arrCombox.Text = "False"
                            MessageBox.Show(GetLangString(735), GetLangString(35), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    ElseIf grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.General_Forage).EditedFormattedValue = 0 Then
                        If grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).EditedFormattedValue > 0 And grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).EditedFormattedValue > 0 And grdMasterFeeds.Rows(grdMasterFeeds.CurrentCell.RowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).EditedFormattedValue > 0 Then
                        Else
                            arrCombox.Text = "False"
                            MessageBox.Show(GetLangString(736), GetLangString(35), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors, including failed conversions of cell text in the comparisons, go to the
            ' shared handler and do not reach the grid event.
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown handler that runs before KeyPress and prepares mbAllowKey for CheckNumericInput.
    ''' Ctrl sets it True, so a Ctrl+V paste is judged by the clipboard text. Any Shift combination
    ''' other than Shift+quote also sets it True. Quote, minus and comma keys are suppressed only in
    ''' the text identifier columns. Elsewhere these keys leave mbAllowKey at its previous value.
    ''' </summary>
    Private Sub CheckKeyISAllowd(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim Chk As Boolean
        If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msEditedBy Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msLastUpdateDate Then
            e.Handled = False
            ' Suppressing the key press keeps the edited-by and last-update columns closed to
            ' typing.
            e.SuppressKeyPress = True
        ElseIf e.Control = True Then
            mbAllowKey = True
        ElseIf e.Shift = True Then
            If e.KeyCode = Keys.OemQuotes Then
                Chk = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedName Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msSourceID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLab Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLabSampleID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msTAG_ID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_1 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_2 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_3 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_4

                If Chk Then
                    mbAllowKey = False
                    e.SuppressKeyPress = True
                End If
            Else
                mbAllowKey = True
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete produces no KeyPress character, so the edit is recorded here: first the
            ' one-time setup, then the row flag and colour.
            ChangesDone(sender, e)
            ChangeStatus(sender, e)
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
            ' Minus from the keypad or the main keyboard is blocked only in the feed name, source,
            ' lab, sample, tag and alternate ID columns.
            Chk = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedName Or _
                grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msSourceID Or _
                  grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLab Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLabSampleID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msTAG_ID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_1 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_2 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_3 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_4
            If Chk Then
                mbAllowKey = False
                e.SuppressKeyPress = True
            End If
        ElseIf e.KeyCode = Keys.Oemcomma Then
            ' Comma is blocked in the same text identifier columns.
            Chk = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedName Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msSourceID Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLab Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLabSampleID Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msTAG_ID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_1 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_2 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_3 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_4
            If Chk Then
                mbAllowKey = False
                e.SuppressKeyPress = True
            End If
        ElseIf e.KeyCode = Keys.OemQuotes Then
            Chk = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedName Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msSourceID Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLab Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedLabSampleID Or _
                     grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msTAG_ID Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_1 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_2 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_3 Or _
                    grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msALT_ID_4

            If Chk Then
                mbAllowKey = False
                e.SuppressKeyPress = True
            End If
        Else
            ' A plain key clears the flag, so CheckNumericInput filters the typed character
            ' itself.
            mbAllowKey = False
        End If
    End Sub

    ''' <summary>
    ''' KeyPress filter for numeric columns, meaning every column except the text identifier ones,
    ''' which pass unchanged. Setting KeyChar to Nothing swaps the keystroke for a null character,
    ''' so nothing is inserted. Digits and backspace always pass. The decimal separator of the
    ''' current culture passes only when CheckSecondDecimalPoint accepts it for the cell's current
    ''' text.
    ''' </summary>
    Private Sub CheckNumericInput(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msEditedBy Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msLastUpdateDate Then
            e.KeyChar = Nothing
        ElseIf grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msFeedName And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msSourceID And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msFeedLab And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msFeedLabSampleID And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msTAG_ID And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msALT_ID_1 And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msALT_ID_2 And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msALT_ID_3 And grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name <> msALT_ID_4 Then
            If Not mbAllowKey Then
                If IsNumeric(e.KeyChar) Then
                ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = e.KeyChar Then
                    If CheckSecondDecimalPoint(sender.TEXT, e) Then
                    Else
                        e.KeyChar = Nothing
                    End If
                ElseIf Asc(e.KeyChar) = 8 Then ' ''Backspace key is pressed allow it
                ElseIf Asc(e.KeyChar) = System.Windows.Forms.Keys.Delete Then
                    If CheckSecondDecimalPoint(sender.TEXT, e) Then
                    Else
                        e.KeyChar = Nothing
                    End If
                ElseIf mbAllowKey Then '' control key is pressed
                Else
                    e.KeyChar = Nothing
                End If
            Else '' Clipboard.PaseSelection
                ' When mbAllowKey is True, the keystroke is kept only if the clipboard text is
                ' numeric; for example, "12.5" is kept and "abc" clears it.
                If IsNumeric(Clipboard.GetText) Then
                Else
                    e.KeyChar = Nothing
                End If
            End If
        ElseIf grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = msFeedName Then
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when gsPermissions(14) equals 2. On the first change only, it unchecks all
    ''' feeds, disables Delete, switches the form to its unsaved state and records the cell
    ''' position. Later calls do nothing until btnSave_Click clears mbChangesMade.
    ''' </summary>
    Private Sub ChangesDone(ByVal Sendor As System.Object, ByVal e As System.EventArgs)
        Try
            If gsPermissions(14) <> 2 Then
                If Not mbChangesMade Then
                    UnCheckAllFeedsFromGrid(Sendor, e)
                    mbChangesMade = True
                    btnDelete.Enabled = False
                    SetSaveStatus(True)
                    ' Reading CurrentRow with no current row throws, and the Catch below handles
                    ' the error.
                    miCurrentRowIndex = grdMasterFeeds.CurrentRow.Index
                    miCurrentColIndex = grdMasterFeeds.CurrentCell.ColumnIndex
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Marks the current row as changed, colours the edited text and records the feed and tab pair
    ''' for the tab-wise save.
    ''' </summary>
    Private Sub ChangeStatus(ByVal Sendor As System.Object, ByVal e As System.EventArgs)
        Try
            ' A row already marked "-1" or "12" keeps its marker; any other value becomes "1".
            If grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msChangedRow).Value <> "-1" And grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msChangedRow).Value <> "12" Then
                grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msChangedRow).Value = "1"
            End If
            ' Late-bound access, so the sender must expose ForeColor; otherwise the Catch handles
            ' the error.
            Sendor.ForeColor = cColorSetting.ValueChangedColor
            grdMasterFeeds.CurrentCell.Style.ForeColor = cColorSetting.ValueChangedColor
            Dim uChangedData As ChangedDataAsPerTab
            uChangedData.lFeedIndex = grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msFeedIndex).Value
            ' The column Tag serves as the group name, which ties the edit to the tab that owns
            ' the column.
            uChangedData.sGroupName = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Tag
            If muChagedFeedsAsPerTab.Contains(uChangedData) Then
            Else
                muChagedFeedsAsPerTab.Add(uChangedData)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdMasterFeeds_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdMasterFeeds.RowHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu appears only when the right-clicked row header belongs to a row that is
            ' already selected; it is attached to that row and then shown at the cursor.
            If grdMasterFeeds.Rows(e.RowIndex).Selected Then
                grdMasterFeeds.Rows(e.RowIndex).ContextMenuStrip = oGridContextMenu
                grdMasterFeeds.Rows(e.RowIndex).ContextMenuStrip.Show(System.Windows.Forms.Cursor.Position)
            End If
        End If
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        ' The paste controls are enabled only when at least one row was captured.
        CreateSeletedRowsCollection(False)
        If moSelectedGridViewRows.Count > 0 Then
            btnPaste.Enabled = True
            mnuPaste.Enabled = True
        End If
    End Sub


    Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        ' After a successful paste, both paste controls are disabled, so the user must copy again
        ' before the next paste.
        If PasteSelectedRows(Not mbControlXPressedOnGrid) Then
            btnPaste.Enabled = False
            mnuPaste.Enabled = False
        End If
    End Sub

    Private Sub chklistMill_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklistMill.SelectedIndexChanged
        ' Each selection change in the mill list triggers a save through SaveFeedsAfterChange.
        SaveFeedsAfterChange()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' When the save fails, the unsaved state and mbChangesMade stay as they are, so the
            ' user can retry.
            If SaveFeeds() Then
                SetCounterStatus()
                ' Clearing the flag makes the next edit run the setup in ChangesDone again.
                mbChangesMade = False
                SetSaveStatus(False)
                EnableFeedLockedSelectionButton()
                mbDateUpdatedManually = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        SetButtonStatus(True)
    End Sub

    Private Sub btnUnSelectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSelectall.Click
        SetButtonStatus(False)
        ' Unselecting all feeds also disables Paste.
        btnPaste.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes the checked feeds, each with its name, source and mill, to a .dat file chosen by the
    ''' user. Composite feeds are included only when IsCompositeExits confirms them. An unconfirmed
    ''' composite is unchecked and a warning names it. No dialog opens when nothing remains
    ''' selected.
    ''' </summary>
    Private Sub btnSaveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveList.Click
        Dim bComposite As Boolean = False
        Dim moSaveList As SaveFileDialog = Nothing
        Dim oSelectedFeeds As DataTable = Nothing
        Dim drNewRow As DataRow = Nothing
        Dim eDialogResult As DialogResult
        Dim lsFilename As String = ""
        Dim mnRowCount As Integer = 0
        Dim moCompMast As LanriVex.cComposite_Master = New LanriVex.cComposite_Master
        Dim bCompExist As Boolean
        Try
            oSelectedFeeds = moMasterFeeds.GetCloneTableForFeedsDeleted
            For mnRowCount = 0 To (grdMasterFeeds.RowCount - 1) Step 1
                If grdMasterFeeds.Rows(mnRowCount).Cells(msSelect).EditedFormattedValue = True Then
                    ' Prefixing "" converts an empty cell value to text before the comparison.
                    Select Case "" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedType).Value
                        Case "Composite"
                            bCompExist = moCompMast.IsCompositeExits("" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedName).Value, "" & grdMasterFeeds.Rows(mnRowCount).Cells(msMill_ID).Value, "" & grdMasterFeeds.Rows(mnRowCount).Cells(msSourceID).Value)
                            If bCompExist Then
                                ' bComposite is set again for each composite row, so a result
                                ' never carries over to the next composite row.
                                bComposite = True
                            Else
                                bComposite = False
                                MessageBox.Show("" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedName).Value & " " & GetLangString(749) & " " & GetLangString(751), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' RefreshEdit shows the unchecked box at once, even if the cell is
                                ' being edited.
                                grdMasterFeeds.Rows(mnRowCount).Cells(msSelect).Value = False
                                grdMasterFeeds.RefreshEdit()
                            End If
                    End Select
                    ' And binds tighter than Or, so a row is added when it is a confirmed
                    ' composite or not a composite at all.
                    If "" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedType).Value = "Composite" And bComposite Or "" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedType).Value <> "Composite" Then
                        drNewRow = oSelectedFeeds.NewRow
                        drNewRow(msFeedName) = "" & grdMasterFeeds.Rows(mnRowCount).Cells(msFeedName).Value
                        drNewRow(msSourceID) = "" & grdMasterFeeds.Rows(mnRowCount).Cells(msSourceID).Value
                        drNewRow(msMill_ID) = "" & grdMasterFeeds.Rows(mnRowCount).Cells(msMill_ID).Value
                        oSelectedFeeds.Rows.Add(drNewRow)
                    End If
                End If
            Next
            ' An empty table means no dialog is shown and nothing is written.
            If oSelectedFeeds.Rows.Count > 0 Then
                moSaveList = New SaveFileDialog
                With moSaveList
                    .Title = GetLangString(88)
                    .InitialDirectory = Application.StartupPath()
                    .Filter = "Dat Files (*.dat)|*.dat"
                    eDialogResult = .ShowDialog()
                    If eDialogResult = Windows.Forms.DialogResult.OK Then
                        lsFilename = .FileName
                        moMasterFeeds.FileToSaveList = lsFilename
                        moMasterFeeds.SelectedFeedsToSaveInList = oSelectedFeeds
                        ' On failure, the error text held by moMasterFeeds is shown; a cancelled
                        ' dialog writes nothing.
                        If moMasterFeeds.SaveFeedList() Then

                        Else
                            MessageBox.Show(moMasterFeeds.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
