''' <summary>
''' A dialog that lets the user choose up to two dates, each switched on by its own checkbox, and
''' hands them back as short date strings. The two checkbox handlers keep the accept button enabled
''' while at least one box is checked. On accept, any date later than today plus eight days must be
''' confirmed with Yes, and answering No resets that picker to today. The form closes with OK only
''' once both dates have passed; callers then read the three read-only properties.
''' </summary>
Public Class frmDateDialog
    ''' <summary>
    ''' Warning threshold in days: if today is day 1 of a month, a date on day 10 is past the day 9
    ''' limit, so the message reports a gap of 9 days.
    ''' </summary>
    Private Const mi_Const_CheckDays As Integer = 8
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private moexception As PriroZo.cException = Nothing
    Private msLastUpdateddate As String = ""
    Private msLastPriceUpdatedDate As String = ""
    ''' <summary>
    ''' Set to Ok only when an accept succeeds, so callers can tell a completed dialog from one that
    ''' was closed.
    ''' </summary>
    Private moDialogResult As MsgBoxResult
    ''' <summary>
    ''' Once the first date is confirmed, this flag stays True across later clicks, so that date is
    ''' not checked again.
    ''' </summary>
    Private mbResult As Boolean
    ''' <summary>
    ''' Cleared in the Finally block of every accept click, so the second date is re-checked each
    ''' time.
    ''' </summary>
    Private mbPriceResult As Boolean
    Public ReadOnly Property MsgDialogResult() As MsgBoxResult
        Get
            Return moDialogResult
        End Get
    End Property
    Public ReadOnly Property LastUpdatedDate() As String
        Get
            Return msLastUpdateddate
        End Get
    End Property
    Public ReadOnly Property LastPriceUpdatedDate() As String
        Get
            Return msLastPriceUpdatedDate
        End Get
    End Property


    Private Sub chkLastUpdatedDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLastUpdatedDate.CheckedChanged
        Try
            If chkLastUpdatedDate.Checked = True Then
                dtpLastUpdatedDate.Enabled = True
                btnAccept.Enabled = True
            Else
                dtpLastUpdatedDate.Enabled = False
                ' The button is disabled only when neither checkbox is checked, so one remaining
                ' date is enough to accept.
                If chkLastPriceUpdatedDate.Checked = False Then
                    btnAccept.Enabled = False
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub chkLastPriceUpdatedDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLastPriceUpdatedDate.CheckedChanged
        Try
            If chkLastPriceUpdatedDate.Checked = True Then
                dtpLastPriceUpdatedDate.Enabled = True
                btnAccept.Enabled = True
            Else
                dtpLastPriceUpdatedDate.Enabled = False
                ' Mirrors the other checkbox handler, so either box alone keeps the button
                ' enabled.
                If chkLastUpdatedDate.Checked = False Then
                    btnAccept.Enabled = False
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim val As MsgBoxResult
        Try
            If mbResult = False Then

                If dtpLastUpdatedDate.Value > Date.Today.AddDays(mi_Const_CheckDays) Then
                    ' The warning text joins language strings with the chosen date and the number
                    ' of days between today and that date.
                    val = MessageBox.Show(mGlobal.GetLangString(738) & " " & dtpLastUpdatedDate.Value.ToShortDateString & " " & mGlobal.GetLangString(739) & " " & DateDiff(DateInterval.Day, Date.Today, dtpLastUpdatedDate.Value.Date) & " " & mGlobal.GetLangString(740), mGlobal.GetLangString(35), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    ' Answering No leaves the flag False, so the dialog stays open and the user
                    ' can edit the date that was reset to today.
                    If val = MsgBoxResult.No Then
                        dtpLastUpdatedDate.Value = Date.Today
                        dtpLastUpdatedDate.Focus()
                    Else
                        mbResult = True
                    End If
                Else
                    mbResult = True
                End If
            End If
            If mbPriceResult = False Then
                If dtpLastPriceUpdatedDate.Value > Date.Today.AddDays(mi_Const_CheckDays) Then
                    val = MessageBox.Show(mGlobal.GetLangString(743) & " " & dtpLastPriceUpdatedDate.Value.ToShortDateString & " " & mGlobal.GetLangString(739) & " " & DateDiff(DateInterval.Day, Date.Today, dtpLastPriceUpdatedDate.Value.Date) & " " & mGlobal.GetLangString(740), mGlobal.GetLangString(35), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If val = MsgBoxResult.No Then
                        dtpLastPriceUpdatedDate.Value = Date.Today
                        dtpLastPriceUpdatedDate.Focus()
                    Else
                        mbPriceResult = True
                    End If
                Else
                    mbPriceResult = True
                End If
            End If
            ' Both checks must pass in the same click before any result is stored or the form
            ' closes.
            If mbResult = True And mbPriceResult = True Then
                If chkLastPriceUpdatedDate.Checked = True Then
                    msLastPriceUpdatedDate = dtpLastPriceUpdatedDate.Value.ToShortDateString
                Else
                    ' An unchecked date is returned as an empty string, even if its picker holds a
                    ' value.
                    msLastPriceUpdatedDate = ""
                End If
                If chkLastUpdatedDate.Checked = True Then
                    msLastUpdateddate = dtpLastUpdatedDate.Value.ToShortDateString
                Else
                    msLastUpdateddate = ""
                End If
                moDialogResult = MsgBoxResult.Ok
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        Finally
            ' Runs even after a successful accept, so the second date's confirmation never carries
            ' over to the next click.
            mbPriceResult = False
        End Try
    End Sub

    Private Sub frmDateDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The exception handler is created here, and every other handler in this form relies
            ' on it.
            moexception = New PriroZo.cException
            moGlobalGen = New PriroZo.cGlobalGen
            setToolTips()

        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the tooltips of the image buttons from the language file.
    ''' </summary>
    Private Sub setToolTips()
        Dim oToolTip As New ToolTip
        Try
            oToolTip.SetToolTip(btnAccept, GetLangString(1026))
            oToolTip.SetToolTip(btnClose, GetLangString(1027))
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
