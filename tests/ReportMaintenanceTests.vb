Imports System.IO
Imports Xunit
Imports PriroZo

' Report maintenance in each report library, on a copy of the shipped report database: a user's template
' (copied from the feedbank report) picked by Lookup, its title, paper, a margin and a section's title changed through
' the form's controls, saved, the form closed, and the changes read back from the database file.
Public Class ReportMaintenanceTests
    Private ReadOnly msDb As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rm" & Guid.NewGuid().ToString("N"))).FullName, "Report.mdb")

    ' The answers to maintenance's forms; sMargin is the left margin of the first Save, then 1.
    Private Shared Function Edit(ByVal sMargin As String) As Action(Of Form)
        Return Sub(f)
                   Select Case f.GetType().Name
                       Case "frmReportSetup"
                           Field(f, "btnRptLookup").PerformClick()
                           Field(f, "txtTitle").Text = "Edited title"
                           Field(f, "cboPaperSize").SelectedIndex = 1
                           Field(f, "txtLeft").Text = sMargin
                           Field(f, "cmbSections").SelectedIndex = 1
                           Field(f, "txtSectionTitle").Text = "Edited section"
                           Field(f, "btnSave").PerformClick()
                           Field(f, "txtLeft").Text = "1"
                           Field(f, "btnSave").PerformClick()
                           Field(f, "btnCancel").PerformClick()
                       Case "frmReportNameLookUp"
                           Dim oGrid As DataGridView = Field(f, "grdReports")
                           oGrid(0, oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "Mine").Index).Value = True
                           Invoke(f, "btnAccept_Click")
                   End Select
               End Sub
    End Function

    ' Runs sSql on the database file; returns the first row's values parted by |.
    Private Function Run(ByVal sSql As String) As String
        Dim oDb As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = msDb}
        Assert.True(oDb.OpenConnection(), oDb.ErrorMsg)
        Dim oRows As DataRowCollection = oDb.GetDataTableUsingDataReader(sSql, "t").Rows
        Run = If(oRows.Count = 0, "", String.Join("|", oRows(0).ItemArray))
        oDb.CloseConnection()
    End Function

    ' The saved title, paper, left margin and second section's title of template Mine.
    Private Const msSaved As String = "SELECT Title, PaperSize, MarginLeft, TitleText FROM (tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId = tblGeneral.ReportId) " &
        "INNER JOIN tblSections ON tblSections.ReportId = tblReportName.ReportId WHERE ReportName = 'Mine' AND SequenceNo = 2"

    ' Main menu's Manage Reports (ElsaNix); a left margin over 5 is refused with the form's message first.
    <Fact>
    Public Sub ElsaNix_PickedTemplateSavedAndClosed()
        StartJobs()
        File.Copy(ElsaNix.cReport.Database.MDBPath, msDb)
        ElsaNix.cReport.Database.CloseConnection()
        ElsaNix.cReport.Database.MDBPath = msDb
        Dim oCopy As New ElsaNix.cReport With {.ApplicationName = "JALNENEX", .ReportType = "UserFeedbankRpt"}
        Assert.True(ElsaNix.cReport.Database.OpenConnection() AndAlso oCopy.CopyReport("UserFeedbankRpt", "Mine"), oCopy.ErrorMessage)
        ElsaNix.cReport.Database.CloseConnection()
        Dim asForms As List(Of String)
        Using oMain As New TalriLio.frmMainScreen
            asForms = Answered(Sub() oMain.GetType().GetMethod("ShowReportMaintenance", AnyMember).Invoke(oMain, Nothing), Edit("6"))
        End Using
        Assert.Equal({"frmReportSetup[]", "frmReportNameLookUp[]", "MessageBoxForm[Left must not exceed 5]"}, asForms)
        Assert.Equal("Edited title|A4|1|Edited section", Run(msSaved))
    End Sub

    ' README's example (MivoNor), on a copy of the shipped database; this library keeps no paper size.
    <Fact>
    Public Sub MivoNor_PickedTemplateSavedAndClosed()
        File.Copy(Path.Combine(Application.StartupPath, "Database", "JALNENEXReportSetup.mdb"), msDb)
        MivoNor.cReport.Database.CloseConnection()
        MivoNor.cReport.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
        MivoNor.cReport.Database.MDBPath = msDb
        Dim oReport As New MivoNor.cReport With {.ApplicationName = "JALNENEX", .ReportType = "UserFeedbankRpt"}
        Assert.True(MivoNor.cReport.Database.OpenConnection() AndAlso oReport.CopyReport("UserFeedbankRpt", "Mine"), oReport.ErrorMessage)
        MivoNor.cReport.Database.CloseConnection()
        Assert.Equal({"frmReportSetup[]", "frmReportNameLookUp[]"}, Answered(Sub() Assert.True(oReport.ShowMaintenance(), oReport.ErrorMessage), Edit("1")))
        Assert.Equal("Edited title||1|Edited section", Run(msSaved))
    End Sub

    ' Start-up's check of the report database (CheckSSIReportData) on one without DBInfo: the table its transaction
    ' makes is committed before the upgrade's own connections write the version into it.
    <Fact>
    Public Sub DBCheck_UpgradesDatabaseWithoutDBInfo()
        File.Copy(Path.Combine(Application.StartupPath, "Database", "JALNENEXReportSetup.mdb"), msDb)
        Run("DROP TABLE DBInfo")
        Assert.False(New ElsaNix.cDBCheck With {.ClientDatabasePath = msDb, .MasterDatabasePath = msDb}.ValidReportDataVersion("1.0"))
        Assert.Equal("9.0", Run("SELECT DBValue FROM DBInfo WHERE DBKey = 'DBVersion'"))
    End Sub

    ' A new report's section sequence number (ElsaNix) left with text that is no number is refused with
    ' the form's message; a number is taken.
    <Fact>
    Public Sub ElsaNix_SequenceNumberOfNewReportChecked()
        StartJobs()
        File.Copy(ElsaNix.cReport.Database.MDBPath, msDb)
        ElsaNix.cReport.Database.CloseConnection()
        ElsaNix.cReport.Database.MDBPath = msDb
        Dim oReport As New ElsaNix.cReport With {.ApplicationName = "JALNENEX", .ReportType = "UserFeedbankRpt", .NewReport = True}
        Dim abCancel As New List(Of Boolean), oSeqNo As Object = Nothing
        Dim asForms As List(Of String) = Answered(Sub() Assert.True(oReport.ShowMaintenance(), oReport.ErrorMessage), Sub(f)
            If f.GetType().Name <> "frmReportSetup" Then Return
            Field(f, "txtReportType").Text = "T"
            Field(f, "txtRpt").Text = "Mine"
            Field(f, "tabReportSetting").SelectedTab = Field(f, "tabDetail")
            For Each sText As String In {"x", "2"}
                Field(f, "txtSequenceNo").Text = sText
                Dim oArgs As New System.ComponentModel.CancelEventArgs
                Invoke(f, "txtSequenceNo_Validating", f, oArgs)
                abCancel.Add(oArgs.Cancel)
            Next
            oSeqNo = Field(f, "mnSeqNo")
            f.GetType().GetMethod("SetChangesToFalse", AnyMember).Invoke(f, Nothing)
        End Sub)
        Assert.Equal({"frmReportSetup[]", "MessageBoxForm[Please enter the sequence number of the section.]"}, asForms)
        Assert.Equal({True, False}, abCancel)
        Assert.Equal(2.0F, CSng(oSeqNo))
    End Sub
End Class
