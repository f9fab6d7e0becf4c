Imports System.IO
Imports Xunit
Imports LanriVex

' Library feeds added to the master, feed lists and user feedbank settings, each through
' its form on JobSetup's start-up, with a default mill M1 and a master feed Corn added through cMill and cFeed_Master.
Public Class JobsFeedbankTests
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jb" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        StartJobs()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer
        oFeeds.AddFeed(i, "Corn", "C1", "M1")
        oFeeds.FeedType(i) = "Energy"
        oFeeds.FeedChemicalComponent(i).General_DM = 80
        oFeeds.IsFeedEdited(i) = True
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    ' A user feedbank sName made from the template, as the user feedbank form makes one; returns its file.
    Private Shared Function MakeFeedbank(ByVal sName As String) As String
        Dim oFeedbank As New cFeedbank, i As Integer
        Assert.True(oFeedbank.CreateFeedbank(i, sName), oFeedbank.ErrorMessage)
        Return oFeedbank.FeedbankPath(i - 1)
    End Function

    ' A library feedbank holding feed Barley is picked, Barley selected and added to the master.
    <Fact>
    Public Sub AddFeedsToMaster_FromLibraryFeedbank()
        Dim sLibrary As String = MakeFeedbank("Lib" & Guid.NewGuid().ToString("N").Substring(0, 6)), i As Integer
        Dim oBanks As New DataTable, oLibrary As New cFeed_UserFeedBank
        oBanks.Columns.Add("Feedbank")
        oBanks.Rows.Add(Path.GetFileNameWithoutExtension(sLibrary))
        oLibrary.FeedbanksToGetFeeds = oBanks
        Assert.True(oLibrary.AddFeed(i, "Barley", "B1", "M1", cCompany.CompanyId))
        oLibrary.FeedType(i) = "Energy"
        oLibrary.FeedChemicalComponent(i).General_DM = 88
        oLibrary.FeedChemicalComponent(i).Protine_CP = 12
        oLibrary.IsFeedEdited(i) = True
        Assert.True(oLibrary.SaveFeedDetails(), oLibrary.ErrorMessage)
        Using oForm As New TalriLio.frmAddFeedsToMFB
            oForm.Show()
            Assert.Equal({"DialogForm[]"}, Answered(Sub() CType(Field(oForm, "btnSelectFile"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sLibrary, "Open")))
            Assert.Empty(Answered(Sub() CType(Field(oForm, "cmbFeedType"), ComboBox).SelectedIndex = 0))
            Dim oGrid As DataGridView = CType(Field(oForm, "grdFeedLibrary"), DataGridView)
            Assert.Equal("Barley", oGrid.Rows(0).Cells("FeedName").Value)
            Click(oGrid.Rows(0).Cells("Select"))
            Assert.Empty(Answered(Sub() CType(Field(oForm, "btnImport"), Button).PerformClick()))
        End Using
        Assert.Equal({"M1", "12"}, {CStr(Query("SELECT Mill_ID FROM Feeds WHERE Name='Barley'")), CStr(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Barley'"))})
    End Sub

    ' A new feed list of master feed Corn made and saved to a .dat file.
    <Fact>
    Public Sub FeedList_MadeAndSaved()
        Dim sList As String = Path.Combine(msDir, "list.dat")
        Using oForm As New TalriLio.frmFeeedList
            oForm.Show()
            CType(Field(oForm, "mnuNewFeedList"), ToolStripItem).PerformClick()
            CType(Field(oForm, "cboFeedTypes"), ComboBox).SelectedIndex = 0
            Dim oGrid As DataGridView = CType(Field(oForm, "grdMasterFeedbank"), DataGridView)
            Click(oGrid.Rows(0).Cells("Select"))
            oGrid.Rows(0).Cells("Select").Value = True
            CType(Field(oForm, "btnAddFeedToFeedList"), Button).PerformClick()
            Assert.Equal({"DialogForm[]"}, Answered(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sList, "Save")))
        End Using
        Assert.Equal({"Corn,C1,M1", ""}, File.ReadAllLines(sList)) ' the list ends with a blank line, as SaveFeedList writes it
    End Sub

    ' A user feedbank's settings (read-only, valid for 30 days, a feed list) edited and saved.
    <Fact>
    Public Sub FeedbankSettings_EditedAndSaved()
        Dim sBank As String = MakeFeedbank("Set" & Guid.NewGuid().ToString("N").Substring(0, 6)), sList As String = Path.Combine(msDir, "farm.dat")
        File.WriteAllText(sList, "Corn,C1,M1" & vbCrLf)
        Dim oBanks As New DataTable
        oBanks.Columns.Add("Feedbank_Name")
        oBanks.Rows.Add(Path.GetFileNameWithoutExtension(sBank))
        Using oForm As New TalriLio.frmEditFeedbankSettings
            oForm.GetType().GetProperty("FeedbanksToDisplay", AnyMember).SetValue(oForm, oBanks)
            oForm.Show()
            CType(Field(oForm, "chkReadOnly"), CheckBox).Checked = True
            CType(Field(oForm, "chkIsNotExpire"), CheckBox).Checked = False
            CType(Field(oForm, "numOfDays"), NumericUpDown).Value = 30
            Assert.Equal({"DialogForm[]"}, Answered(Sub() CType(Field(oForm, "btnSelectSetup"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sList, "Open")))
            Assert.Empty(Answered(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick()))
        End Using
        Assert.Equal(sList, CStr(Query("SELECT Feedbank_FeedList FROM UserFeedbankDetails WHERE Feedbank_Path='" & sBank & "'")))
        cInit.Database.MDBPath = sBank
        Assert.Equal({"True", Today.AddDays(30).ToString("yyyy-MM-dd")}, {CStr(Query("SELECT Read_Only FROM Feedbank_Properties")), CStr(Query("SELECT date(Expiration_Date) FROM Feedbank_Properties"))})
    End Sub
End Class
