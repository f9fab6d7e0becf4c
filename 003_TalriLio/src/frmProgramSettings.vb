''' <summary>
''' Form for editing program-wide settings: unit system, currency, default folder, lab choice and
''' default batch weight. On load it reads the shared LanriVex.cProgramSettings values into the
''' controls while mbDataLoading suppresses change tracking. After that, control events call
''' ChangesMade to mark the form dirty and enable Save. SaveSettings copies the controls back into
''' the shared settings and persists them, either from the Save button or from the prompt raised in
''' FormClosing when mbChangesMade is set. A read-only permission value disables the editable groups
''' and keeps the form clean.
''' </summary>
Public Class frmProgramSettings

    Dim mbDataLoading As Boolean = False 'Flag for when screen is loading data
    Dim mbHasChanges As Boolean = False 'Flag for if changes have been made
    Dim moProgSettings As New LanriVex.cProgramSettings
    Dim mbSaveChages As Boolean 'Flag for if user wants to save changes
    Dim moException As PriroZo.cException = Nothing
    Dim moGlobalGen As PriroZo.cGlobalGen = Nothing
    ''' <summary>
    ''' Read by FormClosing to decide whether to ask about saving; set through ChangesMade and also
    ''' directly by several change handlers.
    ''' </summary>
    Dim mbChangesMade As Boolean 'Flag for if changes were made
    Dim msErrorMsg As String = ""

    Private Sub frmProgramSettings_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        Dim dr As DialogResult 'Control box button pressed

        Try
            'Check if there are changes that need to be saved
            If mbChangesMade Then

                'Ask if user wants to save changes
                dr = MsgBox(TalriLio.mGlobal.GetLangString(32), MsgBoxStyle.YesNoCancel, mGlobal.gsMessageBox_Title) 'Ask 'Would you like to save before closing?'

                'If yes try to save the data
                If dr = DialogResult.Yes Then

                    ' SaveSettings also returns False when it catches an exception, because a VB
                    ' function that exits without Return yields its default, so that case also
                    ' shows the error and cancels the close.
                    If SaveSettings() Then
                        e.Cancel = False
                    Else
                        'Check if there were erros that user may want to fix
                        'Show message and don’t close
                        msErrorMsg = LanriVex.mGlobal.GetLangString(79) 'Error while saving the settings to the database.
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                        e.Cancel = True
                    End If


                ElseIf dr = DialogResult.No Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmProgramSettings_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        Try
            'Check if user pressed the escape key
            If e.KeyCode = Keys.Escape Then
                'Close the screen
                Me.Close()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmProgramSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' These helpers are created first so the Catch blocks in the setup calls below have an
        ' exception handler to use.
        moGlobalGen = New PriroZo.cGlobalGen
        moException = New PriroZo.cException


        Me.cboMetricOrEng.Items.Clear()
        Me.cboMetricOrEng.Items.Add(mGlobal.GetLangString(849)) 'English
        Me.cboMetricOrEng.Items.Add(mGlobal.GetLangString(850)) 'Metric


        LoadLanguageSetting()

        ' Defaults are applied before the stored settings are read, so they stay in effect if
        ' GetProgramSettings fails.
        Me.cboMetricOrEng.SelectedIndex = 0
        FillLabWorkingOptions()
        ' Index 4 follows the fill order in FillLabWorkingOptions (DairyOne=0 … Other=5), so the
        ' default is "3rlab".
        Me.cmbLabWorkedWithOptions.SelectedIndex = 4
        lblLabWorkedWith.Visible = False
        cmbLabWorkedWithOptions.Visible = False
        grpLabOptions.Visible = False


        If LanriVex.cProgramSettings.GetProgramSettings Then

            mGlobal.GetTotalBatchWeight()
            ' Set only after the defaults above, so those earlier selections do mark the form
            ' dirty; the ChangesMade(False) call at the end clears that.
            mbDataLoading = True
            ' Mapping English_Label to index 0 and anything else to index 1 mirrors the reverse
            ' mapping in SaveSettings.
            If LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                Me.cboMetricOrEng.SelectedIndex = 0
            Else
                Me.cboMetricOrEng.SelectedIndex = 1
            End If
            Me.numTotaWeight.Value = LanriVex.cProgramSettings.DefaultBatchWeight
            Me.txtCurrency.Text = LanriVex.cProgramSettings.Currency
            Me.lblFolderPath.Text = LanriVex.cProgramSettings.DefaultFolderLocation
            ' An empty stored lab name falls back to the same index-4 default used above.
            If LanriVex.cProgramSettings.LabWorkedWith = "" Then
                Me.cmbLabWorkedWithOptions.SelectedIndex = 4
            Else
                Me.cmbLabWorkedWithOptions.SelectedItem = LanriVex.cProgramSettings.LabWorkedWith
            End If

        End If

        mbDataLoading = False
        ' Clears any dirty state raised while the controls were filled and, for read-only
        ' permission, locks the groups.
        ChangesMade(False)

    End Sub

    ''' <summary>
    ''' When gsPermissions(4) is 2 the bFlag argument is ignored and the form is forced into a
    ''' clean, read-only state; otherwise the flag is applied only outside loading.
    ''' </summary>
    Private Sub ChangesMade(ByVal bFlag As Boolean)

        'Check if permissions are set to 2
        If gsPermissions(4) <> 2 Then 'Not Read

            If Not mbDataLoading Then
                mbChangesMade = bFlag
                btnSave.Enabled = bFlag

            End If

        Else 'Set to read 
            Me.grpFolderLocation.Enabled = False
            Me.grpTotalBatchWeight.Enabled = False
            Me.grpUnits.Enabled = False
            mbChangesMade = False
            Me.btnSave.Enabled = False

        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            SaveSettings()
            ' Reloads the shared settings after saving so they reflect what was stored.
            LanriVex.cProgramSettings.GetProgramSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when SaveProgramSettings succeeds; on a False result or a caught exception
    ''' it returns False and the form stays dirty.
    ''' </summary>
    Private Function SaveSettings() As Boolean

        Try

            ' Index 0 is the English item added in Load, index 1 the Metric item.
            If cboMetricOrEng.SelectedIndex = 0 Then
                LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label
            Else
                LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label
            End If

            LanriVex.cProgramSettings.Currency = Me.txtCurrency.Text
            LanriVex.cProgramSettings.DefaultFolderLocation = Me.lblFolderPath.Text
            LanriVex.cProgramSettings.LabWorkedWith = Me.cmbLabWorkedWithOptions.SelectedItem

            If LanriVex.cProgramSettings.SaveProgramSettings Then
                ' The batch weight is not part of the shared settings; it is written to the config
                ' key only after the other settings were stored successfully.
                mGlobal.SaveKeyToConfig("TotalBatchWeight", Me.numTotaWeight.Value)

                ' Clears the dirty flag and disables Save so a later close does not prompt again.
                ChangesMade(False)
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click

        Dim oFolderDialog As New FolderBrowserDialog
        Try

            ' Opens the dialog at the current folder so the user starts from the existing choice.
            oFolderDialog.SelectedPath = Me.lblFolderPath.Text

            If oFolderDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Changing the label text raises lblFolderPath_TextChanged, which marks the form
                ' dirty.
                Me.lblFolderPath.Text = oFolderDialog.SelectedPath
            End If

            oFolderDialog.Dispose()
            oFolderDialog = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub cboMetricOrEng_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboMetricOrEng.SelectedIndexChanged
        Try
            ChangesMade(True)
            ' Setting the field directly means it ends True even when ChangesMade left it
            ' unchanged, such as during loading or under read-only permission.
            Me.mbChangesMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub txtCurrency_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCurrency.TextChanged
        Try
            ChangesMade(True)
            Me.mbChangesMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub lblFolderPath_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblFolderPath.TextChanged
        Try
            ChangesMade(True)
            Me.mbChangesMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub numTotaWeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTotaWeight.ValueChanged
        ' Unlike the other handlers, this relies only on ChangesMade to set mbChangesMade.
        ChangesMade(True)
    End Sub

    Private Sub FillLabWorkingOptions()
        Try

            ' Clearing first keeps repeated calls from adding duplicate entries and shifting no
            ' indices.
            If Me.cmbLabWorkedWithOptions.Items.Count > 0 Then
                cmbLabWorkedWithOptions.Items.Clear()
            End If

            ' The order of these items fixes the indices that Load relies on for its default
            ' selection.
            Me.cmbLabWorkedWithOptions.Items.Add("DairyOne")
            Me.cmbLabWorkedWithOptions.Items.Add("DairyLand")
            Me.cmbLabWorkedWithOptions.Items.Add("CVAS")
            Me.cmbLabWorkedWithOptions.Items.Add("Rock River")
            Me.cmbLabWorkedWithOptions.Items.Add("3rlab")
            Me.cmbLabWorkedWithOptions.Items.Add("Other")

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub cmbLabWorkedWithOptions_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLabWorkedWithOptions.SelectedIndexChanged

        Try
            ChangesMade(True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadLanguageSetting()
        Try
            ' Each numeric key selects a caption from the language strings through GetLangString.
            Me.Text = GetLangString(222)
            grpUnits.Text = GetLangString(1063)
            lblCurrency.Text = GetLangString(1064)
            lblMetricOrEng.Text = GetLangString(1065)
            grpFolderLocation.Text = GetLangString(1066)
            lblSelectFolder.Text = GetLangString(1067)
            lblLabWorkedWith.Text = GetLangString(713)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
