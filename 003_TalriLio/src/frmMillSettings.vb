' Lets the user choose one default mill from a combo box and save that choice. On load the form
' creates its helper objects, sets captions from the language strings, fills the combo with the
' current default preselected, and then clears the pending-change flag. Picking a mill marks a
' change as pending. Accept, or answering Yes when closing, writes the default flags back and
' saves them, and a failed save keeps the form open. A value of 2 in permission entry 6 disables
' the combo and Accept and keeps the flag off.
Imports LanriVex

Public Class frmMillSettings
    Private moMills As cMill = Nothing
    Private moException As PriroZo.cException
    ''' <summary>
    ''' Decides whether closing asks to save; it is written only through ChangeStatus.
    ''' </summary>
    Private mbChangesMade As Boolean = False
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    Private Sub frmMillSettings_FormClosing(sender As Object, e As FormClosingEventArgs) _
                                            Handles Me.FormClosing
        Dim oDialogResult As DialogResult = Nothing
        Try
            If mbChangesMade Then
                oDialogResult = MessageBox.Show(mGlobal.GetLangString(32), _
                                             mGlobal.gsMessageBox_Title, _
                                             MessageBoxButtons.YesNoCancel, _
                                             MessageBoxIcon.Question)
                ' Yes saves first and closes only if the save succeeds, No discards the change,
                ' and Cancel keeps the form open.
                If oDialogResult = Windows.Forms.DialogResult.Yes Then
                    If SaveMills() = True Then
                        DestroyCommonObjects()
                    Else
                        ' Keeping the form open after a failed save leaves the unsaved choice on
                        ' screen.
                        e.Cancel = True
                    End If
                ElseIf oDialogResult = Windows.Forms.DialogResult.No Then
                    DestroyCommonObjects()
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If
        Catch exex As Exception
            moException.HandleException(exex)
        Finally
        End Try
    End Sub

    Private Sub frmMillSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            LoadFromLanguage()
            FillMills()
            ' Setting SelectedIndex inside FillMills raises SelectedIndexChanged, which marks a
            ' change, so the flag is cleared here after filling.
            ChangeStatus(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            ' moMills is set to Nothing by DestroyCommonObjects, so this guards against saving
            ' after teardown.
            If moMills IsNot Nothing Then
                SaveMills()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub DestroyCommonObjects()
        moException = Nothing
        moMills = Nothing
    End Sub

    Private Function SaveMills() As Boolean
        SaveMills = False
        Dim lCount As Integer = 0
        Try
            ' Combo items were added in mill index order, so the selected index marks exactly one
            ' mill as default. With three mills and selection 1, the flags become False, True,
            ' False. With no selection (-1), all flags become False.
            For lCount = 0 To moMills.NoOfMills - 1
                If lCount = cboMills.SelectedIndex Then
                    moMills.IsMillSetAsDefault(lCount) = True
                Else
                    moMills.IsMillSetAsDefault(lCount) = False
                End If
            Next lCount
            SaveMills = moMills.SaveMills()
            If SaveMills Then
                ' After a successful save the pending flag is cleared, so closing no longer
                ' prompts.
                ChangeStatus(False)
            Else
                MessageBox.Show(moMills.ErrorMessage, _
                            mGlobal.gsMessageBox_Title, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            SaveMills = False
            moException.HandleException(ex)
        Finally
        End Try
    End Function

    Private Function FillMills() As Boolean
        FillMills = False
        Dim lCount As Integer = 0
        Dim oRow As DataRow = Nothing
        Dim bMillFound As Boolean = True
        Dim lTempIndex As Integer = 0
        Try
            ' Replaces the cMill created in InitializeCommonObjects with a freshly loaded list.
            moMills = New cMill()
            If moMills.GetMills(True) Then
                For lCount = 0 To moMills.NoOfMills - 1
                    ' If several mills are flagged, the last one wins: flags False, True, True
                    ' give index 2. If none is flagged, the index stays 0.
                    If moMills.IsMillSetAsDefault(lCount) Then
                        lTempIndex = lCount
                    End If
                    cboMills.Items.Add(moMills.MillID(lCount))
                Next lCount
                FillMills = True
                If cboMills.Items.Count > 0 Then
                    cboMills.SelectedIndex = lTempIndex
                End If
            Else
                '---- No mills found
            End If
            ' Permission entry 6 equal to 2 makes the selection read-only. Any other value allows
            ' editing.
            If gsPermissions(6) <> 2 Then
                cboMills.Enabled = True
            Else
                cboMills.Enabled = False
            End If
        Catch ex As Exception
            FillMills = False
            moException.HandleException(ex)
        Finally
        End Try
    End Function
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
        moMills = New cMill()
    End Sub
    ''' <summary>
    ''' Under read-only permission, any request is forced to no change and a disabled Accept button.
    ''' </summary>
    Private Sub ChangeStatus(ByVal bFlag As Boolean)
        Try
            If gsPermissions(6) <> 2 Then
                mbChangesMade = bFlag
                btnAccept.Enabled = bFlag
            Else
                mbChangesMade = False
                btnAccept.Enabled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub cboMills_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMills.SelectedIndexChanged
        ChangeStatus(True)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguage()
        Try
            Me.Text = GetLangString(224)
            lblSelectDefaultMill.Text = GetLangString(1058)
            mnuNewIngredeint.Text = GetLangString(1059)
            mnuDelete.Text = GetLangString(1060)
            mnuCopyIngredient.ToolTipText = GetLangString(789)
            grpMillSetings.Text = GetLangString(1061)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
