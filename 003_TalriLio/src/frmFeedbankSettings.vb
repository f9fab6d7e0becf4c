' Edits the default feed bank settings kept on the shared cFeedbankSettings object. On load the
' form sets captions and the day counter's range, locks both setting groups for a restricted
' permission level, fetches the defaults and copies them into the controls. Control events report
' edits through ChangesMade, which enables Accept and records unsaved changes. Accept, and the Yes
' answer of the closing prompt, validate the controls, copy them back to cFeedbankSettings and
' persist them. Errors from those calls are kept in msErrorMsg and shown to the user.
#Region "Options"

#End Region

#Region "Imports"
Imports PriroZo
Imports LanriVex

#End Region

Public Class frmFeedbankSettings

#Region "Variables: Form & Public"
    Private moGlobalGen As cGlobalGen = Nothing
    Private moexception As cException = Nothing
    ''' <summary>
    ''' Read by FormClosing to decide whether to ask about saving before the form closes.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    ''' <summary>
    ''' True only while FillSettings copies stored values into controls, so the change events those
    ''' copies raise are not counted as user edits.
    ''' </summary>
    Private mbDataLoading As Boolean = False
    ''' <summary>
    ''' Set by ProcessDialogKey so Escape closes the form, and cleared again in FormClosing.
    ''' </summary>
    Private mbESCPressedOnForm As Boolean = False
    ''' <summary>
    ''' Holds the last message from validation or from cFeedbankSettings, which callers show after a
    ''' False result.
    ''' </summary>
    Private msErrorMsg As String = ""

    ''' <summary>
    ''' Id passed to AddDefaultSettings by the Accept button.
    ''' </summary>
    Private Const msField_DefaultSettingId As Integer = 1
    ''' <summary>
    ''' Upper bound for the expiry day counter, whose lower bound is 0, the value that means no
    ''' expiry.
    ''' </summary>
    Private Const miMaxNoOfValidDays As Integer = 999

#End Region


#Region "Functions: Form Level"

#Region "Common Functions"


    Private Sub InitializeCommonObjects()
        moexception = New cException
        moGlobalGen = New cGlobalGen
    End Sub

    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
    End Sub

#End Region

#Region "Load Settings"
    ''' <summary>
    ''' Copies the stored defaults into the controls with the change tracking switched off.
    ''' </summary>
    Private Sub FillSettings()
        Try
            mbDataLoading = True

            chkReadOnly.Checked = cFeedbankSettings.Read_Only
            chkCompanySpc.Checked = cFeedbankSettings.Company_Specific

            numOfDays.Value = cFeedbankSettings.NoOfDaysToExpire
            ' Zero days stands for "never expires": a stored 0 checks chkIsNotExpire and disables
            ' the counter, while a stored 30 leaves the counter enabled and the box unchecked.
            If numOfDays.Value = 0 Then
                numOfDays.Enabled = False
                chkIsNotExpire.Checked = True
            Else
                numOfDays.Enabled = True
                chkIsNotExpire.Checked = False
            End If
            chkFeedLockedForEditing.Checked = cFeedbankSettings.LockedFor_Editing
            chkDisplayCompositeNutreintsSpecs.Checked = cFeedbankSettings.DisplayNutrientSpec

            chkSugar.Checked = cFeedbankSettings.Use_Sugar_WSC

            ' The flag is cleared first because ChangesMade returns at once while loading. After
            ' that, ChangesMade(False) disables Accept and resets the unsaved state left by the
            ' load.
            mbDataLoading = False
            ChangesMade(False)

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Central switch for unsaved state. Accept is enabled exactly when changes are flagged, except
    ''' during loading, when nothing changes.
    ''' </summary>
    Private Sub ChangesMade(ByVal bFlag As Boolean)
        If mbDataLoading = True Then Exit Sub
        mbHasChanges = bFlag
        btnAccept.Enabled = bFlag
    End Sub

#End Region

#End Region

#Region "VB Functions"

#Region "Form Events"

    Private Sub frmFeedbankSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            LoadLanguageSettings()
            numOfDays.Maximum = miMaxNoOfValidDays
            numOfDays.Minimum = 0

            ' When gsPermissions(5) is 2, both setting groups are disabled, so the form only shows
            ' the values.
            If gsPermissions(5) = 2 Then
                grpFeedbankSettings.Enabled = False
                grpFeedSettings.Enabled = False
            End If


            ' The controls are filled only when the defaults were read; otherwise the stored error
            ' is shown and the controls keep their designer values.
            If cFeedbankSettings.GetDefaultSettings Then
                FillSettings()
            Else
                msErrorMsg = cFeedbankSettings.ErrorMessage
                MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads Checked after the click has toggled it. Checking sets the days to 0 and locks the
    ''' counter; unchecking unlocks it and moves focus there so a day count can be entered.
    ''' </summary>
    Private Sub chkIsNotExpire_Click(ByVal sender As Object, _
                                       ByVal e As EventArgs) _
                                       Handles chkIsNotExpire.Click
        Try
            If chkIsNotExpire.Checked = False Then
                numOfDays.Enabled = True
                numOfDays.Focus()
            Else
                numOfDays.Value = 0
                numOfDays.Enabled = False
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The only rule is that an active expiry needs a nonzero day count. Unchecked with 0 days
    ''' gives False, the language string 129 and focus on the counter. The result is set in Finally,
    ''' so an exception also yields False.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim bValid As Boolean = False
        Try

            'Validation 1: No of days
            If chkIsNotExpire.Checked = False Then
                If numOfDays.Value = 0 Then
                    bValid = False
                    msErrorMsg = GetLangString(129)
                    numOfDays.Select()
                    numOfDays.Focus()
                    Exit Try
                Else
                    bValid = True
                End If
            Else
                bValid = True
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ValidateControls = bValid
        End Try
    End Function

    ''' <summary>
    ''' Writes all six control values into cFeedbankSettings, then persists them. The counter's
    ''' Decimal value always fits Int32 because the range is 0 to 999. A failed save leaves the
    ''' error in msErrorMsg.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Dim bValid As Boolean = False
        Try

            cFeedbankSettings.Read_Only = chkReadOnly.Checked
            cFeedbankSettings.Company_Specific = chkCompanySpc.Checked
            cFeedbankSettings.LockedFor_Editing = chkFeedLockedForEditing.Checked
            cFeedbankSettings.NoOfDaysToExpire = Convert.ToInt32(numOfDays.Value)
            cFeedbankSettings.DisplayNutrientSpec = chkDisplayCompositeNutreintsSpecs.Checked
            cFeedbankSettings.Use_Sugar_WSC = chkSugar.Checked


            If cFeedbankSettings.SaveDefaultSettings Then
                ChangesMade(False)
                bValid = True
            Else
                bValid = False
                msErrorMsg = cFeedbankSettings.ErrorMessage
            End If
            Exit Try
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            SaveSettings = bValid
        End Try
    End Function

    ''' <summary>
    ''' Every key still goes to the base handling. After that, Escape also closes the form in
    ''' Finally, so the close passes through the unsaved-changes prompt in FormClosing.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        Try
            If keyData = Keys.Escape Then
                mbESCPressedOnForm = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnForm = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            If mbESCPressedOnForm = True Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
    End Function


#End Region

#Region "Button Events"

    ''' <summary>
    ''' Validation, then AddDefaultSettings with the fixed id, then SaveSettings. The first step
    ''' that fails stops the chain and shows msErrorMsg.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If ValidateControls() Then
                If cFeedbankSettings.AddDefaultSettings(msField_DefaultSettingId) Then
                    If SaveSettings() Then
                        ChangesMade(False)
                    Else
                        MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
                    End If
                Else
                    msErrorMsg = cFeedbankSettings.ErrorMessage
                    MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Control Events"

    Private Sub frmFeedbankSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Check if there are any unsave changes before closing
        Dim iRes As DialogResult
        Try
            'If closing eventraised by close button, user can choose if to save, cancel or discard changes before closing.
            If mbHasChanges = True Then
                ' Yes validates and saves, keeping the form open if either step fails. No drops
                ' the edits and closes. Cancel keeps the form open.
                iRes = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title)
                If iRes = DialogResult.Yes Then
                    If ValidateControls() Then
                        If SaveSettings() Then
                            mbHasChanges = False
                            e.Cancel = False
                        Else
                            MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), gsMessageBox_Title)
                        e.Cancel = True
                    End If
                Else
                    If iRes = DialogResult.No Then
                        mbHasChanges = False
                        e.Cancel = False
                    Else
                        e.Cancel = True
                    End If
                End If
            End If
            ' The common objects are released only when the close really goes ahead, because a
            ' cancelled close keeps the form, and its exception handler, in use.
            If e.Cancel = False Then
                DestroyCommonObjects()
            End If

            mbESCPressedOnForm = False
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A change is recorded only when the counter passes validation. A change to 0 while expiry is
    ''' active therefore leaves the current change state as it is.
    ''' </summary>
    Private Sub numOfDays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numOfDays.ValueChanged
        Try
            If ValidateControls() Then
                ChangesMade(True)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three check boxes, each of which simply flags an edit.
    ''' </summary>
    Private Sub chkIsNotExpire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIsNotExpire.CheckedChanged, chkReadOnly.CheckedChanged, chkCompanySpc.CheckedChanged
        Try
            ChangesMade(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub optLockedFeeds_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ChangesMade(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the editing-lock and nutrient-spec check boxes.
    ''' </summary>
    Private Sub chkFeedLockedForEditing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFeedLockedForEditing.CheckedChanged, chkDisplayCompositeNutreintsSpecs.CheckedChanged
        Try
            ChangesMade(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

#End Region


#End Region


    ''' <summary>
    ''' Flags an edit when the sugar option is toggled.
    ''' </summary>
    Private Sub chkSugar_CheckedChanged(sender As Object, e As EventArgs) Handles chkSugar.CheckedChanged
        Try
            ChangesMade(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadLanguageSettings()
        Try
            ' The language string 223 serves as both the window title and the first group's
            ' caption.
            Me.Text = GetLangString(223)
            grpFeedbankSettings.Text = GetLangString(223)
            chkCompanySpc.Text = GetLangString(1029)
            chkReadOnly.Text = GetLangString(1030)
            lblValidDays.Text = GetLangString(1031)
            lblNoExpDate.Text = GetLangString(1033)
            grpFeedSettings.Text = GetLangString(1046)
            grpImportAnalysis.Text = GetLangString(232)
            chkSugar.Text = GetLangString(1047)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
