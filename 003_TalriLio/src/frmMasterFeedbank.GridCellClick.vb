Imports System.ComponentModel
Imports PriroZo
Imports PriroZo.cGlobalGen
Imports PriroZo.cGlobalDB
Imports LanriVex
Imports LanriVex.cLoadMasterTables
Imports Microsoft.VisualBasic.ErrObject
Imports Newtonsoft.Json

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ' Constants used by grid for columns identifiers
    Private Const msFeedUnlockable As String = "Unlockable"
    Private Const msFeedNote As String = "Notes"
    Private Const msFeedNoteDesc As String = "NoteDesc"
    Private Const msSampleSubmissionDates As String = "SubmissionDates"
    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"
    Private Const msDisplayNutrientSpecs As String = "Display_Nutrient_Specs"

    ' OBJECT VARIABLES FOR CLASS
    ' ********************************************************************************
    Private moGlobalGen As cGlobalGen

    ' VARIABLES FOR CLASS

    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem



    ''' <summary>
    ''' Handles grid clicks: the column-0 selection check box while nothing is unsaved, then each
    ''' editable column. Rows are matched to moMasterFeeds by the FeedIndex cell, not by grid
    ''' position.
    ''' </summary>
    Private Sub grdMasterFeeds_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeeds.CellContentClick
        Dim bAddMobileNotes As Boolean = False

        Try
            ' Only allow if row is selected (not itself)
            If Not mbChangesMade Then
                ' Column 0 is the row selection check box. If it is ticked, the buttons and Copy
                ' are enabled; otherwise they stay enabled only if another row is still selected.
                If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
                    bAddMobileNotes = IsAnotherRowSelected()

                    ' EditedFormattedValue is read because the check box's Value is not committed
                    ' yet while the click is being handled.
                    If (grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue = True) Then
                        SetButtonStatus(True)
                        Me.mnuCopy.Enabled = True
                    Else
                        SetButtonStatus(bAddMobileNotes)
                    End If

                End If
            End If

            ' Header clicks arrive with RowIndex -1 and must not reach the row cells below.
            If e.RowIndex >= 0 Then
                ' check to see if the "Amounts By Feed" has been clicked to be checked or unchecked
                If grdMasterFeeds.Columns.Item(e.ColumnIndex).Name = msFeedUnlockable Then
                    ' Commits the check box edit so the cell value holds the new state before the
                    ' row is marked.
                    grdMasterFeeds.EndEdit()
                    ' A row already marked "-1" keeps that mark; any other row becomes "1" so it
                    ' is saved.
                    If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value <> "-1" Then
                        grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "1"
                    End If

                    ChangesDone(sender, e)
                    grdMasterFeeds.CurrentCell.Style.BackColor = cColorSetting.ValueChangedColor
                End If

                ' check to see if the "Purchased" has been clicked to be checked or unchecked
                If grdMasterFeeds.Columns.Item(e.ColumnIndex).Name = msFeedPurchase Then
                    ' Purchased applies only to non-Composite feeds, and Display_Nutrient_Specs
                    ' only to Composite feeds; clicks on the other type are ignored.
                    If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedType).Value <> "Composite" Then
                        grdMasterFeeds.EndEdit()
                        If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value <> "-1" Then
                            grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "1"
                        End If

                        ChangesDone(sender, e)
                        grdMasterFeeds.CurrentCell.Style.BackColor = cColorSetting.ValueChangedColor
                    End If

                End If

                ' check to see if the Amount By Feed check box for composites has been clicked to be checked or unchecked
                If grdMasterFeeds.Columns.Item(e.ColumnIndex).Name = msDisplayNutrientSpecs Then
                    If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedType).Value = "Composite" Then
                        grdMasterFeeds.EndEdit()
                        If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value <> "-1" Then
                            grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "1"
                        End If

                        ChangesDone(sender, e)
                        grdMasterFeeds.CurrentCell.Style.BackColor = cColorSetting.ValueChangedColor
                    End If

                End If

                ' check to see if the "Note" has been selected
                If grdMasterFeeds.Columns.Item(e.ColumnIndex).Name = msFeedNote Then
                    Dim lnIndex As Integer = 0
                    ' Prefixing "" turns an empty or null cell into a string before conversion.
                    lnIndex = moGlobalGen.CInt1("" & grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedIndex).Value)
                    frmFeedNotes.Notes = moMasterFeeds.FeedNote(lnIndex)
                    frmFeedNotes.ShowDialog()
                    ' The dialog's text is written back even when ChangeMade is False; ChangeMade
                    ' only decides whether the row is marked.
                    moMasterFeeds.FeedNote(lnIndex) = frmFeedNotes.Notes
                    If frmFeedNotes.ChangeMade Then
                        ChangesDone(sender, e)
                        grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedNoteDesc).Value = frmFeedNotes.Notes
                        ' Unlike the check box columns, this sets "1" even on a row marked "-1".
                        grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "1"

                        ' Display the comment icon on the 'Notes' button
                        Dim moBtnNotesCell As DataGridViewButtonCell = CType(grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedNote), DataGridViewButtonCell)
                        If "" & grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedNoteDesc).Value <> "" Then
                            If moBtnNotesCell IsNot Nothing Then
                                moBtnNotesCell.Value = "*" & GetLangString(702)  ' this copies the translated string ("Note") into the cell
                            End If
                        Else
                            If moBtnNotesCell IsNot Nothing Then  ' if note is blank, clear the button text
                                moBtnNotesCell.Value = ""
                            End If
                        End If

                    End If

                    ' Clearing the default form instance means the next click opens a fresh dialog
                    ' with no leftover Notes or ChangeMade.
                    frmFeedNotes = Nothing
                End If

                ' check to see if the Lab Submisison Date has been changed
                If grdMasterFeeds.Columns.Item(e.ColumnIndex).Name = msSampleSubmissionDates Then
                    Dim lnIndex As Integer = 0
                    lnIndex = moGlobalGen.CInt1("" & grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msFeedIndex).Value)

                    ' These values count as "no date recorded": a midnight-only time, the OLE zero
                    ' date and Date.MinValue. In that case the dialog opens on today's date.
                    If moMasterFeeds.SampleSubmissionDate(lnIndex) <> "12:00:00 AM" And
                        moMasterFeeds.SampleSubmissionDate(lnIndex) <> "12/30/1899" And
                        moMasterFeeds.SampleSubmissionDate(lnIndex) <> "01/01/0001" Then
                        frmSampleSubmissionDate.SubmissionDate = moMasterFeeds.SampleSubmissionDate(lnIndex).Date
                    Else
                        frmSampleSubmissionDate.SubmissionDate = Date.Now.Date
                    End If

                    frmSampleSubmissionDate.ShowDialog()

                    If frmSampleSubmissionDate.ChangeMade Then
                        ' Only the date part is stored, so any time of day is dropped.
                        moMasterFeeds.SampleSubmissionDate(lnIndex) = frmSampleSubmissionDate.SubmissionDate.Date

                        ChangesDone(sender, e)
                        ' The short date string is shown in the display column and copied onto the
                        ' button below.
                        grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msSampleSubmissionDate).Value = frmSampleSubmissionDate.SubmissionDate.Date.ToShortDateString
                        grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "1"

                        ' Display the date on the 'Lab Submission Date' button
                        Dim moBtnLabSubmissionDateCell As DataGridViewButtonCell = CType(grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msSampleSubmissionDates), DataGridViewButtonCell)
                        If "" & grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msSampleSubmissionDate).Value <> "" Then
                            If moBtnLabSubmissionDateCell IsNot Nothing Then
                                moBtnLabSubmissionDateCell.Value = "" & grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msSampleSubmissionDate).Value
                            End If
                        Else
                            If moBtnLabSubmissionDateCell IsNot Nothing Then
                                moBtnLabSubmissionDateCell.Value = ""
                            End If
                        End If

                    End If

                    frmSampleSubmissionDate = Nothing
                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On entering a cell, rows marked "-1" become editable and read-only columns are skipped.
    ''' </summary>
    Private Sub grdMasterFeeds_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeeds.CellEnter
        Try
            ' If we are in a saved row (being edited) we can not
            ' set it back to a saved row unless we save again
            If grdMasterFeeds.Rows.Item(e.RowIndex).Cells(msChangedRow).Value = "-1" Then
                grdMasterFeeds.CurrentCell.ReadOnly = False
            End If

            ' if we are in a read only column move on to the next one
            If grdMasterFeeds.Columns.Item(e.ColumnIndex).ReadOnly Then
                ' SendKeys queues a Tab to the active window, so focus moves on after this handler
                ' returns.
                SendKeys.Send("{tab}")
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
