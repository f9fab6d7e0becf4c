Imports System.IO
Imports System.Reflection
Imports Xunit
Imports LanriVex

' The main program (003_TalriLio) behind its licence check: the check itself with no stored licence, the
' activation's refusal, and Sub main's steps after the check, called as main calls them (its private routines
' through reflection), on copies of the shipped sample database. The company key is vendor-issued: a company
' and a user are added through cCompany and cUser instead.
Public Class StartupTests
    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance
    Private Shared ReadOnly moMain As Type = GetType(TalriLio.mGlobal)

    ' Calls a member of main's module (oOn Nothing) or a form's handler (no arguments: sender and e).
    Private Shared Function Run(ByVal oOn As Object, ByVal sName As String, ParamArray aoArgs() As Object) As Object
        Dim oType As Type = If(oOn Is Nothing, moMain, oOn.GetType())
        Return oType.GetMethod(sName, Flags).Invoke(oOn, If(aoArgs.Length = 0 AndAlso oOn IsNot Nothing, {oOn, EventArgs.Empty}, aoArgs))
    End Function

    Private Shared Function Ctl(ByVal oForm As Form, ByVal sName As String) As Control
        Return CType(oForm.GetType().GetProperty(sName, Flags).GetValue(oForm), Control)
    End Function

    Private Shared Property ExitApplication As Boolean
        Get
            Return CBool(moMain.GetField("gbExitApplication", Flags).GetValue(Nothing))
        End Get
        Set(ByVal value As Boolean)
            moMain.GetField("gbExitApplication", Flags).SetValue(Nothing, value)
        End Set
    End Property

    ' Runs oAction while a timer closes, innermost first, each form it opens (message boxes too), and disposes one that
    ' refuses to close; returns their type names, a message box's with its text.
    Private Shared Function Opened(ByVal oAction As Action) As List(Of String)
        Dim aoBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim asNames As New List(Of String), aoClosed As New HashSet(Of Form)
        Using oTimer As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler oTimer.Tick, Sub()
                                        Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) Not aoBefore.Contains(f) AndAlso f.Visible)
                                        If oForm Is Nothing Then Return
                                        If Not aoClosed.Add(oForm) Then
                                            oForm.BeginInvoke(New Action(AddressOf oForm.Dispose))
                                        Else
                                            asNames.Add(oForm.GetType().Name & If(oForm.GetType().GetField("msgbox_text", Flags)?.GetValue(oForm), ""))
                                            oForm.BeginInvoke(New Action(AddressOf oForm.Close))
                                        End If
                                    End Sub
            oAction()
        End Using
        Return asNames
    End Function

    ' Main's start-up steps after the licence check on a copy of the sample database; with sUser, a company
    ' and that user (password "pw", every permission 4 but Users 1, no access) are added before main reads them.
    Private Shared Sub StartOnCopy(Optional ByVal sUser As String = "")
        Assert.Empty(Opened(Sub() StartSteps(sUser)))
    End Sub

    Private Shared Sub StartSteps(ByVal sUser As String)
        Dim sCopy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jalnenex_mfb")
        Dim aArgs() As Object = {""}
        File.Copy(Path.Combine(Application.StartupPath, "Database", "Master Feedbank_SampleData.jalnenex_mfb"), sCopy)
        Assert.True(CBool(Run(Nothing, "InitMyLanguage")))
        ' False without a message when another test loaded these languages first.
        Run(Nothing, "SetComponentLanguage", aArgs)
        TalriLio.mGlobal.gsMessageBox_Title = TalriLio.mGlobal.GetLangString(TalriLio.mGlobal.GetLangString(35))
        ' The runner's config stands for the exe's here, so the copy is set as SetAccessDatabaseProperties sets it (on a
        ' connection that an earlier test may have left open).
        TalriLio.mGlobal.guUserSelectedDatabase = PriroZo.mCommonGlobals.DataSourceType.Access
        With cInit.Database
            .CloseConnection()
            .DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
            .MDBPath = sCopy
            .DatabasePassword = "<DATABASE_PASSWORD>"
            .DatabaseName = Path.GetFileName(sCopy)
        End With
        For Each sStep As String In {"ValidateConnection", "CheckSSIReportData"}
            Assert.True(CBool(Run(Nothing, sStep, aArgs)), sStep & ": " & CStr(aArgs(0)))
        Next
        UseShippedReportDatabase()
        PriroZo.cColorSetting.GetColorSettings()
        Run(Nothing, "GetTotalBatchWeight")
        TalriLio.mGlobal.CheckNutrientMaxValueDatFile()
        For Each sStep As String In MainSteps.Split(" "c).Skip(2) ' the steps after CheckSSIReportData
            Assert.True(CBool(Run(Nothing, sStep, aArgs)), sStep & ": " & CStr(aArgs(0)))
        Next
        cInit.UserLog = New cUserLog
        cCompany.GetCompanyDetails()
        cProgramSettings.GetProgramSettings()
        If sUser <> "" Then
            Dim oUser As New cUser, oSecurity As New cUserSecurity(100)
            Assert.True(oUser.GetUsers(True) AndAlso cCompany.AddCompany("TST", "Test company") AndAlso cCompany.SaveCompanyDetails() AndAlso oUser.AddUser(0, sUser))
            oUser.UserPassword(0) = "pw"
            oUser.UserType(0) = "A"
            Assert.True(oUser.SaveUsers(), oUser.ErrorMessage)
            oSecurity.UserId = sUser
            For iIndex As Integer = 0 To 100
                oSecurity.UserPermissions(iIndex) = If(iIndex = TalriLio.mGlobal.JALNENEXUserSecurity.Menu_Users, 1, 4)
            Next
            Assert.True(oSecurity.SaveUserSecurity(), oSecurity.ErrorMsg)
            cCompany.GetCompanyDetails()
        End If
    End Sub

    Private Shared Function MenuItems(ByVal oItems As ToolStripItemCollection) As IEnumerable(Of ToolStripMenuItem)
        Return oItems.OfType(Of ToolStripMenuItem).SelectMany(Function(i) {i}.Concat(MenuItems(i.DropDownItems)))
    End Function

    <Fact>
    Public Sub LicenceCheck_WithNoStoredLicence_GivesNoDaysAndLeavesNoLicence()
        Dim sLicence As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "license.dat")
        Dim oLicensing As Type = moMain.Assembly.GetType("TalriLio.mod_Licensing")
        oLicensing.GetField("licPathName", Flags).SetValue(Nothing, sLicence)
        Dim oInfo As New TalriLio.frmLicenseInfo
        Assert.Equal(0, oInfo.Check_License_on_Server(True))
        Assert.Null(oLicensing.GetField("LicInfo", Flags).GetValue(Nothing))
        Assert.Null(oInfo.License)
        Assert.False(File.Exists(sLicence))
    End Sub

    ' No licence server answers here; the activation refuses (after the code's own retries) and stores nothing.
    <Fact>
    Public Sub Activation_WithBadKey_IsRefused()
        Dim oActivation As New TalriLio.frmSubscriptionActivation(0)
        Ctl(oActivation, "txtSubscriptionToken").Text = "BAD-KEY-0000"
        Ctl(oActivation, "txtEmail").Text = "nobody@test.example"
        Assert.Contains("not activated", Assert.Single(Opened(Sub() Run(oActivation, "btnActivate_Click"))))
        Assert.Null(moMain.Assembly.GetType("TalriLio.mod_Licensing").GetField("LicInfo", Flags).GetValue(Nothing))
        Assert.Equal(0, oActivation.Remaining_License_Days)
    End Sub

    <Fact>
    Public Sub Startup_OnSampleDatabase_ReachesCompanySetUp()
        StartOnCopy()
        Assert.Equal("", cCompany.CompanyId)
        Assert.Equal({"frmInitialCompScreen"}, Opened(Sub() Call New TalriLio.frmInitialCompScreen().ShowDialog()))
    End Sub

    ' Start-up's Biotin and Choline step on a master whose Biotin marker reads False: the marker can't be added (DBKey
    ' is the table's key) and the step fails; run again once that row is gone, Biotin 0.5 is scaled once, to 5000.
    <Fact>
    Public Sub BiotinCholineStep_RunAgainAfterFailedMarker_ScalesBiotinOnce()
        StartOnCopy()
        Dim aArgs() As Object = {""}
        Query("DELETE FROM DBInfo WHERE DBKey = 'Cholin Updated'")
        Query("UPDATE DBInfo SET DBValue = 'False' WHERE DBKey = 'Biotin Updated'")
        Query("INSERT INTO Feeds_Data_2 (Name, SourceID, Mill_ID, Biotin) VALUES ('Corn', 'SCorn', 'M1', 0.5)")
        Assert.False(CBool(Run(Nothing, "UpdateMasterFeedbank_Biotin_Choline_Values", aArgs)))
        Query("DELETE FROM DBInfo WHERE DBKey = 'Biotin Updated'")
        Assert.True(CBool(Run(Nothing, "UpdateMasterFeedbank_Biotin_Choline_Values", aArgs)), CStr(aArgs(0)))
        Assert.Equal(5000.0, CDbl(Query("SELECT Biotin FROM Feeds_Data_2 WHERE Name = 'Corn'")))
    End Sub

    ' The same for the DHA and EPA step: DHA 0.5 with TFA_EE 80 and EE 5 is converted once, to 12.5.
    <Fact>
    Public Sub DHAStep_RunAgainAfterFailedMarker_ConvertsDHAOnce()
        StartOnCopy()
        Dim aArgs() As Object = {""}
        Query("DELETE FROM DBInfo WHERE DBKey IN ('2DHA Updated', '2EPA Updated')")
        Query("INSERT INTO DBInfo (DBKey, DBValue) VALUES ('2DHA Updated', 'False')")
        Query("INSERT INTO Feeds_Data_1 (Name, SourceID, Mill_ID, TFA_EE, EE) VALUES ('Corn', 'SCorn', 'M1', 80, 5)")
        Query("INSERT INTO Feeds_Data_3 (Name, SourceID, Mill_ID, DHA) VALUES ('Corn', 'SCorn', 'M1', 0.5)")
        Assert.False(CBool(Run(Nothing, "UpdateDHAAndEPAValuesToPerTFA", aArgs)))
        Query("DELETE FROM DBInfo WHERE DBKey = '2DHA Updated'")
        Assert.True(CBool(Run(Nothing, "UpdateDHAAndEPAValuesToPerTFA", aArgs)), CStr(aArgs(0)))
        Assert.Equal(12.5, CDbl(Query("SELECT DHA FROM Feeds_Data_3 WHERE Name = 'Corn'")))
    End Sub

    ' Start-up's plant-code step on a master with a mill whose plant code is NULL beside one with a code: it succeeds
    ' and is marked done.
    <Fact>
    Public Sub PlantCodeStep_MillWithNullPlantCode_Succeeds()
        StartOnCopy()
        Dim aArgs() As Object = {""}
        Query("DELETE FROM DBInfo WHERE DBKey = 'UpdatePlantCodes'")
        Query("INSERT INTO Mills (Mill_ID, Mill, PlantCode) VALUES ('M1', 'Main', 'P1')")
        Query("INSERT INTO Mills (Mill_ID, Mill) VALUES ('M2', 'North')")
        Assert.True(CBool(Run(Nothing, "UpdatePlantCodeWithMillID", aArgs)), CStr(aArgs(0)))
        Assert.Equal("True", Query("SELECT DBValue FROM DBInfo WHERE DBKey = 'UpdatePlantCodes'"))
    End Sub

    ' The login refuses a wrong password, lets the user in, and the main window's menu follows the user's
    ' permissions; its Exit ends main's loop.
    <Fact>
    Public Sub Login_OpensMainWindowWithUsersPermissions_AndExitEndsLoop()
        StartOnCopy("tester")
        Assert.Equal("TST", cCompany.CompanyId)
        ExitApplication = False
        Using oLogin As New TalriLio.frmLogin
            oLogin.Show()
            Ctl(oLogin, "txtUserId").Text = "tester"
            Ctl(oLogin, "txtPassword").Text = "wrong"
            Assert.Contains("not valid", Assert.Single(Opened(Sub() Run(oLogin, "btnAccept_Click"))))
            Assert.False(CBool(oLogin.GetType().GetProperty("IsLoginSuccessfull", Flags).GetValue(oLogin)))
            Ctl(oLogin, "txtPassword").Text = "pw"
            Assert.Empty(Opened(Sub() Run(oLogin, "btnAccept_Click")))
            Assert.True(CBool(oLogin.GetType().GetProperty("IsLoginSuccessfull", Flags).GetValue(oLogin)))
        End Using
        Dim oMain As New TalriLio.frmMainScreen
        oMain.Show()
        Dim aoItems As List(Of ToolStripMenuItem) = MenuItems(oMain.MainMenuStrip.Items).ToList
        Assert.Equal({"Users", "User Security"}, aoItems.Where(Function(i) Not i.Enabled).Select(Function(i) i.Text))
        Opened(Sub() aoItems.First(Function(i) i.Text = "Exit").PerformClick())
        Assert.True(ExitApplication)
        Assert.False(oMain.Visible)
        ExitApplication = False
    End Sub

    ' Each menu item but Exit, Log Off and the licence (whose close ends the program without a licence) opens a form
    ' before any message box.
    <Fact>
    Public Sub MainWindow_EachMenuItemOpensItsForm()
        StartOnCopy("tester")
        cInit.CurrentLoggedInUser = "tester"
        Run(Nothing, "GetUserPermissions")
        Using oMain As New TalriLio.frmMainScreen
            oMain.Show()
            Dim asFailed As New List(Of String)
            For Each oItem As ToolStripMenuItem In MenuItems(oMain.MainMenuStrip.Items).ToList
                If oItem.DropDownItems.Count > 0 OrElse {"Exit", "Log Off", "View License Details"}.Contains(oItem.Text) Then Continue For
                oItem.Enabled = True
                Dim asForms As List(Of String) = Opened(Sub() oItem.PerformClick())
                If asForms.Count = 0 OrElse asForms(0).StartsWith("MessageBox") Then asFailed.Add(oItem.Text & ": " & String.Join(",", asForms))
            Next
            Assert.True(asFailed.Count = 0, String.Join(" | ", asFailed))
        End Using
    End Sub

    ' Company set-up with the administrator's name typed with a trailing space: the administrator then logs in with
    ' the name as typed (the login trims it).
    <Fact>
    Public Sub CompanySetUp_AdminNameWithTrailingSpace_AdminLogsIn()
        StartOnCopy()
        Using oSetUp As New TalriLio.frmInitialCompScreen
            oSetUp.Show()
            Ctl(oSetUp, "txtCompanyId").Text = "TST"
            Ctl(oSetUp, "txtAdminName").Text = "boss "
            Ctl(oSetUp, "txtPassword").Text = "pw"
            Ctl(oSetUp, "txtReEnterPwd").Text = "pw"
            Assert.Equal({"frmMills"}, Opened(Sub() Run(oSetUp, "btnAccept_Click")))
        End Using
        Using oLogin As New TalriLio.frmLogin
            oLogin.Show()
            Ctl(oLogin, "txtUserId").Text = "boss "
            Ctl(oLogin, "txtPassword").Text = "pw"
            Assert.Empty(Opened(Sub() Run(oLogin, "btnAccept_Click")))
            Assert.True(CBool(oLogin.GetType().GetProperty("IsLoginSuccessfull", Flags).GetValue(oLogin)))
        End Using
    End Sub
End Class
