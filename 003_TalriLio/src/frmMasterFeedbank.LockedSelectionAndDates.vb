' Keeps the locked-feed selection buttons in step with the grid and applies dates chosen in a
' dialog to every feed row. Both routines read grdMasterFeeds. The date handler writes the date
' columns, stamps each row's msChangedRow cell with "1" and sets the form-level change flags that
' the Save button relies on.
Imports PriroZo
Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    Private Structure ChangedDataAsPerTab
        Public lFeedIndex As Long
        Public sGroupName As String
    End Structure

#Region "Constants"
#End Region

#Region "Variables"
    'Global variables
#End Region

#Region "Enable/ Disable Locked Feed Selection button"
    ''' <summary>
    ''' Uses EditedFormattedValue so uncommitted checkbox edits count. An empty grid leaves bEnable
    ''' False, so Unselect All is shown.
    ''' </summary>
    Private Sub EnableFeedLockedSelectionButton()
        Dim bEnable As Boolean = False
        Try
            If grdMasterFeeds.Rows.Count > 0 Then
                For iIndex = 0 To grdMasterFeeds.Rows.Count - 1
                    If grdMasterFeeds.Rows(iIndex).Cells(msFeedUnlockable).EditedFormattedValue = False Then
                        bEnable = True
                        Exit For
                    End If
                Next
            End If

            If bEnable Then
                btnSelectAll_FeedLocked.Visible = True
                btnSelectAll_FeedLocked.Enabled = True
                btnUnSelectAll_FeedLocked.Visible = False
            Else
                ' Moves Unselect All into Select All's position so the two buttons share one slot
                ' and only one is visible.
                btnUnSelectAll_FeedLocked.Left = btnSelectAll_FeedLocked.Left
                btnUnSelectAll_FeedLocked.Visible = True
                btnUnSelectAll_FeedLocked.Enabled = True
                btnSelectAll_FeedLocked.Visible = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Update Dates"
    Private Sub btnUpdateDates_Click(sender As Object, e As EventArgs) Handles btnUpdateDates.Click
        Dim frmDateDialogBox As New frmDateDialog
        Dim sNewDate As String
        Dim sNewPriceLastUpdateDate As String
        Dim nButtonPressed As Boolean
        Try
            frmDateDialogBox.StartPosition = FormStartPosition.CenterScreen
            frmDateDialogBox.ShowDialog()
            nButtonPressed = frmDateDialogBox.MsgDialogResult

            If nButtonPressed Then

                sNewPriceLastUpdateDate = frmDateDialogBox.LastPriceUpdatedDate
                sNewDate = frmDateDialogBox.LastUpdatedDate

                ' An empty string means that date was left unset, so its column is untouched; each
                ' date is applied on its own, e.g. only a price date fills just
                ' msPriceLastUpdateDate.
                If sNewDate <> "" Then
                    For iIndex = 0 To grdMasterFeeds.Rows.Count - 1
                        grdMasterFeeds.Rows(iIndex).Cells(msLastUpdateDate).Value = sNewDate
                        grdMasterFeeds.Rows(iIndex).Cells(msChangedRow).Value = "1" 'True
                    Next
                    ' Only the last-update date sets mbDateUpdatedManually; the price date sets
                    ' only mbChangesMade.
                    mbDateUpdatedManually = True
                    mbChangesMade = True
                End If

                If sNewPriceLastUpdateDate <> "" Then
                    For iIndex = 0 To grdMasterFeeds.Rows.Count - 1
                        grdMasterFeeds.Rows(iIndex).Cells(msPriceLastUpdateDate).Value = sNewPriceLastUpdateDate
                        grdMasterFeeds.Rows(iIndex).Cells(msChangedRow).Value = "1" 'True
                    Next
                    mbChangesMade = True
                End If

                ' Runs whenever the dialog result is True, even if both dates came back empty.
                btnSave.Enabled = True

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Finally disposes the dialog even after an exception has been handled.
            frmDateDialogBox.Dispose()
        End Try
    End Sub
#End Region

End Class
