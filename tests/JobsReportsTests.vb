Imports System.IO
Imports Xunit
Imports LanriVex

' Reports, log, database settings, colours and language, and backup, each through its form
' on JobSetup's start-up.
Public Class JobsReportsTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty temp folder;
    ''' Export writes Report.pdf there, and the database-settings test also uses that folder for its
    ''' master copies.
    ''' </summary>
    Private ReadOnly msFile As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName, "Report.pdf")

    ' Answered, then the forms it answered disposed: Mono's finalizer of an undisposed dialog can crash the run's exit.
    Private Shared Function Answer(ByVal oAction As Action, Optional ByVal oAnswer As Action(Of Form) = Nothing) As List(Of String)
        ' Collects every form that Answered hands over, even when no oAnswer is given, so that
        ' each one can be disposed afterwards.
        Dim aoForms As New List(Of Form)
        ' Returns the list Answered builds, so callers can still count or check the forms that
        ' opened.
        Answer = Answered(oAction, Sub(f)
                                       aoForms.Add(f)
                                       If oAnswer IsNot Nothing Then oAnswer(f)
                                   End Sub)
        ' Disposal waits until oAction has returned and every answered form is done with.
        aoForms.ForEach(Sub(f) f.Dispose())
    End Function

    ' Saves the report preview's document as its save button does (the stand-in writes text), then closes it.
    Private Sub Export(ByVal oForm As Form)
        ' Field's result is used late-bound here; Export writes the preview's document to msFile,
        ' which the tests then read back with File.ReadAllText.
        Field(oForm, "C1PrintPreview").Document.Export(msFile)
        oForm.Close()
    End Sub

    ' The session's log row is archived on the user's OK, then the archive is cleared.
    <Fact>
    Public Sub UserLog_ArchivedAndCleared()
        ' StartJobs is called in each test rather than in a constructor, because
        ' Master_BackedUpAndUpgraded needs the master path it returns.
        StartJobs()
        ' Writes the session's log row, which is the row the archive step moves.
        Assert.True(cInit.UserLog.SaveToLog())
        Dim oArchive As New TalriLio.frmLogHandling, oClear As New TalriLio.frmClearLog, oLog As New cUserLog
        oArchive.Show()
        ' Archiving raises two forms, and each is answered OK; the count checks that both
        ' appeared.
        Assert.Equal(2, Answer(Sub() Invoke(oArchive, "btnAccept_Click"), Sub(f) Reply(f, DialogResult.OK)).Count)
        ' Each Get call refills NoOfLogDetails, so with AndAlso each count is read right after its
        ' own Get: 0 rows left in the live log and 1 in the archive.
        Assert.True(oLog.GetLogDetails() AndAlso oLog.NoOfLogDetails = 0 AndAlso oLog.GetArchiveLogDetails() AndAlso oLog.NoOfLogDetails = 1)
        oClear.Show()
        ' No answer is passed, so the single form is only collected and then disposed.
        Assert.Single(Answer(Sub() Invoke(oClear, "btnAccept_Click")))
        Assert.True(oLog.GetArchiveLogDetails() AndAlso oLog.NoOfLogDetails = 0)
        oArchive.Dispose()
        oClear.Dispose()
    End Sub

    ' The user log report is shown and saved from its preview as PDF (the stand-in writes text), with the
    ' company's name as header and the date as footer chosen in Report Settings.
    <Fact>
    Public Sub UserLogReport_Exported()
        StartJobs()
        Assert.True(cInit.UserLog.SaveToLog())
        Dim oForm As New TalriLio.frmUserLogReport, oSettings As New TalriLio.frmReportSettings
        oSettings.Show()
        ' Index 0 gives the company name as header and index 2 gives the date as footer, which the
        ' text checks below expect.
        Field(oSettings, "cboHeaderSettings").SelectedIndex = 0
        Field(oSettings, "cboFooterSettings").SelectedIndex = 2
        ' Saved before the report is shown, so the report reads these settings.
        Invoke(oSettings, "btnSave_Click")
        oSettings.Dispose()
        oForm.Show()
        ' Export answers the preview: it saves and closes it; Single checks that the preview was
        ' the only form.
        Assert.Single(Answer(Sub() Invoke(oForm, "mnuShowReport_Click"), AddressOf Export))
        Assert.Contains("tester", File.ReadAllText(msFile))
        Assert.Contains("Test company", File.ReadAllText(msFile))
        Assert.Contains(FormatDateTime(Now, DateFormat.ShortDate), File.ReadAllText(msFile))
        oForm.Dispose()
    End Sub

    ' The master is backed up at login; an older master is upgraded by DBModifyNet's script on the user's Yes.
    <Fact>
    Public Sub Master_BackedUpAndUpgraded()
        ' sDir is a fresh folder; BackupMaster makes a Backup subfolder in it.
        Dim sMaster As String = StartJobs(), sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' Invoke with Nothing as target calls a shared method by name.
        Invoke(Nothing, "BackupMaster", sDir)
        ' Single requires exactly one backup file, named after the master and followed by "(".
        Assert.StartsWith(Path.GetFileNameWithoutExtension(sMaster) & "(", Path.GetFileName(Directory.GetFiles(Path.Combine(sDir, "Backup")).Single))
        ' Passed as an array so ValidateDatabase can write back into it; aArgs(1) then holds its
        ' message for the assert.
        Dim oDb As PriroZo.cDatabase = cInit.Database, aArgs() As Object = {oDb, "", False}
        Assert.True(oDb.OpenConnection())
        ' Lowering the stored version to 3.0 makes ValidateDatabase treat the master as older and
        ' offer the upgrade.
        oDb.ExecuteQuery(PriroZo.CommandType.ExecuteNonQuery, "UPDATE DBInfo SET DBValue = '3.0' WHERE DBKey = 'DBVersion'")
        oDb.CloseConnection()
        ' frmModifyDatabase is accepted through its button; any other prompt is answered Yes.
        Dim asForms As List(Of String) = Answer(Sub() Assert.True(CBool(Invoke(Nothing, "ValidateDatabase", aArgs)), CStr(aArgs(1))),
                                                  Sub(f) If f.GetType().Name = "frmModifyDatabase" Then CType(Field(f, "btnAccept"), Button).PerformClick() Else Reply(f, DialogResult.Yes))
        Assert.Contains("frmModifyDatabase[]", asForms)
        Assert.True(oDb.OpenConnection())
        ' After the script runs, the version reads 3.1.
        Assert.Equal("3.1", oDb.ExecuteQuery(PriroZo.CommandType.ExecuteScalar, "SELECT DBValue FROM DBInfo WHERE DBKey = 'DBVersion'"))
        oDb.CloseConnection()
    End Sub

    ' Another Access master is chosen in the file dialog, then a new one is made from the template.
    <Fact>
    Public Sub DatabaseSettings_OtherMasterChosenAndNewMade()
        StartJobs()
        ' aArgs holds the config key and a slot that GetKeyValueFromConfig fills with its value.
        Dim sDir As String = Path.GetDirectoryName(msFile), sOther As String = Path.Combine(sDir, "B.jalnenex_mfb"), aArgs() As Object = {"DatabasePath", ""}
        ' A and B are copies of the current master, so either one can be opened as a valid master.
        File.Copy(cInit.Database.MDBPath, Path.Combine(sDir, "A.jalnenex_mfb"))
        File.Copy(cInit.Database.MDBPath, sOther)
        Invoke(Nothing, "SaveKeyToConfig", "DatabasePath", Path.Combine(sDir, "A.jalnenex_mfb")) ' the dialog opens in its folder
        Dim oForm As New TalriLio.frmDatabaseSettings
        oForm.Show()
        ' The open-file dialog is answered OK with B's path through its "Open" button.
        Answer(Sub() Invoke(oForm, "btnOpenDatabase_Click"), Sub(f) Reply(f, DialogResult.OK, sOther, "Open"))
        Assert.Empty(Answer(Sub() Invoke(oForm, "btnAccept_Click")))
        Invoke(Nothing, "GetKeyValueFromConfig", aArgs)
        Assert.Equal(sOther, aArgs(1))
        ' Switches the form to making a new master named New in sDir.
        Field(oForm, "optInitializeDatabase").Checked = True
        Field(oForm, "lblInitDbPath").Text = sDir
        Field(oForm, "txtDbName").Text = "New"
        Assert.Empty(Answer(Sub() Invoke(oForm, "btnAccept_Click")))
        Invoke(Nothing, "GetKeyValueFromConfig", aArgs)
        ' Backslashes are turned into slashes before comparing with the Path.Combine result.
        Assert.Equal(Path.Combine(sDir, "New.jalnenex_mfb"), CStr(aArgs(1)).Replace("\", "/"))
        Assert.True(File.Exists(CStr(aArgs(1))))
        oForm.Dispose()
    End Sub

    ' A colour changed in the colour editor is saved and read back.
    <Fact>
    Public Sub Colours_ChangedAndSaved()
        StartJobs()
        ' Kept so the colour can be restored at the end, because the saved settings outlive this
        ' test.
        Dim iOld As Integer = PriroZo.cColorSetting.OddColor.ToArgb
        ' Call lets the method run on a new instance without a variable.
        Answer(Sub() Call New PriroZo.cColorSetting().ShowColorEditor(), Sub(f)
                                                                              ' Row 0's colour cell is the one read back as
                                                                              ' OddColor below.
                                                                              Field(f, "grdColorSettings").Rows(0).Cells(2).Style.BackColor = Color.Red
                                                                              Invoke(f, "btnAccept_Click")
                                                                          End Sub)
        ' Reloads from storage, so the check covers the saved value and not only the in-memory
        ' one.
        Assert.True(PriroZo.cColorSetting.GetColorSettings())
        Assert.Equal(Color.Red.ToArgb, PriroZo.cColorSetting.OddColor.ToArgb)
        ' Slot 1 is set back to the old value and saved, leaving OddColor as it was before the
        ' test.
        PriroZo.cColorSetting.SetColors(1) = iOld
        PriroZo.cColorSetting.SaveColorSettings()
    End Sub

    ' French is set up in language setup, then chosen in language selection (its files copied from English).
    <Fact>
    Public Sub Language_SetUpAndChosen()
        StartJobs()
        Dim sDir As String = Path.Combine(Application.StartupPath, "LanguageFile"), oLang As Type = GetType(TalriLio.cLangInitialize)
        ' French files are copied from the English ones with overwrite on, so a second run does
        ' not fail on existing files.
        For Each sFile As String In Directory.GetFiles(sDir, "*ENG.LANG")
            File.Copy(sFile, sFile.Replace("ENG.LANG", "FRE.LANG"), True)
        Next
        ' Run calls a shared cLangInitialize method with False and answers its form by setting the
        ' combo's text and accepting; in setup, mnuAdd is clicked first so the language is added
        ' as new.
        Dim Run As Action(Of String, String, String) = Sub(sMethod, sCombo, sLanguage) Answer(Sub() oLang.GetMethod(sMethod, AnyMember).Invoke(Nothing, {False}), Sub(f)
                If sCombo = "cboLangID" Then CType(Field(f, "mnuAdd"), ToolStripItem).PerformClick()
                Field(f, sCombo).Text = sLanguage
                CType(Field(f, "mnuAccept"), ToolStripItem).PerformClick()
            End Sub)
        Run("LanguageSetup", "cboLangID", "French")
        Try
            Run("LanguageSelection", "cboLanguage", "French")
            Assert.Equal("FRE", TalriLio.cLangInitialize.LanguageId)
        Finally
            Run("LanguageSelection", "cboLanguage", "English")
        End Try
        Assert.Equal("ENG", TalriLio.cLangInitialize.LanguageId)
    End Sub

    ' In report maintenance (main menu) the feedbank report's template is looked up, copied, retitled and
    ' saved as the default (on a copy of the report database).
    <Fact>
    Public Sub ReportTemplate_EditedInMaintenance()
        StartJobs()
        ' The report database is copied so edits leave the shipped one unchanged; its path is kept
        ' for restoring it.
        Dim sDb As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mdb"), sShipped As String = ElsaNix.cReport.Database.MDBPath
        File.Copy(sShipped, sDb)
        ' The connection is closed before the path changes, so the next use opens the copy.
        ElsaNix.cReport.Database.CloseConnection()
        ElsaNix.cReport.Database.MDBPath = sDb
        Try
            Using oMain As New TalriLio.frmMainScreen
                Answer(Sub() oMain.GetType().GetMethod("ShowReportMaintenance", AnyMember).Invoke(oMain, Nothing), Sub(f)
                    ' Several forms open in turn, so each is told apart by its type name.
                    Select Case f.GetType().Name
                        Case "frmReportSetup"
                            Field(f, "btnRptLookup").PerformClick()
                            Field(f, "btnCopyReport").PerformClick()
                            Field(f, "cmbSections").SelectedIndex = 1
                            Field(f, "txtTitle").Text = "Edited title"
                            Field(f, "chkSetDefault").Checked = True
                            Invoke(f, "btnSave_Click")
                        Case "frmReportNameLookUp"
                            ' Ticks the first report in the lookup.
                            Field(f, "grdReports").Item(0, 0).Value = True
                            Invoke(f, "btnAccept_Click")
                        ' A plain Form is the name prompt; "Mine" becomes the ReportName checked
                        ' below.
                        Case "Form"
                            Reply(f, DialogResult.OK, "Mine")
                    End Select
                End Sub)
            End Using
            Dim oReport As New ElsaNix.cReport With {.ApplicationName = "JALNENEX", .ReportType = "UserFeedbankRpt"}
            Assert.True(oReport.ReadReport(), oReport.ErrorMessage)
            ' Name and header text are joined so one assert checks both.
            Assert.Equal("Mine:Edited title", oReport.ReportName & ":" & oReport.ReportHeader.Text)
        Finally
            ElsaNix.cReport.Database.CloseConnection()
            ElsaNix.cReport.Database.MDBPath = sShipped
        End Try
    End Sub

    ' A saved composite picked in the lookup, its analysis report saved from the preview as PDF.
    <Fact>
    Public Sub CompositeAnalysisReport_Exported()
        StartJobs()
        ' i and j receive the indexes that the Add methods set.
        Dim oMill As New cMill, oFeeds As New cFeed_Master, oComp As New cComposite_Master, i, j As Integer
        Assert.True(oMill.AddMill(i, "M1") AndAlso oMill.SaveMills())
        oFeeds.AddFeed(i, "Corn", "Corn1", "M1")
        oFeeds.FeedType(i) = "Energy"
        oFeeds.FeedChemicalComponent(i).General_DM = 80
        oFeeds.IsFeedEdited(i) = True
        ' With AndAlso, each later add runs only if the steps before it succeeded.
        Assert.True(oFeeds.SaveFeedDetails() AndAlso oComp.AddComposite(i, "Mix", "M1", "C1") AndAlso oComp.AddFeedInComposite(i, j, "Corn", "M1", "Corn1"))
        oComp.FeedAmount_AsFed(i, j) = 1000
        ' With one feed, it makes up 100 percent on both the DM and the as-fed basis.
        oComp.FeedDetails(i).FeedPercentageValue_DM(j) = 100
        oComp.FeedDetails(i).FeedPercentageValue_AsFed(j) = 100
        Assert.True(oComp.SaveComposites(), oComp.ErrorMessage)
        Dim oForm As New TalriLio.frmCompositeAnalysisRpt
        oForm.Show()
        Field(oForm, "cboMill").SelectedItem = "M1"
        Answer(Sub() Invoke(oForm, "btnSelectComposite_Click"), Sub(f)
                                                                      ' The lookup grid is indexed as (column miSelect,
                                                                      ' row 0), which ticks its first row.
                                                                      Field(f, "grdLookup")(Field(f, "miSelect"), 0).Value = True
                                                                      Invoke(f, "btnAccept_Click")
                                                                  End Sub)
        Answer(Sub() Invoke(oForm, "btnShowReport_Click"), AddressOf Export)
        Assert.Contains("Mix", File.ReadAllText(msFile))
        oForm.Dispose()
    End Sub

    ' A report format made and saved to its .RFT file, then the feedbank report of a user feedbank's feed
    ' saved from the preview as PDF.
    <Fact>
    Public Sub FeedbankReport_FormatSavedAndExported()
        StartJobs()
        ' A unique name keeps the feedbank and its .RFT file from clashing with earlier runs.
        Dim sName As String = "F" & Guid.NewGuid().ToString("N").Substring(0, 8), i As Integer, oBanks As New DataTable
        Assert.True(New cFeedbank().CreateFeedbank(i, sName))
        oBanks.Columns.Add("Feedbank")
        oBanks.Rows.Add(sName)
        Dim oFeeds As New cFeed_UserFeedBank With {.FeedbanksToGetFeeds = oBanks}
        Assert.True(oFeeds.AddFeed(i, "Corn", "Corn1", "M1", cCompany.CompanyId))
        oFeeds.FeedType(i) = "Energy"
        oFeeds.IsFeedEdited(i) = True
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        Dim oForm As New TalriLio.frmFeedbankReport
        oForm.Show()
        ' The new format is named sName through the prompt.
        Answer(Sub() Invoke(oForm, "mnuNew_Click"), Sub(f) Reply(f, DialogResult.OK, sName))
        For i = 0 To 3
            ' Fills ColumnNo 1 to 4 on the first four component rows.
            Field(oForm, "grdComponentdetails").Rows(i).Cells("ColumnNo").Value = CStr(i + 1)
        Next
        Assert.Empty(Answer(Sub() Invoke(oForm, "mnuSaveReport_Click")))
        ' The format file is written in the application's startup folder.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, sName & ".RFT")))
        Field(oForm, "grdFeedTypes").Rows(0).Cells("Include").Value = True
        Dim oBankList As CheckedListBox = Field(oForm, "chklstFeedbanks")
        ' The feedbank is both checked and selected.
        oBankList.SetItemChecked(oBankList.Items.IndexOf(sName), True)
        oBankList.SelectedItem = sName
        Answer(Sub() Invoke(oForm, "btnPreview_Click"), AddressOf Export)
        Assert.Contains("Corn", File.ReadAllText(msFile))
        oForm.Dispose()
    End Sub

    ' cUserLog: a session logged in at 23:30 on the chosen end date lies in the range and is archived.
    <Fact>
    Public Sub UserLog_LateSessionOnEndDateArchived()
        StartJobs()
        Assert.True(cInit.UserLog.SaveToLog())
        Assert.True(cInit.Database.OpenConnection())
        ' Uses an Access date literal to set every log row's login time to 23:30 yesterday.
        cInit.Database.ExecuteQuery(PriroZo.CommandType.ExecuteNonQuery, "UPDATE UserLog SET user_login_time = #" & Format(Today.AddDays(-1), "MM/dd/yyyy") & " 23:30:00#")
        cInit.Database.CloseConnection()
        Dim oArchive As New TalriLio.frmLogHandling, oLog As New cUserLog
        oArchive.Show()
        Field(oArchive, "chkToDate").Checked = True
        ' With the end date set to yesterday, the 23:30 session lies in the range only if the
        ' whole end day counts; the archive count of 1 below checks this.
        Field(oArchive, "dtpToDate").Value = Today.AddDays(-1)
        Assert.Equal(2, Answer(Sub() Invoke(oArchive, "btnAccept_Click"), Sub(f) Reply(f, DialogResult.OK)).Count)
        Assert.True(oLog.GetLogDetails() AndAlso oLog.NoOfLogDetails = 0 AndAlso oLog.GetArchiveLogDetails() AndAlso oLog.NoOfLogDetails = 1)
        oArchive.Dispose()
    End Sub
End Class
