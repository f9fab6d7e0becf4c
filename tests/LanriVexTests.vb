Imports System.IO
Imports Xunit
Imports LanriVex

' LanriVex's own classes on cInit.Database, an Access file kept by the Jet OLE DB stand-in.
Public Class LanriVexTests
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "lv" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
        cInit.Database.MDBPath = Path.Combine(msDir, "master.mdb")
        File.WriteAllBytes(cInit.Database.MDBPath, {})
        Exec("CREATE TABLE ProgramSettings (SettingID INTEGER PRIMARY KEY, SettingKey TEXT(50), SettingValue TEXT(255))")
        Exec("INSERT INTO ProgramSettings VALUES (1, 'Unit', '1')", "INSERT INTO ProgramSettings VALUES (2, 'Currency', '$')",
             "INSERT INTO ProgramSettings VALUES (3, 'PathName', '')", "INSERT INTO ProgramSettings VALUES (4, 'LabWorkedWith', 'Other')")
        Exec("CREATE TABLE Users (UserID TEXT(50) PRIMARY KEY, UserPassword TEXT(255), UserType TEXT(1), Permissions MEMO)",
             "INSERT INTO Users VALUES ('ann', '', 'A', '')")
    End Sub

    Private Sub Exec(ParamArray asSql() As String)
        Assert.True(cInit.Database.OpenConnection(), cInit.Database.ErrorMsg)
        For Each sSql As String In asSql
            cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSql)
            Assert.True(cInit.Database.ErrorMsg = "", cInit.Database.ErrorMsg & " " & sSql)
        Next
        cInit.Database.CloseConnection()
    End Sub

    ' Imported prices go to per 1000 kg in metric, per 2000 lb in English units.
    <Fact>
    Public Sub ConvertPrice_FollowsPricingUnitAndProgramUnit()
        Assert.True(cProgramSettings.GetProgramSettings())
        Assert.Equal(1000.0F, mGlobal.ConvertPrice(1, mGlobal.PricingUnit.Unit_PerKg))
        Assert.Equal(10.0F, mGlobal.ConvertPrice(1, mGlobal.PricingUnit.Unit_Per100Kg))
        Assert.Equal(2204.1, mGlobal.ConvertPrice(1, mGlobal.PricingUnit.Unit_PerLb), 1)
        cProgramSettings.CurrentUnit = mGlobal.Units.English_Label
        Assert.Equal(20.0F, mGlobal.ConvertPrice(1, mGlobal.PricingUnit.Unit_Per100Lb))
        Assert.Equal(3.0F, mGlobal.ConvertPrice(3, mGlobal.PricingUnit.Unit_PerTon))
        Assert.Equal(907.4, mGlobal.ConvertPrice(1, mGlobal.PricingUnit.Unit_PerKg), 1)
        Assert.Equal(0.0F, mGlobal.ConvertPrice(0, mGlobal.PricingUnit.Unit_PerTonne))
    End Sub

    <Fact>
    Public Sub UserSecurity_SavedAndReadBack_UnknownUserRefused()
        Dim oSecurity As New cUserSecurity(100) With {.UserId = "ann"}
        oSecurity.UserPermissions(1) = 4
        oSecurity.UserPermissions(100) = 2
        Assert.True(oSecurity.SaveUserSecurity(), oSecurity.ErrorMsg)
        Dim oRead As New cUserSecurity(100) With {.UserId = "ann"}
        Assert.True(oRead.GetUserSecurity())
        Assert.Equal(4, oRead.UserPermissions(1))
        Assert.Equal(2, oRead.UserPermissions(100))
        Assert.False(oRead.CheckUserIdExists("bob"))
        oRead.UserId = "bob"
        Assert.False(oRead.GetUserSecurity())
    End Sub

    <Fact>
    Public Sub GetInQueryString_QuotesEachValue()
        Dim oTable As New DataTable
        oTable.Columns.Add("Name")
        oTable.Rows.Add("Corn")
        oTable.Rows.Add("O'Hara")
        Assert.Equal("'Corn','O''Hara'", mGlobal.GetInQueryString(oTable, "Name"))
    End Sub
End Class
