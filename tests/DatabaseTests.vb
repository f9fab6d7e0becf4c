Imports System.IO
Imports System.Reflection
Imports Xunit
Imports PriroZo

' The shipped databases, built into Database\ from their .DAT scripts and seeds (003_TalriLio/src/Database).
Public Class DatabaseTests
    Private Shared ReadOnly msDir As String = Path.GetDirectoryName(GetType(DatabaseTests).Assembly.Location)
    Private Shared ReadOnly msDbDir As String = Path.Combine(msDir, "Database")
    Private Shared ReadOnly msLangDir As String = Path.Combine(msDir, "LanguageFile")

    ' The runner's folder is the StartupPath here, so the parts are pointed at the built language files.
    Shared Sub New()
        PriroZo.cLangInitialize.LanguageFilePath = msLangDir
        LanriVex.cLangInitialize.ProgramID = "AMTSDLL"
        LanriVex.cLangInitialize.LanguageId = "ENG"
        LanriVex.cLangInitialize.LanguageFilePath = msLangDir
        GetType(DBModifyNet.cModifyDatabase).Assembly.GetType("DBModifyNet.cLangInitialize").GetProperty("LanguageFilePath").SetValue(Nothing, msLangDir)
    End Sub

    Private Shared Function Open(ByVal sFile As String) As cDatabase
        Dim oDatabase As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = sFile, .DatabaseName = Path.GetFileName(sFile)}
        Assert.True(oDatabase.OpenConnection(), oDatabase.ErrorMsg)
        oDatabase.CloseConnection()
        Return oDatabase
    End Function

    ' The program's own check: True when the database is older than the version it expects.
    Private Shared Function IsOutdated(ByVal oDatabase As cDatabase, ByVal bUser As Boolean, ByVal nVersion As Single) As Boolean
        Dim oCheck As New LanriVex.cCheckDBVersion With {.DatabaseToValidate = oDatabase, .ValidateForUserFeedbank = bUser}
        IsOutdated = oCheck.ValidateDBVersion("")
        Assert.Equal(nVersion, oCheck.CurrentDBVersion)
    End Function

    <Theory>
    <InlineData("Master Feedbank_SampleData.jalnenex_mfb", False, 3.1F)>
    <InlineData("Master Feedbank_StartupData.jalnenex_mfb", False, 3.1F)>
    <InlineData("SAMPLE Feedbank.jalnenex_feedbank", True, 2.6F)>
    Public Sub ShippedDatabase_OpensAndIsCurrent(ByVal sFile As String, ByVal bUser As Boolean, ByVal nVersion As Single)
        Assert.False(IsOutdated(Open(Path.Combine(msDbDir, sFile)), bUser, nVersion))
    End Sub

    ' ShowDBModify's script brings an empty database, which the check finds outdated, to the current version.
    <Fact>
    Public Sub ModifyScript_BringsEmptyDatabaseToCurrentVersion()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jalnenex_mfb")
        File.WriteAllBytes(sFile, {})
        Dim oDatabase As cDatabase = Open(sFile)
        Assert.True(IsOutdated(oDatabase, False, 0))
        DBModifyNet.cModifyDatabase.DatabaseType = DBModifyNet.mGlobal.EnumDatabaseType.Access
        Dim oModDB As New DBModifyNet.cModifyDatabase With {.DatabaseFilePath = sFile, .DatFilePath = Path.Combine(msDbDir, "AMTSMODIFY.DAT"), .LogFileName = Path.GetFileName(sFile) & ".Log"}
        Assert.True(oModDB.StartDBModification(False), oModDB.ErrMessage)
        Assert.False(IsOutdated(oDatabase, False, 3.1F))
        File.Delete(Path.Combine(Application.StartupPath, oModDB.LogFileName))
    End Sub

    ' The report-setup databases pass the report library's check as CheckSSIReportData runs it:
    ' report data 1.0 in both, at the schema version cDBCheck expects.
    <Fact>
    Public Sub ReportSetupDatabases_PassDBCheck()
        For Each sFile As String In {"JALNENEXReportSetup.mdb", "JALNENEXReportSetup_Master.mdb"}
            Dim oCheck As New ElsaNix.cDBCheck With {.ClientDatabasePath = Path.Combine(msDbDir, "JALNENEXReportSetup.mdb"), .MasterDatabasePath = Path.Combine(msDbDir, sFile)}
            Dim sVersion As String = "", sDBVersion As String = ""
            Assert.True(oCheck.GetMasterRptDataVersion(sVersion, sDBVersion))
            Assert.Equal({"1.0", oCheck.CurrentDBVersion}, {sVersion, sDBVersion})
            Assert.True(oCheck.ValidReportDataVersion("1.0"))
            Assert.False(oCheck.ValidReportDataVersion("1.1"))
        Next
    End Sub

    ' Each report the program prints reads its default template, with the sections its form looks up.
    <Theory>
    <InlineData("UserFeedbankRpt", "ReportHeader PageHeader UserFeedbankDetails ReportFooter")>
    <InlineData("CompAnalysisRpt", "RptHeader ReportHeader CompCode CompMilll CompName FeedDetails NutrientDetails NutDetails RptFooter")>
    <InlineData("ComponentMappingReport", "ReportHeader PageHeader MappingFile MappingDetails ReportFooter")>
    <InlineData("UserLogReport", "ReportHeader PageHeader UserLogDetails ReportFooter")>
    <InlineData("ImportAnalysisRpt", "ReportHeader PageHeader ImpFeed MstFeed AnalysisDetails ReportFooter")>
    Public Sub ReportSetupDatabase_HoldsDefaultTemplate(ByVal sType As String, ByVal sSections As String)
        ElsaNix.cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        ElsaNix.cReport.Database.CloseConnection()
        ElsaNix.cReport.Database.MDBPath = Path.Combine(msDbDir, "JALNENEXReportSetup.mdb")
        Dim oReport As New ElsaNix.cReport With {.ApplicationName = "JALNENEX", .ReportType = sType}
        Assert.True(oReport.ReadReport(), oReport.ErrorMessage)
        Assert.Equal(sSections.Split(" "c), oReport.Sections.Cast(Of ElsaNix.cSection).Select(Function(o) o.Name))
    End Sub

    ' The shipped config names the sample master, found from the program folder (the working folder
    ' here). Sub main's steps on it run in StartupTests.
    <Fact>
    Public Sub ShippedConfig_PointsAtSampleMaster()
        Dim oMap As New Configuration.ExeConfigurationFileMap With {.ExeConfigFilename = Path.Combine(msDir, "OBVEVEX.1.exe.config")}
        Dim sMaster As String = Configuration.ConfigurationManager.OpenMappedExeConfiguration(oMap, Configuration.ConfigurationUserLevel.None).AppSettings.Settings("DatabasePath").Value
        Assert.True(File.Exists(sMaster), sMaster)
    End Sub
End Class
