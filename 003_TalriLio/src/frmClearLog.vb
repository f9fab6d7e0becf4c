' Lets the user delete entries from the current user log, the archived log or both, optionally
' limited by a from date and a to date. Loading the form creates the shared exception and global
' helpers, sets window properties, loads captions and resets the controls. Accept validates the
' choices and builds a fresh cUserLog carrying the dates and clear type. It counts matching rows
' in each selected log and calls ClearLog only when something was found. Accept is disabled after
' a successful clear, and any change to a checkbox or date enables it again.
Imports PriroZo.cGlobalGen

Partial Public Class frmClearLog
    ''' <summary>
    ''' Recreated on every Accept click, so dates and clear type from an earlier run do not carry
    ''' over.
    ''' </summary>
    Private WithEvents moLogDetails As LanriVex.cUserLog = Nothing
    Private mbGeneratingReport As Boolean = False
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing


#Region " Private Functions and Subs "
    ''' <summary>
    ''' Must run before anything else, because every Catch block in the form calls
    ''' moException.HandleException.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    Private Sub DestroyCommonObjects()
        moException = Nothing
        moLogDetails = Nothing
        moGlobalGen = Nothing
    End Sub

    ''' <summary>
    ''' Both date pickers start at today and stay disabled until their checkbox is ticked.
    ''' </summary>
    Private Sub SetDefaultStatus()
        Dim lsProcedureName As String = "frmClearLog.SetDefaultStatus"
        Try
            chkFromDate.Enabled = True
            dtpFromDate.Value = Today()
            dtpFromDate.Enabled = False

            chkToDate.Enabled = True
            dtpToDate.Value = Today()
            dtpToDate.Enabled = False

            ' The archived log is preselected, so the default state passes the "select a clear log
            ' type" check.
            chkArchivedLog.Checked = True

            lblStatus.Text = ""
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub SetFormProperties()
        Dim lsProcedureName As String = "frmClearLog.SetFormProperties"

        Try
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows at most one message, since the date check overwrites lsMessage. If no log type is
    ''' ticked and the from date is after the to date, only the date message appears.
    ''' </summary>
    Private Function ValidateSelectionCritera() As Boolean
        Dim mbValidate As Boolean = True
        Dim lsMessage As String = ""
        Dim lsProcedureName As String = "frmClearLog.ValidateSelectionCritera"

        Try
            'START check to see that at least one check box has been selected.
            If chkArchivedLog.Checked = False And chkClearCurrentLog.Checked = False Then
                lsMessage = mGlobal.GetLangString(520) 'Please select a Clear Log Type
                mbValidate = False
            End If

            ' Dates are compared only when both boxes are ticked, so a single open-ended bound is
            ' always accepted.
            If chkFromDate.Checked And chkToDate.Checked Then
                If dtpFromDate.Value > dtpToDate.Value Then
                    lsMessage = mGlobal.GetLangString(510) 'From Date is greater than To Date.
                    mbValidate = False
                End If
            End If

            If mbValidate = False Then
                Call MessageBox.Show(lsMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            'END check to see that at least one check box has been selected.


        Catch ex As Exception
            ' An exception counts as invalid input, so btnAccept_Click stops before touching any
            ' log.
            mbValidate = False
            Call moException.HandleException(ex)
        Finally
            ' Assigned in Finally, so the result is returned on both the normal and the exception
            ' path.
            ValidateSelectionCritera = mbValidate
        End Try
    End Function


#End Region

#Region " Control Events "

    Private Sub chkFromDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFromDate.CheckedChanged
        'When checked allow user to set fromdate otherwise disable the field.
        If chkFromDate.Checked = True Then
            dtpFromDate.Enabled = True
        Else
            dtpFromDate.Enabled = False
            ' Resetting to today brings the picker back to its default. An unticked date is never
            ' passed to cUserLog anyway.
            dtpFromDate.Value = Today()
        End If
        btnAccept.Enabled = True
    End Sub

    Private Sub chkToDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToDate.CheckedChanged
        If chkToDate.Checked = True Then
            dtpToDate.Enabled = True
        Else
            dtpToDate.Enabled = False
            dtpToDate.Value = Today()
        End If
        btnAccept.Enabled = True
    End Sub

#End Region
    ''' <summary>
    ''' InitializeCommonObjects sits outside the Try because the Catch below needs moException to
    ''' exist.
    ''' </summary>
    Private Sub frmClearLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lsProcedurename As String = "frmClearLog Load"
        Call InitializeCommonObjects()

        Try
            Call SetFormProperties()
            Call LoadFromLanguageFie()

            Call SetDefaultStatus()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Dim lsProcedureName As String = "GenerateReport"
        Dim mnNoOfCurrentLogs As Integer = 0
        Dim mnNoOfArchiveLogs As Integer = 0
        Dim lsMessage As String = ""
        Try

            If ValidateSelectionCritera() = False Then
                Exit Sub
            End If

            moLogDetails = New LanriVex.cUserLog

            ' An unticked box leaves that date property at the new object's default.
            If chkFromDate.Checked Then
                moLogDetails.FromDateToGetLogDetails = dtpFromDate.Value
            End If
            If chkToDate.Checked Then
                moLogDetails.ToDateToGetLogDetails = dtpToDate.Value
            End If


            ' GetLogDetails and GetArchiveLogDetails both report through the same NoOfLogDetails
            ' property, so each count is read right after its own call. With both logs ticked,
            ' reading after both calls would give the archive count twice.
            If chkArchivedLog.Checked And chkClearCurrentLog.Checked Then
                moLogDetails.ClearLogType = LanriVex.cUserLog.ClearLogTypeEnum.FromBoth

                moLogDetails.GetLogDetails()
                mnNoOfCurrentLogs = moLogDetails.NoOfLogDetails
                moLogDetails.GetArchiveLogDetails()
                mnNoOfArchiveLogs = moLogDetails.NoOfLogDetails

            ElseIf chkArchivedLog.Checked Then
                moLogDetails.ClearLogType = LanriVex.cUserLog.ClearLogTypeEnum.FromArchievedLog
                moLogDetails.GetArchiveLogDetails()
                mnNoOfArchiveLogs = moLogDetails.NoOfLogDetails


            ElseIf chkClearCurrentLog.Checked Then
                moLogDetails.ClearLogType = LanriVex.cUserLog.ClearLogTypeEnum.FromCurrentLog
                moLogDetails.GetLogDetails()
                mnNoOfCurrentLogs = moLogDetails.NoOfLogDetails
            End If


            ' ClearLog runs only when at least one selected log has rows, and it uses the
            ' ClearLogType set above.
            If mnNoOfCurrentLogs > 0 Or mnNoOfArchiveLogs > 0 Then
                'Need to call Clear Log
                If moLogDetails.ClearLog Then
                    ' Stays disabled until the user changes a checkbox or date, which stops a
                    ' second click on the same selection.
                    btnAccept.Enabled = False
                    ' Later assignments win. With both logs ticked, 3 current rows and 5 archived
                    ' rows, string 633 is replaced by 634 and then 635, so the final message
                    ' carries no count. With only the current log ticked and 3 rows, it reads "3 "
                    ' followed by string 632.
                    If mnNoOfCurrentLogs > 0 Then
                        lsMessage = mnNoOfCurrentLogs & Space(1) & mGlobal.GetLangString(632) 'Current Clear Log Entries Deleted!...
                    End If
                    If mnNoOfArchiveLogs > 0 Then
                        lsMessage = mnNoOfArchiveLogs & Space(1) & mGlobal.GetLangString(633) 'Archived Log Entries Deleted!...
                    End If

                    If chkArchivedLog.Checked And chkClearCurrentLog.Checked Then
                        If mnNoOfCurrentLogs > 0 Then
                            lsMessage = mGlobal.GetLangString(634) 'Both Archived and Current Clear Log Entries Deleted!...
                        End If
                        If mnNoOfArchiveLogs > 0 Then
                            lsMessage = mGlobal.GetLangString(635) 'Both Archived and Current Log Entries Deleted!...
                        End If
                    End If
                    ' The Trim check skips the dialog if the language strings come back blank.
                    If lsMessage.Trim <> "" Then
                        MessageBox.Show(lsMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' A failed ClearLog is reported with the object's own error text rather than a
                    ' language string.
                    MessageBox.Show(moLogDetails.ErrorMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End If
            Else
                ' Shown when every selected log has zero matching rows, and nothing is deleted.
                MessageBox.Show(mGlobal.GetLangString(636), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'No Rows Found for the selected date.
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Any change to the selection re-enables Accept after an earlier clear disabled it.
    ''' </summary>
    Private Sub chkArchivedLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArchivedLog.CheckedChanged
        btnAccept.Enabled = True
    End Sub

    Private Sub chkClearCurrentLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClearCurrentLog.CheckedChanged
        btnAccept.Enabled = True
    End Sub

    Private Sub dtpFromDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFromDate.ValueChanged
        btnAccept.Enabled = True
    End Sub

    Private Sub dtpToDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpToDate.ValueChanged
        btnAccept.Enabled = True
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFie()
        ' Captions come from numeric language-string ids. If one lookup throws, the captions after
        ' it keep their previous text.
        Try
            Me.Text = GetLangString(904)
            grpDateSelection.Text = GetLangString(1004)
            chkFromDate.Text = GetLangString(1005)
            chkToDate.Text = GetLangString(1006)
            chkClearCurrentLog.Text = GetLangString(1007)
            chkArchivedLog.Text = GetLangString(1008)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
