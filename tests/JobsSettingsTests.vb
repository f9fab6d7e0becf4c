Imports Xunit
Imports LanriVex

' The main window's settings, lists, users and component mapping, each through its form.
Public Class JobsSettingsTests

    ' An edited company address and e-mail are saved; a bad e-mail is refused with a message.
    <Fact>
    Public Sub Company_EditedAndSaved()
        StartJobs()
        Dim oForm As New TalriLio.frmCompany
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdCompany")
        TypeIn(oGrid, 1, 1, "1 Mill Road")
        TypeIn(oGrid, 9, 1, "bad")
        Assert.Single(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        TypeIn(oGrid, 9, 1, "info@test.example")
        Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        cCompany.GetCompanyDetails()
        Assert.Equal({"1 Mill Road", "info@test.example"}, {cCompany.Address1, cCompany.Email})
        oForm.Dispose()
    End Sub

    ' Units and currency, default feedbank expiry, the default mill and the report header are saved.
    <Fact>
    Public Sub Settings_Saved()
        StartJobs()
        Dim oAdd As New cMill
        Assert.True(oAdd.AddMill(0, "M1") AndAlso oAdd.AddMill(0, "M2") AndAlso oAdd.SaveMills())
        Dim oProgram As New TalriLio.frmProgramSettings, oFeedbank As New TalriLio.frmFeedbankSettings
        Dim oMill As New TalriLio.frmMillSettings, oReport As New TalriLio.frmReportSettings
        For Each oForm As Form In {oProgram, oFeedbank, oMill, oReport}
            oForm.Show()
        Next
        Field(oProgram, "cboMetricOrEng").SelectedIndex = 0
        Field(oProgram, "txtCurrency").Text = "EUR"
        Field(oFeedbank, "chkIsNotExpire").Checked = False
        Field(oFeedbank, "numOfDays").Value = 30
        Dim oMills As ComboBox = Field(oMill, "cboMills")
        oMills.SelectedIndex = oMills.Items.Count - 1
        Field(oReport, "cboHeaderSettings").SelectedIndex = 2
        For Each oForm As Form In {oProgram, oFeedbank, oMill, oReport}
            Assert.True(Answered(Sub() Invoke(oForm, If(oForm Is oProgram Or oForm Is oReport, "btnSave_Click", "btnAccept_Click"))).Count = 0, oForm.Name)
            oForm.Dispose()
        Next
        Dim oSaved As New cMill
        Assert.True(cProgramSettings.GetProgramSettings() AndAlso cFeedbankSettings.GetDefaultSettings() AndAlso cReportSettings.GetReportSettings() AndAlso oSaved.GetMills(True))
        Assert.Equal({"English_Label", "EUR", "30", "[Long Date]"}, {cProgramSettings.CurrentUnit.ToString, cProgramSettings.Currency, CStr(cFeedbankSettings.NoOfDaysToExpire), cReportSettings.HeaderSettings})
        Assert.True(oSaved.IsMillSetAsDefault(oMills.Items.Count - 1))
    End Sub

    ' Mills added through the input box, one renamed, one deleted on the user's Yes.
    <Fact>
    Public Sub Mills_AddedEditedDeleted()
        StartJobs()
        Dim oForm As New TalriLio.frmMills
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdMills")
        For Each sMill As String In {"M1", "M2"}
            Assert.Equal({"frmInputBoxDialog[]"}, Answered(Sub() Invoke(oForm, "tsbNew_Click"), Sub(f) Reply(f, DialogResult.OK, sMill)))
            TypeIn(oGrid, oGrid.RowCount - 1, 1, "Mill " & sMill)
            TypeIn(oGrid, oGrid.RowCount - 1, 4, "P" & sMill)
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        Next
        TypeIn(oGrid, 0, 1, "Central mill")
        Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        oGrid.ClearSelection()
        oGrid.Rows(1).Selected = True
        Assert.Single(Answered(Sub() Invoke(oForm, "tsbDelete_Click"), Sub(f) Reply(f, DialogResult.Yes)))
        Dim oSaved As New cMill
        Assert.True(oSaved.GetMills(True))
        Assert.Equal({"M1:Central mill:PM1:True"}, Enumerable.Range(0, oSaved.NoOfMills).Select(Function(i) oSaved.MillID(i) & ":" & oSaved.MillName(i) & ":" & oSaved.PlantCode(i) & ":" & oSaved.IsMillSetAsDefault(i)))
        oForm.Dispose()
    End Sub

    ' A mill looked up by its ID and name loads that mill alone.
    <Fact>
    Public Sub Mill_LookedUpByIDAndName()
        StartJobs()
        AddDefaultMill("Central")
        Dim oMill As New cMill With {.MillIDToGet = "M1", .MillNameToGet = "Central"}
        Assert.True(oMill.GetMills(False) AndAlso oMill.NoOfMills = 1 AndAlso oMill.MillID(0) = "M1", oMill.ErrorMessage)
    End Sub

    ' A mill added after another takes the name set at the index AddMill returns.
    <Fact>
    Public Sub Mill_AddedAfterAnotherTakesItsName()
        StartJobs()
        AddDefaultMill()
        Dim oMill As New cMill, i As Integer
        Assert.True(oMill.AddMill(i, "M2"), oMill.ErrorMessage)
        oMill.MillName(i) = "Second"
        Assert.True(oMill.SaveMills(), oMill.ErrorMessage)
        Assert.Equal("Second", Query("SELECT Mill FROM Mills WHERE Mill_ID='M2'"))
    End Sub

    ' A product type added and named, another deleted; feed password labels added and one deleted.
    <Fact>
    Public Sub ProductTypesAndPasswordLabels_AddedAndDeleted()
        StartJobs()
        Dim oTypes As New TalriLio.frmProductTypes, oPasswords As New TalriLio.frmFeedPasswords
        oTypes.Show()
        oPasswords.Show()
        Dim oGrid As DataGridView = Field(oTypes, "grdProductTypes")
        Answered(Sub() Invoke(oTypes, "tsbNew_Click"), Sub(f) Reply(f, DialogResult.OK, "Premix"))
        TypeIn(oGrid, 3, 1, "Premix feed")
        Assert.Empty(Answered(Sub() Invoke(oTypes, "btnAccept_Click")))
        oGrid.Rows(1).Selected = True
        Assert.Single(Answered(Sub() Invoke(oTypes, "tsbDelete_Click"), Sub(f) Reply(f, DialogResult.Yes)))
        Dim oSaved As New cProductTypes
        Assert.True(oSaved.GetProductTypes(True))
        Assert.Equal({"Complete:Complete", "Premix:Premix feed", "Supplement:Supplement"}, Enumerable.Range(0, oSaved.NoOfProductTypes).Select(Function(i) oSaved.ProductTypeID(i) & ":" & oSaved.ProductType(i)).OrderBy(Function(x) x))
        oGrid = Field(oPasswords, "grdFeedPassword")
        For Each sLabel As String In {"Lab A", "Lab B"}
            Answered(Sub() Invoke(oPasswords, "tsbNew_Click"), Sub(f) Reply(f, DialogResult.OK, sLabel))
            TypeIn(oGrid, oGrid.RowCount - 1, 1, "pw " & sLabel)
            Assert.Empty(Answered(Sub() Invoke(oPasswords, "btnAccept_Click")))
        Next
        oGrid.ClearSelection()
        oGrid.Rows(0).Selected = True
        Assert.Single(Answered(Sub() Invoke(oPasswords, "tsbDelete_Click"), Sub(f) Reply(f, DialogResult.Yes)))
        TypeIn(oGrid, 0, 1, "pw B") ' the label left after the delete takes its new password
        Assert.Empty(Answered(Sub() Invoke(oPasswords, "btnAccept_Click")))
        Dim oLabels As New cPasswordLabel
        Assert.True(oLabels.GetPasswordLabels(True))
        Assert.Equal({"Lab B:" & oLabels.GetHashPassword("pw B")}, Enumerable.Range(0, oLabels.NoOfPasswordLabels).Select(Function(i) oLabels.PasswordLabel(i) & ":" & oLabels.Password(i)))
        oTypes.Dispose()
        oPasswords.Dispose()
    End Sub

    ' A feed password label looked up by its label and password loads that label alone.
    <Fact>
    Public Sub PasswordLabel_LookedUpByLabelAndPassword()
        StartJobs()
        Dim oAdd As New cPasswordLabel, i As Integer
        Assert.True(oAdd.GetPasswordLabels(True) AndAlso oAdd.AddPasswordLabel(i, "Lab A"))
        oAdd.Password(oAdd.NoOfPasswordLabels - 1) = "pw"
        Assert.True(oAdd.SavePassowrdLabel(), oAdd.ErrorMessage)
        Dim oLabel As New cPasswordLabel With {.PasswordLabelToGet = "Lab A", .PasswordToGetLabel = oAdd.GetHashPassword("pw")}
        Assert.True(oLabel.GetPasswordLabels(False) AndAlso oLabel.NoOfPasswordLabels = 1 AndAlso oLabel(0) = "Lab A", oLabel.ErrorMessage)
    End Sub

    ' A user added, given a new password, set to no access on company information (which the main
    ' window's menu then disables), and deleted.
    <Fact>
    Public Sub Users_AddedEditedSecuredDeleted()
        StartJobs()
        Dim oForm As New TalriLio.frmUsers
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdUsers")
        For Each sPassword As String In {"pw1", "pw2"}
            Assert.Equal({"frmAddUser[]"}, Answered(Sub() If sPassword = "pw1" Then Invoke(oForm, "tsbNew_Click") Else Invoke(oForm, "grdUsers_RowHeaderMousesingleClick", oGrid, New DataGridViewCellMouseEventArgs(-1, 1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))),
                                                    Sub(f)
                                                        If sPassword = "pw1" Then Field(f, "txtUserName").Text = "clerk"
                                                        Field(f, "txtPassword").Text = sPassword
                                                        Field(f, "txtReEnterPwd").Text = sPassword
                                                        Invoke(f, "btnAccept_Click")
                                                    End Sub))
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
            oGrid.CurrentCell = oGrid.Rows(1).Cells(0)
        Next
        Dim oSecurity As TalriLio.frmUserSecurity = ShowUserSecurity("clerk")
        ' The access cell clicked twice, which opens its combo, and No Access chosen there.
        oGrid = Field(oSecurity, "grdUserSecurity")
        MouseClick(oGrid(3, 2))
        MouseClick(oGrid(3, 2))
        CType(oGrid.EditingControl, ComboBox).SelectedValue = "1"
        Assert.Empty(Answered(Sub() CType(Field(oSecurity, "btnSave"), Button).PerformClick()))
        cInit.CurrentLoggedInUser = "clerk"
        Invoke(Nothing, "GetUserPermissions")
        Using oMain As New TalriLio.frmMainScreen
            oMain.Show()
            Dim oPreferences As ToolStripMenuItem = CType(oMain.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(0)
            Assert.Equal({False, True}, {"Company Information", "Program Settings"}.Select(Function(s) oPreferences.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = s).Enabled))
        End Using
        Dim oUser As New cUser
        Assert.True(oUser.GetUsers(True) AndAlso oUser.UserName(1) = "clerk" AndAlso oUser.UserPassword(1) = "pw2")
        oGrid = Field(oForm, "grdUsers")
        oGrid.Rows(1).Selected = True
        Assert.Empty(Answered(Sub() Invoke(oForm, "tsbDelete_Click"), Sub(f) Reply(f, DialogResult.Yes)).Skip(1))
        Assert.True(oUser.GetUsers(True) AndAlso oUser.NoOfUsers = 1)
        oSecurity.Dispose()
        oForm.Dispose()
    End Sub

    ' An XML component mapping typed in, a formula on an unknown code refused, the mapping saved to a
    ' file and printed through the report preview.
    <Fact>
    Public Sub ComponentMapping_MadeCheckedSavedPrinted()
        StartJobs()
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".FBM"), sPrinted As String = sFile & ".txt"
        Invoke(Nothing, "SaveKeyToConfig", "LastXMLMappingFile", "")
        Dim oForm As New TalriLio.frmSetComponents
        oForm.GetType().GetProperty("MappingFileFor", AnyMember).SetValue(oForm, TalriLio.mGlobal.MappingFor.ForXML)
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdComponentMap")
        ' A click on the first group's title opens its rows.
        oGrid.GetType().GetMethod("OnCellContentClick", AnyMember).Invoke(oGrid, {New DataGridViewCellEventArgs(1, oGrid.Rows.GetFirstRow(DataGridViewElementStates.Visible))})
        Dim aiRows() As Integer = oGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.ReadOnly AndAlso r.Visible).Select(Function(r) r.Index).Take(2).ToArray
        TypeIn(oGrid, aiRows(0), 3, "DMX")
        TypeIn(oGrid, aiRows(1), 3, "CPX")
        TypeIn(oGrid, aiRows(1), 5, "NOPE*2")
        Assert.Single(Answered(Sub() Invoke(oForm, "tsbSaveMapping_Click")))
        TypeIn(oGrid, aiRows(1), 5, "*10")
        Assert.Single(Answered(Sub() Invoke(oForm, "tsbSaveMapping_Click"), Sub(f) Reply(f, DialogResult.OK, sFile, "Save")))
        Assert.Contains("|CPX||*10|", IO.File.ReadAllText(sFile))
        Answered(Sub() Invoke(oForm, "tsbPrintMapping_Click"), Sub(f)
                                                                  Field(f, "C1PrintPreview").Document.Export(sPrinted)
                                                                  f.Close()
                                                              End Sub)
        Assert.Contains("CPX", IO.File.ReadAllText(sPrinted))
        oForm.Dispose()
    End Sub

    ' A save whose file dialog is cancelled leaves the typed mapping unsaved, so closing still asks about it.
    <Fact>
    Public Sub ComponentMapping_CancelledSaveKeepsEdits()
        StartJobs()
        Invoke(Nothing, "SaveKeyToConfig", "LastXMLMappingFile", "")
        Dim oForm As New TalriLio.frmSetComponents
        oForm.GetType().GetProperty("MappingFileFor", AnyMember).SetValue(oForm, TalriLio.mGlobal.MappingFor.ForXML)
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdComponentMap")
        oGrid.GetType().GetMethod("OnCellContentClick", AnyMember).Invoke(oGrid, {New DataGridViewCellEventArgs(1, oGrid.Rows.GetFirstRow(DataGridViewElementStates.Visible))})
        TypeIn(oGrid, oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.ReadOnly AndAlso r.Visible).Index, 3, "DMX")
        Assert.Single(Answered(Sub() Invoke(oForm, "tsbSaveMapping_Click"), Sub(f) Reply(f, DialogResult.Cancel)))
        Assert.Single(Answered(Sub() oForm.Close(), Sub(f) Reply(f, DialogResult.No)))
        oForm.Dispose()
    End Sub

    ' A user with full access to User's Feedbank but none to creating one; Read Only picked on another of
    ' its sub-menus stays, since the parent's level (not the next grid row's) bounds the choice.
    <Fact>
    Public Sub UserSecurity_ChildLevelBoundByItsParent()
        StartJobs()
        Dim oUser As New cUser, oLevels As New cUserSecurity(100) With {.UserId = "clerk"}, i As Integer
        Assert.True(oUser.GetUsers(True))
        i = oUser.NoOfUsers
        Assert.True(oUser.AddUser(i, "clerk"))
        oUser.UserPassword(i) = "pw"
        oUser.UserType(i) = "U"
        Assert.True(oUser.SaveUsers(), oUser.ErrorMessage)
        For iIndex As Integer = 0 To 99
            oLevels.UserPermissions(iIndex) = 4
        Next
        oLevels.UserPermissions(20) = 1
        Assert.True(oLevels.SaveUserSecurity(), oLevels.ErrorMsg)
        Dim oSecurity As TalriLio.frmUserSecurity = ShowUserSecurity("clerk")
        ' Grid row 20 is menu 21, a sub-menu of User's Feedbank (menu 19, level 4); menu 20 is at No Access.
        Dim oGrid As DataGridView = Field(oSecurity, "grdUserSecurity")
        oGrid.FirstDisplayedScrollingRowIndex = 20
        MouseClick(oGrid(3, 20))
        MouseClick(oGrid(3, 20))
        CType(oGrid.EditingControl, ComboBox).SelectedValue = "2"
        Assert.Equal("2", CStr(oGrid(4, 20).Value))
        oSecurity.Dispose()
    End Sub

    ' User Security opens with its user lookup, where the user is picked; an open oSecurity has the user
    ' picked in its select button's lookup, and a question raised is answered Yes.
    Private Function ShowUserSecurity(ByVal sUser As String, Optional ByVal oSecurity As TalriLio.frmUserSecurity = Nothing) As TalriLio.frmUserSecurity
        If oSecurity Is Nothing Then oSecurity = New TalriLio.frmUserSecurity
        Answered(Sub() If oSecurity.Visible Then Invoke(oSecurity, "btnSelectUserId_Click") Else oSecurity.Show(), Sub(f)
                                             If f.GetType().Name <> "frmLookup" Then Reply(f, DialogResult.Yes) : Return
                                             Dim oLookup As DataGridView = Field(f, "grdLookup")
                                             MouseClick(oLookup(Field(f, "miSelect"), oLookup.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) sUser.Equals(c.Value))).Index))
                                             CType(Field(f, "btnAccept"), Button).PerformClick()
                                         End Sub)
        Return oSecurity
    End Function

    ' The user picked again while an access level edit is pending is reloaded with its stored levels; the
    ' reload's blanked grid is not saved over them.
    <Fact>
    Public Sub UserSecurity_UserPickedAgainKeepsItsLevels()
        StartJobs()
        Dim oUser As New cUser, oLevels As New cUserSecurity(100) With {.UserId = "clerk"}, i As Integer
        Assert.True(oUser.GetUsers(True) AndAlso oUser.AddUser(i, "clerk"))
        oUser.UserType(i) = "U"
        For iIndex As Integer = 0 To 99
            oLevels.UserPermissions(iIndex) = 4
        Next
        Assert.True(oUser.SaveUsers() AndAlso oLevels.SaveUserSecurity(), oLevels.ErrorMsg)
        Dim oSecurity As TalriLio.frmUserSecurity = ShowUserSecurity("clerk")
        Dim oGrid As DataGridView = Field(oSecurity, "grdUserSecurity")
        MouseClick(oGrid(3, 2))
        MouseClick(oGrid(3, 2))
        CType(oGrid.EditingControl, ComboBox).SelectedValue = "1"
        ShowUserSecurity("clerk", oSecurity)
        Assert.True(oLevels.GetUserSecurity())
        Assert.Equal({4, 4}, {oLevels.UserPermissions(1), oLevels.UserPermissions(3)})
        oSecurity.Dispose()
    End Sub

    ' The administrator's delete is refused with message 138; deleting another user after that asks only
    ' its question, with no error left over from the refused delete.
    <Fact>
    Public Sub Users_DeleteAfterARefusedDeleteShowsNoOldError()
        StartJobs()
        Dim oUser As New cUser, i As Integer
        Assert.True(oUser.GetUsers(True))
        i = oUser.NoOfUsers
        Assert.True(oUser.AddUser(i, "clerk"))
        oUser.UserPassword(i) = "pw"
        oUser.UserType(i) = "U"
        Assert.True(oUser.SaveUsers(), oUser.ErrorMessage)
        Dim oForm As New TalriLio.frmUsers
        oForm.Show()
        Dim oGrid As DataGridView = Field(oForm, "grdUsers")
        For Each sUser As String In {"tester", "clerk"}
            oGrid.ClearSelection()
            oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) sUser.Equals(r.Cells(0).Value)).Selected = True
            Dim asShown As List(Of String) = Answered(Sub() Invoke(oForm, "tsbDelete_Click"), Sub(f) Reply(f, DialogResult.Yes))
            Assert.Equal(If(sUser = "tester", 2, 1), asShown.Count)
            If sUser = "tester" Then Assert.Contains(TalriLio.mGlobal.GetLangString(138), asShown(1))
        Next
        Assert.True(oUser.GetUsers(True) AndAlso oUser.NoOfUsers = 1 AndAlso oUser.UserName(0) = "tester")
        oForm.Dispose()
    End Sub

    ' The administrator that StartJobs logs in is found before any users are loaded.
    <Fact>
    Public Sub AdminUser_FoundBeforeUsersLoaded()
        StartJobs()
        Assert.True(New cUser().CheckAdminUserExists())
    End Sub

    ' After a label is deleted, a label added takes the password set at the index it returns.
    <Fact>
    Public Sub PasswordLabel_AddedAfterADeleteTakesItsPassword()
        StartJobs()
        Dim oLabels As New cPasswordLabel, i As Integer
        Assert.True(oLabels.GetPasswordLabels(True))
        For Each sLabel As String In {"Lab A", "Lab B"}
            Assert.True(oLabels.AddPasswordLabel(i, sLabel))
            oLabels.Password(i) = "pw " & sLabel
        Next
        Assert.True(oLabels.SavePassowrdLabel() AndAlso oLabels.GetPasswordLabels(True) AndAlso oLabels.DeletePassword("Lab A") AndAlso oLabels.AddPasswordLabel(i, "Lab C"), oLabels.ErrorMessage)
        oLabels.Password(i) = "pw"
        Assert.True(oLabels.SavePassowrdLabel(), oLabels.ErrorMessage)
        Assert.Equal(oLabels.GetHashPassword("pw"), Query("SELECT Password FROM FeedPasswordLabel WHERE PasswordLabel='Lab C'"))
    End Sub

    ' After a user is deleted, the index AddUser returns for an existing user and for a new one is that
    ' user's, and a password edited before the delete is still saved.
    <Fact>
    Public Sub Users_AddedAndEditedAroundADeleteAreSaved()
        StartJobs()
        Dim oUser As New cUser, i As Integer
        Assert.True(oUser.GetUsers(True))
        For Each sUser As String In {"clerk", "typist"}
            Assert.True(oUser.AddUser(i, sUser))
            oUser.UserType(i) = "U"
        Next
        Assert.True(oUser.SaveUsers() AndAlso oUser.GetUsers(True), oUser.ErrorMessage)
        oUser.UserPassword(0) = "new pw"
        Assert.True(oUser.DeleteUser("clerk") AndAlso Not oUser.AddUser(i, "typist") AndAlso oUser.UserName(i) = "typist" AndAlso oUser.AddUser(i, "porter"), oUser.ErrorMessage)
        oUser.UserType(i) = "U"
        Assert.True(oUser.SaveUsers() AndAlso oUser.GetUsers(True), oUser.ErrorMessage)
        Assert.Equal({"tester:A:new pw", "typist:U:", "porter:U:"}, Enumerable.Range(0, oUser.NoOfUsers).Select(Function(j) oUser.UserName(j) & ":" & oUser.UserType(j) & ":" & oUser.UserPassword(j)))
    End Sub
End Class
