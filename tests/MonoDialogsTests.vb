Imports System.IO
Imports Xunit
Imports LanriVex

' On the main window as main shows it (JobSetup's start-up behind the licence check): the exe's config
' keeps its keys while grid forms apply their colours, and a modal dialog that ends leaves its opener usable.
Public Class MonoDialogsTests

    ' Shows the main window as main does while oAnswer answers it and each form opened from it; the answered forms
    ' are then disposed (Mono's finalizer of an undisposed dialog can crash the run's exit).
    Private Shared Sub OnMainWindow(ByVal oAnswer As Action(Of Form))
        Dim aoForms As New List(Of Form)
        Using oMain As New TalriLio.frmMainScreen
            Answered(Sub() oMain.ShowDialog(), Sub(f)
                                                    aoForms.Add(f)
                                                    oAnswer(f)
                                                End Sub)
        End Using
        aoForms.ForEach(Sub(f) f.Dispose())
    End Sub

    ' Clicks the main window's menu item whose text is the language text iLangID, as a user does.
    Private Shared Sub ClickMenu(ByVal oMain As Form, ByVal iLangID As Integer)
        Dim oItems As New Stack(Of ToolStripItem)(oMain.MainMenuStrip.Items.Cast(Of ToolStripItem))
        Do Until oItems.Peek().Text = TalriLio.mGlobal.GetLangString(iLangID)
            Dim oItem As ToolStripMenuItem = TryCast(oItems.Pop(), ToolStripMenuItem)
            If oItem IsNot Nothing Then oItem.DropDownItems.Cast(Of ToolStripItem).ToList.ForEach(AddressOf oItems.Push)
        Loop
        oItems.Peek().PerformClick()
    End Sub

    ' Settings > Set Component Mapping > XF1 Mapping: a code typed in and the mapping saved; the form (a grid form,
    ' as is the next one) reopens with it, and the config still names the master.
    <Fact>
    Public Sub ComponentMapping_ReopensWithSavedMapping_ConfigKeepsItsKeys()
        Dim sMaster As String = StartJobs(), sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".FBM")
        Dim asReopened As New List(Of String), iOpened As Integer, aArgs() As Object = {"DatabasePath", ""}
        OnMainWindow(Sub(f)
                         Select Case f.GetType().Name
                             Case "frmMainScreen"
                                 ClickMenu(f, 910)
                                 ClickMenu(f, 910)
                             Case "frmSetComponents"
                                 Dim oGrid As DataGridView = Field(f, "grdComponentMap")
                                 iOpened += 1
                                 If iOpened = 2 Then
                                     asReopened.Add(Field(f, "lblFilePath").Text)
                                     asReopened.Add(CStr(oGrid.Rows.Cast(Of DataGridViewRow).Any(Function(r) "17".Equals(r.Cells(3).Value))))
                                     Return
                                 End If
                                 Click(oGrid(1, oGrid.Rows.GetFirstRow(DataGridViewElementStates.Visible)))
                                 TypeIn(oGrid, oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.ReadOnly AndAlso r.Visible).Index, 3, "17")
                                 Invoke(f, "tsbSaveMapping_Click")
                             Case Else
                                 Reply(f, DialogResult.OK, sFile, "Save")
                         End Select
                     End Sub)
        Invoke(Nothing, "GetKeyValueFromConfig", aArgs)
        Assert.Equal({sFile, "True", sMaster}, asReopened.Concat({CStr(aArgs(1))}))
    End Sub

    ' Settings > Users: a user added through frmAddUser and saved; the Users window then closes on its Close button.
    <Fact>
    Public Sub Users_UserAdded_WindowClosesOnItsCloseButton()
        StartJobs()
        Dim bClosed, bClosedByButton As Boolean, oUser As New cUser
        OnMainWindow(Sub(f)
                         Select Case f.GetType().Name
                             Case "frmMainScreen"
                                 ClickMenu(f, 27)
                             Case "frmUsers"
                                 Invoke(f, "tsbNew_Click")
                                 Invoke(f, "btnAccept_Click")
                                 AddHandler f.FormClosed, Sub() bClosed = True
                                 Field(f, "btnClose").PerformClick()
                                 bClosedByButton = bClosed
                             Case "frmAddUser"
                                 Field(f, "txtUserName").Text = "clerk"
                                 Field(f, "txtPassword").Text = "pw1"
                                 Field(f, "txtReEnterPwd").Text = "pw1"
                                 Invoke(f, "btnAccept_Click")
                         End Select
                     End Sub)
        Assert.True(oUser.GetUsers(True) AndAlso oUser.NoOfUsers = 2 AndAlso bClosedByButton)
    End Sub

    ' Settings > Database Settings: another master chosen and accepted; the main window closes, so main validates
    ' the new database and asks for the login again.
    <Fact>
    Public Sub DatabaseSettings_OtherMasterAccepted_MainWindowCloses()
        Dim sOther As String = Path.Combine(Path.GetDirectoryName(StartJobs()), Guid.NewGuid().ToString("N") & ".jalnenex_mfb")
        File.Copy(cInit.Database.MDBPath, sOther)
        Dim bClosed, bClosedByAccept, bAccepted As Boolean
        OnMainWindow(Sub(f)
                         Select Case f.GetType().Name
                             Case "frmMainScreen"
                                 AddHandler f.FormClosed, Sub() bClosed = True
                                 ClickMenu(f, 905)
                                 bClosedByAccept = bClosed
                             Case "frmDatabaseSettings"
                                 Invoke(f, "btnOpenDatabase_Click")
                                 Invoke(f, "btnAccept_Click")
                                 bAccepted = CBool(Field(f, "CloseMainScreen"))
                             Case Else
                                 Reply(f, DialogResult.OK, sOther, "Open")
                         End Select
                     End Sub)
        Assert.True(bAccepted AndAlso bClosedByAccept)
    End Sub
End Class
