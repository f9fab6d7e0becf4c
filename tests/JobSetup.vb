Imports System.IO
Imports System.Reflection
Imports Xunit
Imports LanriVex

' Shared set-up of the main window's jobs: Sub main's steps after the licence check on a copy of the
' sample master, a company "TST" and a user with every permission (4), logged in; and helpers to drive a form.
Friend Module JobSetup
    Friend Const AnyMember As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance

    ' Sub main's steps after the licence check, in its order, each taking ByRef sMsg.
    Friend Const MainSteps As String = "SetDatabaseProperties CheckSSIReportData ValidateAllDatbases UpdateMasterFeedbank_Biotin_Choline_Values UpdateDefaultValuesToPurchasedFlag AddNewFeedType " &
        "AlterFeedsTableMFFeed_JALNENEX_ID AlterFeedsTableMFDisplay_Nutrient_Specs AlterCompositeFeedsDataTableMFFeed_JALNENEX_ID " &
        "AlterCompositeFeedsDataJALNENEX_Source_IDToJALNENEX_SourceID UpdateDefaultJALNENEXSourceIDAndName UpdateTAGToBlank " &
        "UpdateDefaultTAGAndProductType UpdateNewNutrientValues UpdateDefaultProductTypeInFeeds UpdateDefaultLangIDInFeedbankReportFormat " &
        "UpdateJALNENEXSourceIDNameAndCreateDate InsertDefaultProductTypesForSQL UpdateDHAAndEPAValuesToPerTFA UpdateDHAAndEPAValuesToPerTFA0 " &
        "UpdateMasterFeedbank_IDFAs_Values UpdateDefaultValuesToNewNutrient UpdateOtherLipidValues UpdateStringColumnsAllowZeroLength " &
        "UpdatePlantCodeWithMillID UpdateStringColumnsDisAllowNullSQL UpdateDisplayFormulaInCompositeFeedsData " &
        "Update0ToLeucineIsoValine UpdateDefaultAmountsForFeeds"

    ' Calls a member of main's module (oOn Nothing) or of a form; a form's member with no arguments gets (sender, e).
    Friend Function Invoke(ByVal oOn As Object, ByVal sName As String, ParamArray aoArgs() As Object) As Object
        Dim oType As Type = If(oOn Is Nothing, GetType(TalriLio.mGlobal), oOn.GetType())
        Return oType.GetMethod(sName, AnyMember).Invoke(oOn, If(aoArgs.Length = 0 AndAlso oOn IsNot Nothing, {oOn, EventArgs.Empty}, aoArgs))
    End Function

    ' A form's control (or field) by its name.
    Friend Function Field(ByVal oForm As Object, ByVal sName As String) As Object
        Dim oProperty As PropertyInfo = oForm.GetType().GetProperty(sName, AnyMember)
        Return If(oProperty IsNot Nothing, oProperty.GetValue(oForm), oForm.GetType().GetField(sName, AnyMember).GetValue(oForm))
    End Function

    ' Runs oAction while a timer answers each form it opens (message boxes too), innermost first: oAnswer, if given,
    ' on first sight (e.g. Reply), else and then (once its answer has run) Close, then Dispose; returns their type names with a message box's text in [].
    Friend Function Answered(ByVal oAction As Action, Optional ByVal oAnswer As Action(Of Form) = Nothing) As List(Of String)
        Dim aoBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim asNames As New List(Of String), aoSeen As New Dictionary(Of Form, Integer), aoAnswering As New HashSet(Of Form)
        Using oTimer As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler oTimer.Tick, Sub()
                                        Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) Not aoBefore.Contains(f) AndAlso f.Visible)
                                        If oForm Is Nothing OrElse aoAnswering.Contains(oForm) Then Return
                                        If Not aoSeen.ContainsKey(oForm) Then asNames.Add(oForm.GetType().Name & "[" & CStr(oForm.GetType().GetField("msgbox_text", AnyMember)?.GetValue(oForm)) & "]")
                                        Dim iSeen As Integer = If(aoSeen.ContainsKey(oForm), aoSeen(oForm), 0) + If(oAnswer Is Nothing, 2, 1)
                                        aoSeen(oForm) = iSeen
                                        oForm.BeginInvoke(If(iSeen = 1, New Action(Sub()
                                                                                          aoAnswering.Add(oForm)
                                                                                          Try
                                                                                              oAnswer(oForm)
                                                                                          Catch
                                                                                          End Try
                                                                                          aoAnswering.Remove(oForm)
                                                                                      End Sub), If(iSeen = 2, New Action(AddressOf oForm.Close), New Action(AddressOf oForm.Dispose))))
                                    End Sub
            oAction()
        End Using
        Return asNames
    End Function

    ' Clicks the button of oForm (a message box or file dialog too) that gives eResult, or whose caption is sButton;
    ' sText, if given, is typed in its text box (a file dialog's name box) first.
    Friend Sub Reply(ByVal oForm As Form, ByVal eResult As DialogResult, Optional ByVal sText As String = Nothing, Optional ByVal sButton As String = Nothing)
        Dim aoAll As List(Of Control) = AllControls(oForm).ToList
        If sText IsNot Nothing Then aoAll.First(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = sText
        aoAll.OfType(Of Button).First(Function(b) If(sButton IsNot Nothing, b.Text.Replace("&", "") = sButton, b.DialogResult = eResult OrElse String.Equals(b.Text.Replace("&", ""), eResult.ToString, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(b.Name, "btn" & eResult.ToString, StringComparison.OrdinalIgnoreCase))).PerformClick()
    End Sub

    ' Clicks a grid cell's content as a user's click does: the cell made current, then its content clicked.
    Friend Sub Click(ByVal oCell As DataGridViewCell)
        oCell.DataGridView.CurrentCell = oCell
        GetType(DataGridView).GetMethod("OnCellContentClick", AnyMember).Invoke(oCell.DataGridView, {New DataGridViewCellEventArgs(oCell.ColumnIndex, oCell.RowIndex)})
    End Sub

    ' Clicks a grid cell with the mouse: the grid gets the button's down and up messages at the cell's middle.
    Friend Sub MouseClick(ByVal oCell As DataGridViewCell)
        Dim oGrid As DataGridView = oCell.DataGridView, oRect As Rectangle = oGrid.GetCellDisplayRectangle(oCell.ColumnIndex, oCell.RowIndex, False)
        For Each iMessage As Integer In {&H201, &H202}
            GetType(Control).GetMethod("WndProc", AnyMember).Invoke(oGrid, {Message.Create(oGrid.Handle, iMessage, New IntPtr(If(iMessage = &H201, 1, 0)), New IntPtr((oRect.Y + oRect.Height \ 2) << 16 Or (oRect.X + oRect.Width \ 2)))})
        Next
    End Sub

    ' Types sText into a text box key by key: the box gets each character's message.
    Friend Sub TypeKeys(ByVal oBox As TextBox, ByVal sText As String)
        oBox.Text = ""
        For Each cKey As Char In sText
            GetType(Control).GetMethod("WndProc", AnyMember).Invoke(oBox, {Message.Create(oBox.Handle, &H102, New IntPtr(AscW(cKey)), IntPtr.Zero)})
        Next
    End Sub

    ' Mill M1 added as the default mill; sName, if given, is its name.
    Friend Sub AddDefaultMill(Optional ByVal sName As String = Nothing)
        Dim oMill As New cMill, i As Integer
        Assert.True(oMill.AddMill(i, "M1"), oMill.ErrorMessage)
        oMill.IsMillSetAsDefault(i) = True
        If sName IsNot Nothing Then oMill.MillName(i) = sName
        Assert.True(oMill.SaveMills(), oMill.ErrorMessage)
    End Sub

    ' A single value read from the master.
    Friend Function Query(ByVal sSql As String) As Object
        Assert.True(cInit.Database.OpenConnection(), cInit.Database.ErrorMsg)
        Query = cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql)
        cInit.Database.CloseConnection()
    End Function

    Friend Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        Return oParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' Types sText into a grid cell as a user would: its editor gets a key press and the text, then the edit ends.
    Friend Sub TypeIn(ByVal oGrid As DataGridView, ByVal iRow As Integer, ByVal iColumn As Integer, ByVal sText As String)
        oGrid.CurrentCell = oGrid.Rows(iRow).Cells(iColumn)
        oGrid.BeginEdit(True)
        Dim oEditor As Control = oGrid.EditingControl
        oEditor.GetType().GetMethod("OnKeyPress", AnyMember).Invoke(oEditor, {New KeyPressEventArgs(" "c)})
        oEditor.Text = sText
        oGrid.EndEdit()
    End Sub

    ' Points the report library at the shipped report database (closing a connection an earlier test left on another
    ' file) and the program at its folder, as main's start-up does after CheckSSIReportData.
    Friend Sub UseShippedReportDatabase()
        ElsaNix.cReport.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
        ElsaNix.cReport.Database.CloseConnection()
        ElsaNix.cReport.Database.MDBPath = Application.StartupPath & "\Database\JALNENEXReportSetup.mdb"
        cInit.ApplicationPath = Application.StartupPath
        cInit.DefaultUserFeedbankPath = Application.StartupPath & "\Database\SAMPLE Feedbank.jalnenex_feedbank"
    End Sub

    ' Main's start-up after the licence check on a new copy of the sample master, then a company and the user
    ' sUser (password "pw", every permission 4) added and logged in as frmLogin does; returns the copy's path.
    Friend Function StartJobs(Optional ByVal sUser As String = "tester") As String
        Dim aArgs() As Object = {""}
        LanriVex.mGlobal.gnFeedbankVersion = 18 ' as main sets it before the licence check
        StartJobs = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jalnenex_mfb")
        File.Copy(Path.Combine(Application.StartupPath, "Database", "Master Feedbank_SampleData.jalnenex_mfb"), StartJobs)
        Assert.True(CBool(Invoke(Nothing, "InitMyLanguage")))
        Invoke(Nothing, "SetComponentLanguage", aArgs)
        TalriLio.mGlobal.gsMessageBox_Title = TalriLio.mGlobal.GetLangString(TalriLio.mGlobal.GetLangString(35))
        Invoke(Nothing, "SaveKeyToConfig", "DatabasePath", StartJobs)
        ' A connection an earlier test left open would keep cInit.Database on that test's file.
        cInit.Database.CloseConnection()
        TalriLio.mGlobal.guUserSelectedDatabase = PriroZo.mCommonGlobals.DataSourceType.Access
        For Each sStep As String In MainSteps.Split(" "c)
            Assert.True(CBool(Invoke(Nothing, sStep, aArgs)), sStep & ": " & CStr(aArgs(0)))
            If sStep = "CheckSSIReportData" Then
                UseShippedReportDatabase()
                PriroZo.cColorSetting.GetColorSettings()
                Invoke(Nothing, "GetTotalBatchWeight")
                TalriLio.mGlobal.CheckNutrientMaxValueDatFile()
            End If
        Next
        LogIn(sUser)
    End Function

    ' A company "TST" and the user sUser (password "pw", every permission 4) added and logged in as frmLogin does.
    Friend Sub LogIn(ByVal sUser As String)
        Dim oUser As New cUser, oSecurity As New cUserSecurity(100)
        cCompany.GetCompanyDetails()
        Assert.True(oUser.GetUsers(True) AndAlso cCompany.AddCompany("TST", "Test company") AndAlso cCompany.SaveCompanyDetails() AndAlso oUser.AddUser(0, sUser))
        oUser.UserPassword(0) = "pw"
        oUser.UserType(0) = "A"
        Assert.True(oUser.SaveUsers(), oUser.ErrorMessage)
        oSecurity.UserId = sUser
        For iIndex As Integer = 0 To 100
            oSecurity.UserPermissions(iIndex) = 4
        Next
        Assert.True(oSecurity.SaveUserSecurity(), oSecurity.ErrorMsg)
        cInit.UserLog = New cUserLog
        cCompany.GetCompanyDetails()
        cProgramSettings.GetProgramSettings()
        cInit.CurrentLoggedInUser = sUser
        Invoke(Nothing, "GetUserPermissions")
    End Sub
End Module
