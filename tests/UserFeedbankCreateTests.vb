Imports System.IO
Imports Xunit
Imports LanriVex

' A user feedbank created from the main menu, and one filled from its saved feed list, each
' through its forms on JobSetup's start-up.
Public Class UserFeedbankCreateTests
    Public Sub New()
        StartJobs()
    End Sub

    ' "Create JALNENEX User's Feedbank" asks for a name, creates the feedbank and opens frmUserFeedbank;
    ' a name that exists is refused with the class's message.
    <Fact>
    Public Sub CreateUserFeedbank_FromMainMenu()
        Using oMain As New TalriLio.frmMainScreen
            oMain.Show()
            Dim oCreate As ToolStripItem = CType(CType(oMain.MainMenuStrip.Items(1), ToolStripMenuItem).DropDownItems(1), ToolStripMenuItem).DropDownItems(0)
            Assert.Equal("Create JALNENEX User's Feedbank", oCreate.Text)
            Dim asForms As New List(Of String), asListed As New List(Of String)
            ' Each name typed in the input box; the user feedbank form's list is read as it opens.
            For Each sName As String In {"North", "South", "North"}
                Dim oAnswer As Action(Of Form) = Sub(f)
                                                     If TypeOf f Is TalriLio.frmUserFeedbank Then
                                                         asListed.Add(String.Join(",", CType(Field(f, "chkFeedbanks"), CheckedListBox).Items.Cast(Of String)))
                                                     ElseIf TypeOf f Is TalriLio.frmInputBoxDialog Then
                                                         Reply(f, DialogResult.OK, sName)
                                                     End If
                                                 End Sub
                asForms.AddRange(Answered(Sub() oCreate.PerformClick(), oAnswer))
            Next
            Assert.Equal({"frmInputBoxDialog[]", "frmUserFeedbank[]", "frmInputBoxDialog[]", "frmUserFeedbank[]", "frmInputBoxDialog[]", "MessageBoxForm[The feedbank already exists.]"}, asForms)
            Assert.Equal({"North", "North,South"}, asListed)
        End Using
        For Each sName As String In {"North", "South"}
            Assert.True(File.Exists(CStr(Query("SELECT Feedbank_Path FROM UserFeedbankDetails WHERE Feedbank_Name='" & sName & "'"))), sName)
        Next
    End Sub

    ' A feed list of two master feeds made in frmFeeedList, set on a feedbank in its settings (from
    ' frmUserFeedbank's settings button), then the feedbank filled from it ("Saved Feed List", Save).
    <Fact>
    Public Sub UserFeedbank_FilledFromSavedFeedList()
        Dim oFeedbank As New cFeedbank, oFeeds As New cFeed_Master, i As Integer
        Dim sList As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat")
        AddDefaultMill()
        For Each sFeed As String In {"Corn", "Soy"}
            oFeeds.AddFeed(i, sFeed, sFeed & "1", "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.FeedChemicalComponent(i).General_DM = 90
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        Assert.True(oFeedbank.CreateFeedbank(i, "Farm"), oFeedbank.ErrorMessage)
        Using oForm As New TalriLio.frmFeeedList
            oForm.Show()
            CType(Field(oForm, "mnuNewFeedList"), ToolStripItem).PerformClick()
            CType(Field(oForm, "cboFeedTypes"), ComboBox).SelectedIndex = 0
            Dim oGrid As DataGridView = CType(Field(oForm, "grdMasterFeedbank"), DataGridView)
            For Each oRow As DataGridViewRow In oGrid.Rows
                Click(oRow.Cells("Select"))
                oRow.Cells("Select").Value = True
            Next
            CType(Field(oForm, "btnAddFeedToFeedList"), Button).PerformClick()
            Assert.Equal({"DialogForm[]"}, Answered(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sList, "Save")))
        End Using
        Using oForm As New TalriLio.frmUserFeedbank
            oForm.Show()
            Dim oBanks As CheckedListBox = CType(Field(oForm, "chkFeedbanks"), CheckedListBox)
            oBanks.SetItemChecked(oBanks.Items.IndexOf("Farm"), True)
            ' In the settings the list is picked in the file dialog and accepted; the form's list is then read anew,
            ' unchecked, and the feedbank is checked again.
            Dim oAnswer As Action(Of Form) = Sub(f)
                                                 If TypeOf f Is TalriLio.frmEditFeedbankSettings Then
                                                     CType(Field(f, "btnSelectSetup"), Button).PerformClick()
                                                     CType(Field(f, "btnAccept"), Button).PerformClick()
                                                 Else
                                                     Reply(f, DialogResult.OK, sList, "Open")
                                                 End If
                                             End Sub
            Assert.Equal({"frmEditFeedbankSettings[]", "DialogForm[]"}, Answered(Sub() CType(Field(oForm, "btnOpenFeedbankSettings"), Button).PerformClick(), oAnswer))
            oBanks.SetItemChecked(oBanks.Items.IndexOf("Farm"), True)
            CType(Field(oForm, "optFeedList"), RadioButton).Checked = True
            Assert.Equal({"MessageBoxForm[Feed list saved.]"}, Answered(Sub() CType(Field(oForm, "btnSave"), Button).PerformClick()))
        End Using
        cInit.Database.MDBPath = oFeedbank.FeedbankPath(i - 1)
        Assert.Equal(2L, CLng(Query("SELECT COUNT(*) FROM Feeds WHERE FeedName IN ('Corn', 'Soy')")))
    End Sub
End Class
