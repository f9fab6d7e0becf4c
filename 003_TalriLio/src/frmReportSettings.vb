' Form where the user picks what the report header and footer show, backed by a report settings
' object that loads and saves the choices. Load puts language captions into the combo boxes, then
' selects the stored values in them. Selection changes go through ChangesMade, which tracks the
' dirty state and the Save button. SaveSettings copies the selected items into the settings object
' and persists them. Closing with unsaved changes asks Yes/No/Cancel, and the form stays open if
' the user cancels or the save fails.
Imports System.Windows.Forms

Public Class frmReportSettings

    Private moReportSetting As New LanriVex.cReportSettings
    Private moException As PriroZo.cException
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    ''' <summary>
    ''' While True, ChangesMade leaves the dirty flag and the Save button as they are.
    ''' </summary>
    Private mbDataLoading As Boolean = False
    Private mbChangesMade As Boolean = False

    Private msErrorMsg As String = ""

    Private Sub frmReportSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim nReturn As Windows.Forms.DialogResult

            If mbChangesMade Then
                ' Yes closes only when the save succeeds, No discards the changes, and any other
                ' answer keeps the form open.
                nReturn = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title)
                If nReturn = Windows.Forms.DialogResult.Yes Then
                    If SaveSettings() Then
                        e.Cancel = False
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf nReturn = Windows.Forms.DialogResult.No Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If

            Exit Sub

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmReportSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                Me.Close()
            End If
            Exit Sub
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub frmReportSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moGlobalGen = New PriroZo.cGlobalGen
        ' Setting SelectedIndex raises the combo change handlers, so the dirty state they set is
        ' cleared again at the end of Load.
        cboHeaderSettings.SelectedIndex = 0
        cboFooterSettings.SelectedIndex = 0
        moException = New PriroZo.cException
        LoadLanguageSetting()

        If moReportSetting.GetReportSettings() Then
            ' Assigning Text selects the list entry with the same caption, which is why the
            ' language captions are loaded first.
            cboHeaderSettings.Text = moReportSetting.HeaderSettings
            cboFooterSettings.Text = moReportSetting.FooterSettings
        End If
        mbDataLoading = False
        ' Resets the dirty flag and the Save button after the selection changes made during Load.
        ChangesMade(False)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Not Me.SaveSettings() Then
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If
            ' Reloads the settings whether or not the save worked, so the object holds what is
            ' actually stored.
            moReportSetting.GetReportSettings()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub ChangesMade(ByVal bFlag As Boolean)
        ' When permission entry 7 is 2, the group and Save are disabled and the form is forced
        ' clean, whatever bFlag is.
        If gsPermissions(7) = 2 Then
            grpReportControl.Enabled = False
            mbChangesMade = False
            btnSave.Enabled = False
        Else
            If Not mbDataLoading Then
                mbChangesMade = bFlag
                btnSave.Enabled = bFlag
            End If
        End If

    End Sub

    Private Function SaveSettings() As Boolean
        Dim bReturn As Boolean = False
        ' The message is set before saving so callers can show it when False is returned; an
        ' exception also yields False, because bReturn stays False.
        msErrorMsg = LanriVex.mGlobal.GetLangString(79) 'Error while saving the settings to the database.
        moReportSetting.HeaderSettings = cboHeaderSettings.SelectedItem
        moReportSetting.FooterSettings = cboFooterSettings.SelectedItem

        Try
            If moReportSetting.SaveReportSettings() Then
                ChangesMade(False)
                bReturn = True
            Else
                bReturn = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SaveSettings = bReturn
        End Try
    End Function

    Private Sub cboHeaderSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHeaderSettings.SelectedIndexChanged
        Try
            ' A change counts only when the other combo also has a selection; an unselected combo
            ' compares as empty.
            If cboFooterSettings.SelectedItem <> "" Then
                ChangesMade(True)
                ' Sets the flag directly, so the close prompt can appear even when ChangesMade
                ' left it unchanged.
                mbChangesMade = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub cboFooterSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFooterSettings.SelectedIndexChanged
        Try
            If cboHeaderSettings.SelectedItem <> "" Then
                ChangesMade(True)
                mbChangesMade = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub updZoomPercentage_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ChangesMade(True)
            mbChangesMade = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadLanguageSetting()
        Try
            Me.Text = GetLangString(225)
            grpReportControl.Text = GetLangString(225)
            lblHeader.Text = GetLangString(1068)
            lblFooter.Text = GetLangString(1069)
            ' The reports compare the stored choice with these texts (392 company name, 393 date).
            cboHeaderSettings.Items(0) = GetLangString(392)
            cboHeaderSettings.Items(1) = GetLangString(393)
            ' Footer captions start at index 1, so footer entry 0 keeps its designer text and has
            ' no header counterpart.
            cboFooterSettings.Items(1) = GetLangString(392)
            cboFooterSettings.Items(2) = GetLangString(393)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
