' Lets the user pick an optional date range and archive the matching user-log entries. On load it
' creates the exception handler, sets window properties, loads captions from the language file and
' resets both date pickers to today and disabled. Ticking a checkbox enables its picker, and any
' change to the criteria enables the accept button again. On accept, after a confirmation and a
' check that From is not later than To, a new cUserLog gets only the ticked dates, is queried for
' its entry count and then archived, while its DisplayStatus events update the status label.
Option Strict Off
Option Explicit On

Imports System.IO
Imports LanriVex.cArchiveManager
Imports TalriLio.mGlobal
Imports ElsaNix.cBRASATECReportsManager
Imports TalriLio.cGeneral
Imports LanriVex.clsUserProcessAssigned
Imports LanriVex.cLogFile
Imports LanriVex.cLogFileReader

Public Class frmLogHandling

    ''' <summary>
    ''' Declared WithEvents so moLogDetails_DisplayStatus receives its status messages; a fresh
    ''' instance replaces it on every confirmed accept.
    ''' </summary>
    Private WithEvents moLogDetails As LanriVex.cUserLog
    Private mbGeneratingReport As Boolean = False
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing


    Private Sub frmLogHandling_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs outside the Try because every Catch in the form calls moException, which must exist
        ' before anything can throw.
        InitializeCommonObjects()
        Try
            SetFormProperties()
            LoadFromLanguageFie()
            SetDefaultStatus()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    Private Sub DestroyCommonObjects()
        moException = Nothing
        moLogDetails = Nothing
        moGlobalGen = Nothing
    End Sub


    Private Sub SetDefaultStatus()

        Try
            chkFromDate.Enabled = True
            ' Assigning Value can raise ValueChanged, whose handler enables the accept button.
            dtpFromDate.Value = Today
            dtpFromDate.Enabled = False


            chkToDate.Enabled = True
            dtpToDate.Value = Today
            dtpToDate.Enabled = False

            lblStatus.Text = ""
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub SetFormProperties()

        Try
            'Loation of the form on the screen
            Me.StartPosition = FormStartPosition.CenterScreen

            'Borderstyle of the form
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

            'Icon of the Original Screen is set on the child forms
            Me.Icon = frmMainScreen.Icon

            'Disabling maximum and minimum buttons on the screen
            Me.MinimizeBox = False
            Me.MaximizeBox = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub chkFromDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFromDate.CheckedChanged
        If chkFromDate.Checked = True Then
            dtpFromDate.Enabled = True
        Else
            dtpFromDate.Enabled = False
            ' An unticked date is reset to today and ignored, since btnAccept_Click copies only
            ' ticked dates into the log query.
            dtpFromDate.Value = Today
        End If
        ' Any change to the criteria re-enables accept, which is disabled after a successful
        ' archive.
        btnAccept.Enabled = True
    End Sub

    Private Sub chkToDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToDate.CheckedChanged
        If chkToDate.Checked = True Then
            dtpToDate.Enabled = True
        Else
            dtpToDate.Enabled = False
            dtpToDate.Value = Today
        End If
        btnAccept.Enabled = True
    End Sub

    Private Function ValidateSelectionCritera() As Boolean
        ValidateSelectionCritera = True
        Dim lsErrMessage As String = ""

        Try
            ' The order check applies only when both bounds are ticked; with one bound the range
            ' is open on the other side, so there is nothing to compare.
            If chkFromDate.Checked And chkToDate.Checked Then
                ' Example: From the 10th and To the 5th gives string 510 and returns False, so the
                ' archive is skipped.
                If dtpFromDate.Value > dtpToDate.Value Then
                    lsErrMessage = mGlobal.GetLangString(510)
                    ValidateSelectionCritera = False
                End If
            End If

            If ValidateSelectionCritera = False Then
                MessageBox.Show(lsErrMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ' An error counts as invalid criteria, so the caller archives nothing.
            ValidateSelectionCritera = False

            moException.HandleException(ex)
        End Try
    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim loResult As DialogResult
        Dim CollSelection As Collection
        Dim iNoOfLinesDeleted As Integer = 0

        Try
            ' The user confirms before validation, so a bad range is reported only after OK.
            loResult = MessageBox.Show(mGlobal.GetLangString(582), gsMessageBox_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If loResult = Windows.Forms.DialogResult.OK Then
                If ValidateSelectionCritera() = True Then
                    moLogDetails = New LanriVex.cUserLog
                    If chkFromDate.Checked Then
                        moLogDetails.FromDateToGetLogDetails = dtpFromDate.Value
                    End If
                    If chkToDate.Checked Then
                        moLogDetails.ToDateToGetLogDetails = dtpToDate.Value
                    End If
                    moLogDetails.GetLogDetails()
                    ' Read after GetLogDetails and before ArchieveLog, because this count is what
                    ' the success message reports, such as 12 followed by string 637.
                    iNoOfLinesDeleted = moLogDetails.NoOfLogDetails

                    'Need to delete the file as well as the records of log.
                    If moLogDetails.ArchieveLog() Then
                        ' Prevents the same archive from being repeated until a date or checkbox
                        ' changes.
                        btnAccept.Enabled = False
                        MessageBox.Show(iNoOfLinesDeleted & Space(1) & GetLangString(637), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' On failure the log object supplies its own error text.
                        MessageBox.Show(moLogDetails.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            ElseIf loResult = Windows.Forms.DialogResult.Cancel Then

            Else
                Exit Sub
            End If
        Catch ex As Exception

            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub moLogDetails_DisplayStatus(ByVal sMessage As String) Handles moLogDetails.DisplayStatus
        lblStatus.Text = sMessage
        ' Forces the strip to repaint at once instead of after the click handler returns.
        oStatusStrip.Refresh()
    End Sub

    Private Sub dtpFromDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpFromDate.ValueChanged
        btnAccept.Enabled = True
    End Sub

    Private Sub dtpToDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpToDate.ValueChanged
        btnAccept.Enabled = True
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFie()
        Try
            ' The numbers are string ids from the language file.
            Me.Text = GetLangString(514)
            grpDateSelection.Text = GetLangString(1004)
            chkFromDate.Text = GetLangString(1005)
            chkToDate.Text = GetLangString(1006)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
