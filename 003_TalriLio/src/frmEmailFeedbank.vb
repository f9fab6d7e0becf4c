' This form emails a chosen feedbank file to an address. On load it builds its helper objects,
' sets captions from the language file and defaults the address to the company email. It then
' loads the feedbank details and fills the combo, whose selection shows that feedbank's
' last-edited date. SendMail validates the address, attaches the selected feedbank's path and
' shows cSendMail's progress messages in the status strip. A change flag tracks unsent edits, and
' closing with pending changes asks whether to send, discard or stay.
Imports System.Text.RegularExpressions
Imports PriroZo
Imports LanriVex


Public Class frmEmailFeedbank

    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private mocFeedbank As cFeedbank = Nothing
    ''' <summary>
    ''' While True, ChangesMade ignores its calls, so values set in code do not count as user edits.
    ''' </summary>
    Private mbDataLoading As Boolean = False
    ''' <summary>
    ''' Set by ChangesMade, cleared by AssignDetails and after a successful send from the Accept
    ''' button, and checked in FormClosing to decide whether to prompt.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so mocSendMail_DisplayProgress receives its progress messages; SendMail
    ''' creates a fresh instance for each send and clears it afterwards.
    ''' </summary>
    Private WithEvents mocSendMail As cSendMail = Nothing
    ''' <summary>
    ''' Filled by IsValidEmail or from cSendMail's ErrorMessage, then shown by SendMail.
    ''' </summary>
    Private msErrorMsg As String = ""
    '------------------------------------------------------------
    Private Sub InitializeCommonObjects()
        moexception = New cException()
        moGlobalGen = New cGlobalGen()
        mocFeedbank = New cFeedbank
    End Sub
    '-------------------------------------------------------------
    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocFeedbank = Nothing
    End Sub
    '---------------------------------------------------------------
    Private Sub ChangesMade(ByVal bFlag As Boolean)
        ' During loading, neither the flag nor the Accept button changes.
        If mbDataLoading = False Then
            mbHasChanges = bFlag
            btnAccept.Enabled = bFlag
        End If
    End Sub
    '================================================================
    Private Sub FillFeedbanks()
        Dim iFeedbankCount As Integer
        Dim iAcctRow As Integer
        Dim iDefaultIndex As Integer = 0

        Try
            cmbSelectFeedbank.Items.Clear()
            ' With zero feedbanks the combo stays empty and nothing is selected.
            If mocFeedbank.NoOfFeedbanks > 0 Then
                iFeedbankCount = mocFeedbank.NoOfFeedbanks
                For iAcctRow = 0 To iFeedbankCount - 1
                    ' Combo item i is feedbank row i, which SendMail relies on when it passes
                    ' SelectedIndex to FeedbankPath.
                    cmbSelectFeedbank.Items.Add(mocFeedbank.FeedbankName(iAcctRow))
                Next iAcctRow
                ' Setting the index raises SelectedIndexChanged, so the first feedbank's date is
                ' shown at once.
                cmbSelectFeedbank.SelectedIndex = iDefaultIndex
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Sub frmEmailFeedbank_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created before the Try so the exception handler exists if a later step fails.
        InitializeCommonObjects()

        Try
            LoadFromLanguageFile()
            ' Setting the text raises TextChanged, which marks changes; if feedbanks load,
            ' selecting the first one through AssignDetails clears mbHasChanges again.
            txtEmailId.Text = cCompany.Email
            If mocFeedbank.GetFeedBanksDetails(True) Then
                FillFeedbanks()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Sub frmEmailFeedbank_FormClosing(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim eResponse As DialogResult

        Try
            eResponse = DialogResult.OK
            ' With no pending changes the form closes without a prompt.
            If mbHasChanges Then
                eResponse = MessageBox.Show(mGlobal.GetLangString(322), _
                                            mGlobal.gsMessageBox_Title, MessageBoxButtons.YesNoCancel)
                If eResponse = DialogResult.Cancel Then
                    e.Cancel = True
                ElseIf eResponse = DialogResult.No Then
                    e.Cancel = False
                    DestroyCommonObjects()
                ElseIf eResponse = DialogResult.Yes Then
                    ' Choosing Yes tries to send, and a failed send cancels the close so the user
                    ' can correct the address.
                    If SendMail() = True Then
                        DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If
                End If
            Else
                e.Cancel = False
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Sub AssignDetails(ByVal iSelectedInd As Integer)
        Try
            lblStatusDisplay.Text = ""
            oStatusStrip.Refresh()
            ' Keeps ChangesMade from reacting while the label is filled.
            mbDataLoading = True
            lblLastEdit.Text = mocFeedbank.FeedbankLastEditeddDate(iSelectedInd)
            mbDataLoading = False
            ' Switching feedbanks discards any pending change state.
            mbHasChanges = False
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Sub cmbSelectFeedbank_SelectedIndexChanged(ByVal sender As Object, _
                                                       ByVal e As System.EventArgs) Handles _
                                                       cmbSelectFeedbank.SelectedIndexChanged
        Dim iSelectedInd As Integer = 0

        Try
            iSelectedInd = cmbSelectFeedbank.SelectedIndex
            ' SelectedIndex is -1 when nothing is selected, for example after Items.Clear, so no
            ' details are shown then.
            If iSelectedInd >= 0 Then
                AssignDetails(iSelectedInd)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Function IsValidEmail(sEmail As String) As Boolean
        Dim bReturn As Boolean = False

        Try
            If sEmail <> "" Then
                Dim r As New Regex("\S+@\S+\.\S+")
                If r.IsMatch(sEmail) Then
                    bReturn = True
                Else
                    bReturn = False
                    msErrorMsg = mGlobal.GetLangString(56)
                End If
            Else
                bReturn = False
                ' An empty address gets its own message, distinct from a malformed one.
                msErrorMsg = mGlobal.GetLangString(321)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Assigned in Finally so an exception still returns False.
            IsValidEmail = bReturn
        End Try
    End Function
    '========================================================================
    Private Function SendMail() As Boolean
        Dim sFile As String = ""
        Dim bReturn As Boolean = False

        Try
            mocSendMail = New cSendMail

            ' IsValidEmail sets msErrorMsg on failure, which the Else branch shows.
            If IsValidEmail(txtEmailId.Text) Then
                mocSendMail.ToAddresses = txtEmailId.Text
                sFile = mocFeedbank.FeedbankPath(cmbSelectFeedbank.SelectedIndex)
                mocSendMail.Attachment = sFile

                If mocSendMail.SendMail Then
                    bReturn = True
                Else
                    msErrorMsg = mocSendMail.ErrorMessage
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                ' Clearing the field raises TextChanged, so the change flag and Accept button are
                ' set again.
                txtEmailId.Text = ""
                txtEmailId.Focus()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Released after every attempt, so progress events stop until the next send.
            mocSendMail = Nothing
            SendMail = bReturn
        End Try
    End Function
    '----------------------------------------------------------------
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        lblStatusDisplay.Text = ""
        oStatusStrip.Refresh()
        ' Only a successful send clears the flag; a failure leaves the close prompt active.
        If SendMail() Then
            mbHasChanges = False
        End If
    End Sub
    '-------------------------------------------------------------
    Private Sub txtEmailId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmailId.TextChanged
        Try
            ChangesMade(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '----------------------------------------------------------------
    Private Sub optDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                              Handles optDefault.CheckedChanged

        Try
            ' Runs when optDefault is checked or unchecked, so the address box can only be edited
            ' while optSelected is checked.
            txtEmailId.Enabled = optSelected.Checked
            If optDefault.Checked Then
                ' The default option restores the company address, and switching away clears the
                ' field for manual entry.
                txtEmailId.Text = cCompany.Email
            Else
                txtEmailId.Text = ""
            End If
            If mbDataLoading = False Then
                ChangesMade(True)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    '-------------------------------------------------------------------------------------------- 
    Private Sub mocSendMail_DisplayProgress(ByVal sMessage As String) Handles mocSendMail.DisplayProgress
        Try
            ' Refresh repaints the strip at once so each message shows while sending is still in
            ' progress.
            lblStatusDisplay.Text = sMessage
            oStatusStrip.Refresh()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' The window title and the group caption share string 1038.
            Me.Text = GetLangString(1038)
            grpEmailFeedbank.Text = GetLangString(1038)
            lblEmailId.Text = GetLangString(1039)
            optSelected.Text = GetLangString(963)
            optDefault.Text = GetLangString(789)
            lblEmailTo.Text = GetLangString(1040)
            lblEditedOn.Text = GetLangString(1034)
            lblSelectFeedbank.Text = GetLangString(227)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
