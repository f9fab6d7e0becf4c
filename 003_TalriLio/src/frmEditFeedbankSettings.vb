' A Windows form for editing one feedbank at a time, chosen from a combo box. The editable
' settings are company-specific, read-only, an expiry counted in days from the creation date, and
' a .dat feed list file. Load passes the caller's table to cFeedbank and fills the combo, and each
' selection copies that feedbank's values into the controls. Any edit goes through ChangesMade,
' which enables Accept and locks the combo until the change is saved or discarded. Accept, or
' closing with pending edits, validates the controls and writes them back to cFeedbank at the
' selected index before calling its SaveFeedbanks.
Imports PriroZo
Imports LanriVex

Public Class frmEditFeedbankSettings
    Dim moexception As cException = Nothing
    Dim moGlobalGen As cGlobalGen = Nothing
    Dim moFeedbank As DataTable = Nothing
    Dim mocFeedbank As cFeedbank = Nothing
    Dim msErrorMsg As String                    'holds error message
    ''' <summary>
    ''' Read by FormClosing to decide whether to ask about saving; set only through ChangesMade or
    ''' cleared after a save or discard.
    ''' </summary>
    Dim mbHasChanges As Boolean = False         'return true if changes were made
    ''' <summary>
    ''' While True, ChangesMade ignores every call, so control values set from code in AssignDetails
    ''' are not counted as user edits.
    ''' </summary>
    Dim mbDataLoading As Boolean = False        'indicates that form is currently loading
    Dim mbESCPressedOnForm As Boolean = False

    Private moFeedbankToDisplay As DataTable

    ''' <summary>
    ''' Sentinel expiration meaning the feedbank never expires; it is saved when chkIsNotExpire is
    ''' checked and compared against when details are loaded.
    ''' </summary>
    Const msConst_DefaultDate As String = "1/1/3000"
    ''' <summary>
    ''' Upper bound of numOfDays; a stored day count outside 1 to 999 is shown as 0.
    ''' </summary>
    Const miMaxNoOfValidDays As Integer = 999

#Region "Public Properties"

    'gets data table from calling screen that contains feedbanks to display
    Friend WriteOnly Property FeedbanksToDisplay() As DataTable
        Set(ByVal value As DataTable)
            ' Only stores the table; Load hands it to cFeedbank, so it must be set before the form
            ' is shown.
            moFeedbankToDisplay = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' When permission entry 22 equals 2, the editing controls and Accept are disabled and only
    ''' Close stays usable. It is reapplied after each selection because AssignDetails can re-enable
    ''' numOfDays.
    ''' </summary>
    Private Sub SetFeedbankSecurity()
        Try

            'Feedbank Details Security
            If gsPermissions(22) = 2 Then
                chkCompanySpc.Enabled = False
                chkIsNotExpire.Enabled = False
                chkReadOnly.Enabled = False
                numOfDays.Enabled = False
                btnSelectSetup.Enabled = False
                btnAccept.Enabled = False
            End If
            btnClose.Enabled = True

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub


    Private Sub InitializeCommonObjects()
        moexception = New cException
        moGlobalGen = New cGlobalGen
        mocFeedbank = New cFeedbank
    End Sub

    ''' <summary>
    ''' Escape sets the flag and, after base processing, closes the form in Finally, so the close
    ''' goes through FormClosing and its save prompt; FormClosing resets the flag.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        Dim result As Boolean
        Try
            If keyData = Keys.Escape Then
                mbESCPressedOnForm = True
                result = MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnForm = False
                result = MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            If mbESCPressedOnForm Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' DateDiff with "d" counts day boundaries, e.g. 3/1 to 3/31 gives 30; if an exception is
    ''' handled, 0 is returned.
    ''' </summary>
    Private Function CalculateNoOfDays(ByVal StartDate As Date, ByVal Validto As Date) As Integer
        Dim result As Integer
        Try
            result = DateDiff("d", StartDate, Validto)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            CalculateNoOfDays = result
        End Try

    End Function

    Private Sub ButtonStatus(ByVal bSelect As Boolean, ByVal bAccept As Boolean)
        Try
            btnSelectSetup.Enabled = bSelect
            btnAccept.Enabled = bAccept
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub AssignDetails(ByVal iSelectedInd As Integer)
        Dim dtdate As Date
        Dim dtedit1 As Date
        Dim dtEndDate As Date
        Dim iNoofdays As Integer = 0
        Dim sPath As String = ""

        Try
            ' Setting the checkbox and numeric values below raises their change handlers; this
            ' flag keeps those handlers from marking the form as changed.
            mbDataLoading = True
            lblCreateDate.Text = mocFeedbank.FeedbankCreatedDate(iSelectedInd)
            lblLastEdit.Text = mocFeedbank.FeedbankLastEditeddDate(iSelectedInd)
            dtdate = mocFeedbank.FeedbankExpirationDate(iSelectedInd)
            ' An expiration equal to the sentinel means no expiry, shown as an empty Valid To.
            If Trim(CStr(moGlobalGen.cDate1(dtdate) = moGlobalGen.cDate1(msConst_DefaultDate))) Then
                lblValidTo.Text = ""
            Else
                lblValidTo.Text = dtdate.ToShortDateString
            End If

            ' The Valid To text decides the no-expire state and whether the day count can be
            ' edited.
            If Not Trim(lblValidTo.Text) = "" Then
                chkIsNotExpire.Checked = False
                numOfDays.Enabled = True
                ' The day count is recomputed from the creation date, e.g. created 3/1 and
                ' expiring 3/31 shows 30.
                dtedit1 = moGlobalGen.cDate1(lblCreateDate.Text)
                dtEndDate = moGlobalGen.cDate1(lblValidTo.Text)

                iNoofdays = CalculateNoOfDays(dtedit1, dtEndDate)
                ' Zero, negative or over-999 counts fall outside the numOfDays range and are shown
                ' as 0. A new value raises numOfDays_ValueChanged, which rewrites lblValidTo from
                ' the creation date plus the count.
                If iNoofdays > 0 And iNoofdays <= miMaxNoOfValidDays Then
                    numOfDays.Value = iNoofdays
                Else
                    numOfDays.Value = 0
                End If
            Else
                chkIsNotExpire.Checked = True
                numOfDays.Enabled = False
                numOfDays.Value = 0
            End If
            chkCompanySpc.Checked = mocFeedbank.IsFeedbankCompanySpecific(iSelectedInd)
            chkReadOnly.Checked = mocFeedbank.IsFeedbankReadOnly(iSelectedInd)
            sPath = mocFeedbank.FeedListAssociatedWithFeedbank(iSelectedInd)

            ' The path is shown only if the file still exists; otherwise the label is blank, and a
            ' later save writes that blank back.
            If System.IO.File.Exists(sPath) Then
                lblFilePath.Text = CStr(mocFeedbank.FeedListAssociatedWithFeedbank(iSelectedInd))
            Else
                lblFilePath.Text = ""
            End If
            ' The loading flag is cleared first so that ChangesMade(False) takes effect: no
            ' pending change, Accept disabled, combo enabled.
            mbDataLoading = False
            ChangesMade(False)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub FillFeedbanks()
        Dim iNumofFeedbanks As Integer
        Dim iSelectedIndex As Integer = 0
        Dim I As Integer

        Try
            ' Combo items are added in index order, so a combo index is also the cFeedbank index
            ' used by AssignDetails and SaveFeedbanks.
            cmbFeedbankName.Items.Clear()
            If mocFeedbank.NoOfFeedbanks > 0 Then
                iNumofFeedbanks = mocFeedbank.NoOfFeedbanks
                For I = 0 To iNumofFeedbanks - 1
                    cmbFeedbankName.Items.Add(mocFeedbank.FeedbankName(I))
                Next
                ' Selecting index 0 raises SelectedIndexChanged, which loads the first feedbank;
                ' with no feedbanks the combo stays empty and nothing is loaded.
                cmbFeedbankName.SelectedIndex = iSelectedIndex
            End If
            ChangesMade(False)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub frmEditFeedbankSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Called outside the Try because the Catch needs moexception to exist.
        InitializeCommonObjects()
        Try
            LoadFromLanguageFile()
            ' The numeric range is set before any value is assigned in AssignDetails.
            numOfDays.Maximum = miMaxNoOfValidDays
            numOfDays.Minimum = 0

            mocFeedbank.FeedbanksToGet = moFeedbankToDisplay
            If mocFeedbank.GetFeedBanksDetails(False) Then
                FillFeedbanks()
            End If
            SetFeedbankSecurity()
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocFeedbank = Nothing
    End Sub

    Private Sub frmEditFeedbankSettings_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim iResult As DialogResult
        Try

            If mbHasChanges = True Then
                ' Yes validates and saves, and keeps the form open if either step fails; No
                ' discards the edits; Cancel keeps the form open.
                iResult = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title)
                If iResult = Windows.Forms.DialogResult.Yes Then ' user want to save
                    If ValidateControls() Then
                        If SaveFeedbanks() Then
                            mbHasChanges = False
                            e.Cancel = False
                        Else
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf iResult = Windows.Forms.DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If

            ' Helper objects are released only when the close goes ahead, so a cancelled close
            ' leaves the form usable.
            If Not e.Cancel Then
                DestroyCommonObjects()
            End If
            mbESCPressedOnForm = False

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub cmbFeedbankName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFeedbankName.SelectedIndexChanged
        Dim iSelectedInd As Integer = 0

        Try
            iSelectedInd = cmbFeedbankName.SelectedIndex
            ' Security is applied after loading because AssignDetails may re-enable numOfDays.
            AssignDetails(iSelectedInd)
            chkIsNotExpire.Focus()
            SetFeedbankSecurity()
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three checkboxes, so any of them marks a change, but the expiry logic
    ''' always reads chkIsNotExpire.
    ''' </summary>
    Private Sub chkIsNotExpire_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsNotExpire.CheckedChanged, chkCompanySpc.CheckedChanged, chkReadOnly.CheckedChanged

        Try

            ChangesMade(True)
            If chkIsNotExpire.Checked = False Then
                numOfDays.Enabled = True
                numOfDays.Focus()
            Else
                ' Zeroing the count can raise numOfDays_ValueChanged, which writes the creation
                ' date into lblValidTo; clearing the label afterwards overrides that.
                numOfDays.Value = 0
                numOfDays.Enabled = False
                lblValidTo.Text = ""
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' While a change is pending, the combo is disabled so the selection cannot move to another
    ''' feedbank before the edits are saved or discarded.
    ''' </summary>
    Private Sub ChangesMade(ByVal bFlag As Boolean)
        If mbDataLoading = False Then
            mbHasChanges = bFlag
            btnAccept.Enabled = bFlag
            cmbFeedbankName.Enabled = Not bFlag 'IF CHANGES WERE MADE DISABLE FEEDBANK NAME COMBO IN ORDER TO SAVE CHANGES
        End If
    End Sub

    Private Sub SelectFeedListFile()
        Dim iFlag As Integer
        Dim dialog As New OpenFileDialog
        Dim sPath As String = ""
        Try
            dialog.Filter = "Dat Files(*.dat)|*.dat"
            dialog.InitialDirectory = Application.StartupPath
            dialog.Title = GetLangString(547)
            iFlag = dialog.ShowDialog()

            ' ShowDialog returns DialogResult, where 1 is OK; cancelling leaves the path and the
            ' change flag untouched.
            If iFlag = 1 Then
                ' The full path goes into lblFilePath, which SaveFeedbanks writes back as the feed
                ' list.
                sPath = IO.Path.GetFullPath(dialog.FileName)
                dialog.Dispose()
                lblFilePath.Text = sPath
                ChangesMade(True)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            dialog.Dispose()
        End Try
    End Sub

    Private Sub btnSelectSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectSetup.Click
        SelectFeedListFile()
    End Sub

    Private Function SaveFeedbanks() As Boolean

        Dim bStatus As Boolean = False
        Dim dateofEdit As Date
        Dim dNewdate As Date
        Dim startdate As Date
        Dim inoOfdays As Integer = 0
        Dim iSelectedInd As Integer
        Try

            iSelectedInd = cmbFeedbankName.SelectedIndex

            mocFeedbank.IsFeedbankCompanySpecific(iSelectedInd) = chkCompanySpc.Checked

            mocFeedbank.IsFeedbankReadOnly(iSelectedInd) = chkReadOnly.Checked

            mocFeedbank.FeedListAssociatedWithFeedbank(iSelectedInd) = lblFilePath.Text

            startdate = moGlobalGen.cDate1(lblCreateDate.Text)
            inoOfdays = moGlobalGen.CInt1(numOfDays.Value)


            ' With an expiry, the date is creation date plus days, e.g. 3/1 plus 30 gives 3/31;
            ' otherwise the sentinel is stored.
            If Not chkIsNotExpire.Checked Then
                dNewdate = CalCulateValidDate(startdate, inoOfdays)
                ' Going through the long date string drops any time of day before the value is
                ' stored.
                dateofEdit = CStr(dNewdate.ToLongDateString)
            Else
                dateofEdit = CDate(msConst_DefaultDate)
            End If

            mocFeedbank.FeedbankExpirationDate(iSelectedInd) = CStr(dateofEdit.ToLongDateString)


            If mocFeedbank.SaveFeedbanks() Then
                ChangesMade(False)
                bStatus = True
            Else
                ' On failure the cFeedbank message is kept in msErrorMsg for the caller to
                ' display.
                msErrorMsg = mocFeedbank.ErrorMessage
                bStatus = False
            End If

        Catch ex As Exception
            ' An exception replaces the message with a general language string.
            msErrorMsg = GetLangString(128)
            moexception.HandleException(ex)
        Finally
            SaveFeedbanks = bStatus
        End Try
    End Function

    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try

            ' A successful SaveFeedbanks has already called ChangesMade(False); a failed
            ' validation or save shows msErrorMsg.
            If ValidateControls() Then
                If SaveFeedbanks() Then
                    mbHasChanges = False
                Else
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Function CalCulateValidDate(ByVal dtStart As Date, ByVal iNoofDays As Integer) As Date
        Dim dtResult As Date
        Try
            ' If AddDays throws, the handled exception leaves the default Date as the result.
            dtResult = dtStart.AddDays(iNoofDays)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            CalCulateValidDate = dtResult
        End Try
    End Function


    Private Sub numOfDays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numOfDays.ValueChanged
        Dim dt As Date
        Dim ind As Integer
        Try
            ' The change is marked and Valid To recomputed only when validation passes, e.g.
            ' created 3/1 with 10 shows 3/11. A value of 0 with an expiry leaves both unchanged.
            If ValidateControls() = True Then
                ChangesMade(True)
                dt = moGlobalGen.cDate1(lblCreateDate.Text)
                ind = moGlobalGen.CInt1(numOfDays.Value)
                lblValidTo.Text = CalCulateValidDate(dt, ind)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Function ValidateControls() As Boolean
        '----------------------------------------------------------------------------------------'
        'Name           : ValidateControls
        'Comments       :  This function validate values entered by User. This function returns 
        '                 boolean value as True or False.
        '----------------------------------------------------------------------------------------'

        Dim bStatus As Boolean = False
        Try
            ' The only rule is that an expiring feedbank needs a nonzero day count; on failure
            ' msErrorMsg is set and focus moves to numOfDays.
            If chkIsNotExpire.Checked = False Then
                If moGlobalGen.CInt1(numOfDays.Value) = 0 Then
                    bStatus = False
                    msErrorMsg = GetLangString(129)
                    numOfDays.Select()
                    numOfDays.Focus()
                Else
                    bStatus = True
                End If
            Else
                bStatus = True
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ValidateControls = bStatus
        End Try
    End Function

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            Me.Text = GetLangString(1028)
            grpFeedbankSettings.Text = GetLangString(223)
            chkCompanySpc.Text = GetLangString(1029)
            chkReadOnly.Text = GetLangString(1030)
            lblValidDays.Text = GetLangString(1031)
            lblValid.Text = GetLangString(1032)
            lblNoExpDate.Text = GetLangString(1033)
            lblLstEdit.Text = GetLangString(1034)
            lblCreatedDate.Text = GetLangString(1035)
            lblFeedbankName.Text = GetLangString(1036)
            ' String 547 is also used as the title of the feed list file dialog.
            lblSelectFile.Text = GetLangString(547)
            grpFeedSettings.Text = GetLangString(1037)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
