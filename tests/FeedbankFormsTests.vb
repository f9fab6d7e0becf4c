Imports System.IO
Imports Xunit
Imports LanriVex

' The analysis import and the user feedbank through their forms (the master feed's edit is in MasterFeedbankFormTests), on JobSetup's start-up, with a mill M1
' and two feeds (DM 90, CP 10) added through cMill and cFeed_Master.
Public Class FeedbankFormsTests
    ''' <summary>
    ''' Each test starts from StartJobs and then adds mill M1 and the feeds Corn and Soy, so every
    ''' test can rely on both feeds being in the master feedbank with the same values.
    ''' </summary>
    Public Sub New()
        StartJobs()
        Dim oMill As New cMill, oFeeds As New cFeed_Master, i As Integer
        Assert.True(oMill.AddMill(i, "M1"), oMill.ErrorMessage)
        Assert.True(oMill.SaveMills(), oMill.ErrorMessage)
        For Each sFeed As String In {"Corn", "Soy"}
            oFeeds.AddFeed(i, sFeed, sFeed & "1", "M1")
            oFeeds.FeedType(i) = "CALF LIQUID FEED"
            oFeeds.FeedChemicalComponent(i).Protine_CP = 10
            oFeeds.FeedChemicalComponent(i).General_DM = 90
            oFeeds.IsFeedEdited(i) = True
        Next
        ' A single save after the loop writes both feeds. If it fails, the setup stops and the
        ' class's ErrorMessage becomes the assertion text.
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    ' Ticks mill M1 and every feed type ("All"), then searches.
    Private Shared Sub Search(ByVal oForm As Form)
        ' Both lists are ticked before the search button is clicked, so the search sees mill M1
        ' and the feed type entry at index 0.
        Dim oMills As CheckedListBox = CType(Field(oForm, "chklistMill"), CheckedListBox), oTypes As CheckedListBox = CType(Field(oForm, "chklistFeedtype"), CheckedListBox)
        oMills.SetItemChecked(oMills.Items.IndexOf("M1"), True)
        oTypes.SetItemChecked(0, True)
        ' The type entry at index 0 is selected as well as ticked before the search runs.
        oTypes.SelectedIndex = 0
        CType(Field(oForm, "btnSearch"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ImportAnalysis_AcceptedIntoMasterFeed()
        ' The file holds one sample named Silage from lab "Other". Its CP of 21.5 has a Note child
        ' valued 0.
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(sXml, "<Standard_XML_Data><Report_Header/><Sample_Data><Lab_Name Value=""Other""/><Sample_No Value=""S1""/><Name Value=""Silage""/><CP Value=""21.5""><Note Value=""0""/></CP></Sample_Data></Standard_XML_Data>")
        Using oForm As New TalriLio.frmImportAnalysis
            oForm.Show()
            ' Clicking the load item must show exactly one dialog. Reply answers it with OK, the
            ' XML path and "Open".
            Assert.Equal({"DialogForm[]"}, Answered(Sub() CType(Field(oForm, "mnuLoadAnalysis"), ToolStripItem).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sXml, "Open")))
            Dim oMaster As ComboBox = CType(Field(oForm, "cboMasterFeeds"), ComboBox)
            ' The imported analysis is matched to master feed Soy, so Soy is the feed the test
            ' later expects to change.
            oMaster.SelectedIndex = oMaster.FindString("Soy")
            For Each oRow As DataGridViewRow In CType(Field(oForm, "grdFeedsImported"), DataGridView).Rows
                oRow.Cells("Transfer").Value = True
            Next
            ' Accept must finish without showing any dialog.
            Assert.Empty(Answered(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick()))
        End Using
        ' Soy takes the imported 21.5 while Corn keeps the 10 from the constructor, so the import
        ' reached only the chosen feed.
        Assert.Equal({21.5, 10.0}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Soy'")), CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'"))})
    End Sub

    <Fact>
    Public Sub UserFeedbank_FeedsSavedThenOneDeleted()
        Dim oFeedbank As New cFeedbank, i As Integer
        Assert.True(oFeedbank.CreateFeedbank(i, "Farm"), oFeedbank.ErrorMessage)
        Using oForm As New TalriLio.frmUserFeedbank
            oForm.Show()
            Dim oBanks As CheckedListBox = CType(Field(oForm, "chkFeedbanks"), CheckedListBox)
            ' Farm is ticked before the search runs, ahead of the transfer and save.
            oBanks.SetItemChecked(oBanks.Items.IndexOf("Farm"), True)
            Search(oForm)
            ' Corn's box clicked.
            MouseClick(CType(Field(oForm, "grdMasterFeeds"), DataGridView).Rows(0).Cells("Select"))
            CType(Field(oForm, "btnTransferToUserFB"), Button).PerformClick()
            ' FeedsIn reads Farm back through cFeed_UserFeedBank and expects the one transferred
            ' feed.
            Assert.Equal({"MessageBoxForm[Feeds saved.]"}, Answered(Sub() CType(Field(oForm, "btnSave"), Button).PerformClick()))
            Assert.Equal(1L, FeedsIn("Farm"))
            ' The saved row selected and deleted with the Delete key: the grid gets the key's message.
            Dim oSelected As DataGridView = CType(Field(oForm, "grdSelectedFeeds"), DataGridView)
            oSelected.Rows(0).Selected = True
            ' &H100 is the Windows key-down message, with Keys.Delete as its key. It goes straight
            ' to the grid's WndProc, so the grid handles it like a real key press. The single
            ' dialog it raises is answered Yes.
            Assert.Single(Answered(Sub() GetType(Control).GetMethod("WndProc", AnyMember).Invoke(oSelected, {Message.Create(oSelected.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)}), Sub(f) Reply(f, DialogResult.Yes)))
            Assert.Equal(0, oSelected.RowCount)
        End Using
        ' The row is gone from the feedbank file as well as from the grid.
        Assert.Equal(0L, FeedsIn("Farm"))
    End Sub

    ' Two composites of Corn saved to a user feedbank in one save, each committed on its own.
    <Fact>
    Public Sub UserFeedbank_TwoCompositesSaved()
        Dim oFeedbank As New cFeedbank, oComposites As New cComposite_UserFeedbank, oBanks As New DataTable, i, iComp, iFeed As Integer
        Assert.True(oFeedbank.CreateFeedbank(i, "Farm"), oFeedbank.ErrorMessage)
        oBanks.Columns.Add("Feedbank")
        oBanks.Rows.Add("Farm")
        ' The target feedbanks are passed as a one-column table named Feedbank, the same shape
        ' FeedsIn builds.
        oComposites.FeedbanksToGetComposites = oBanks
        For Each sMix As String In {"MixA", "MixB"}
            Assert.True(oComposites.AddComposite(iComp, sMix, "M1", sMix & "1", cCompany.CompanyId), oComposites.ErrorMessage)
            Assert.True(oComposites.AddFeedInComposite(iComp, iFeed, "Corn", "M1", "Corn1"), oComposites.ErrorMessage)
            oComposites.CompositeChemicalComponent(iComp) = New cFeedChemicalComponent
        Next
        Assert.True(oComposites.SaveCompositeDetails(), oComposites.ErrorMessage)
        ' This switches the shared cInit.Database path to Farm's own file, taken from
        ' FeedbankPath(i - 1), so the Query below counts that file's rows.
        cInit.Database.MDBPath = oFeedbank.FeedbankPath(i - 1)
        ' Each composite has one feed, so two rows mean both were committed.
        Assert.Equal(2L, CLng(Query("SELECT COUNT(*) FROM CompositeFeeds")))
    End Sub

    ' Of MixA's feeds, Corn fails to be saved to the first of two feedbanks (a Chemical_III row of it is
    ' left there) and Soy does not: MixA is rolled back there while MixB is kept, and the save, which
    ' goes on to the second feedbank, reports the failure.
    <Fact>
    Public Sub UserFeedbank_CompositeWithAFailingFeedRolledBack()
        Dim oFeedbank As New cFeedbank, oComposites As New cComposite_UserFeedbank, oBanks As New DataTable, i, iComp, iFeed As Integer
        oBanks.Columns.Add("Feedbank")
        For Each sBank As String In {"Farm", "Farm2"}
            Assert.True(oFeedbank.CreateFeedbank(i, sBank), oFeedbank.ErrorMessage)
            oBanks.Rows.Add(sBank)
        Next
        oComposites.FeedbanksToGetComposites = oBanks
        For Each sMix As String In {"MixA", "MixB"}
            Assert.True(oComposites.AddComposite(iComp, sMix, "M1", sMix & "1", cCompany.CompanyId), oComposites.ErrorMessage)
            For Each sFeed As String In If(sMix = "MixA", {"Corn", "Soy"}, {"Corn"})
                Assert.True(oComposites.AddFeedInComposite(iComp, iFeed, sFeed, "M1", sFeed & "1"), oComposites.ErrorMessage)
            Next
            oComposites.CompositeChemicalComponent(iComp) = New cFeedChemicalComponent
        Next
        ' The master path is kept so it can be restored before the save, and Farm's path is read
        ' from UserFeedbankDetails.
        Dim sMaster As String = cInit.Database.MDBPath, sFarm As String = CStr(Query("SELECT Feedbank_Path FROM UserFeedbankDetails WHERE Feedbank_Name='Farm'"))
        cInit.Database.MDBPath = sFarm
        ' This row sits in Farm ahead of the save and matches MixA's Corn. Saving that feed to
        ' Farm then fails, as the test's comment describes.
        Query("INSERT INTO CompositeFeeds_Chemical_III VALUES ('" & cCompany.CompanyId & "', 'MixA1', 'M1', 'MixA', '" & cCompany.CompanyId & "', 'Corn1', 'Corn', 'M1')")
        cInit.Database.MDBPath = sMaster
        ' The save returns False because of Farm's failure, even though it goes on to Farm2.
        Assert.False(oComposites.SaveCompositeDetails())
        cInit.Database.MDBPath = sFarm
        ' group_concat joins every row into one string. "MixB Corn" alone means both of MixA's
        ' rows, Corn and Soy, were rolled back.
        Assert.Equal("MixB Corn", Query("SELECT group_concat(CompositeName || ' ' || FeedName) FROM CompositeFeeds"))
    End Sub

    ' A feedbank at version 9 with Biotin and Choline not yet scaled is checked while its composite table is missing,
    ' so the upgrade's second update fails; checked again once the table is back, its Biotin 0.5 is scaled once.
    <Fact>
    Public Sub UserFeedbank_UpgradeRunAgainAfterFailure_ScalesBiotinOnce()
        Dim oFeedbank As New cFeedbank, i As Integer
        Assert.True(oFeedbank.CreateFeedbank(i, "Farm"), oFeedbank.ErrorMessage)
        ' A separate cDatabase is opened on Farm's file with the user feedbank password, apart
        ' from cInit.Database.
        Dim oDb As New PriroZo.cDatabase With {.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access, .MDBPath = CStr(Query("SELECT Feedbank_Path FROM UserFeedbankDetails WHERE Feedbank_Name='Farm'")), .DatabasePassword = mGlobal.gsUserFeedbankPassword}
        ' Exec is True only when the connection opens, the statement returns Nothing and ErrorMsg
        ' stays empty.
        Dim Exec = Function(sSql As String) oDb.OpenConnection() AndAlso oDb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql) Is Nothing AndAlso oDb.ErrorMsg = ""
        ' The steps drop the update markers, set the version to 9, add Corn's Biotin 0.5 and hide
        ' the composite table. AndAlso stops at the first failing step, leaving its ErrorMsg as
        ' the assertion text.
        Assert.True(Exec("DELETE FROM DBInfo WHERE DBKey IN ('Biotin Updated', 'Cholin Updated')") AndAlso Exec("DELETE FROM Feedbank_Properties") AndAlso Exec("INSERT INTO Feedbank_Properties (Feedbank_Version) VALUES (9)") AndAlso
            Exec("INSERT INTO Feeds_Chemical (FeedName, Biotin) VALUES ('Corn', 0.5)") AndAlso Exec("ALTER TABLE CompositeFeeds_Chemical RENAME TO CompositeFeeds_Old"), oDb.ErrorMsg)
        ' The connection is closed before the form opens the same file.
        oDb.CloseConnection()
        Using oForm As New TalriLio.frmUserFeedbank
            oForm.Show()
            Dim oBanks As CheckedListBox = CType(Field(oForm, "chkFeedbanks"), CheckedListBox)
            ' Ticking Farm runs the check. Exactly one dialog is expected, from the failed update.
            Assert.Single(Answered(Sub() oBanks.SetItemChecked(oBanks.Items.IndexOf("Farm"), True)))
            ' Exec reopens the connection itself to rename the table back.
            Assert.True(Exec("ALTER TABLE CompositeFeeds_Old RENAME TO CompositeFeeds_Chemical"), oDb.ErrorMsg)
            oDb.CloseConnection()
            ' The second tick reruns the check and must show no dialog.
            Assert.Empty(Answered(Sub() oBanks.SetItemChecked(oBanks.Items.IndexOf("Farm"), True)))
        End Using
        Assert.True(oDb.OpenConnection(), oDb.ErrorMsg)
        ' 0.5 becoming 5000 is one factor of 10000. Scaling twice would have given 50000000.
        Assert.Equal(5000.0, CDbl(oDb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, "SELECT Biotin FROM Feeds_Chemical WHERE FeedName = 'Corn'")))
        oDb.CloseConnection()
    End Sub

    ' The number of feeds the user feedbank holds, as the program reads them.
    Private Shared Function FeedsIn(ByVal sFeedbank As String) As Long
        ' The feedbank name is wrapped in the one-column Feedbank table that cFeed_UserFeedBank
        ' reads.
        Dim oUserFeeds As New cFeed_UserFeedBank, oTable As New DataTable
        oTable.Columns.Add("Feedbank")
        oTable.Rows.Add(sFeedbank)
        oUserFeeds.FeedbanksToGetFeeds = oTable
        ' If the read fails, the calling test fails here rather than getting a count.
        Assert.True(oUserFeeds.GetFeedDetails())
        Return oUserFeeds.NoOfFeedsInUserFeedBank
    End Function

    ' Two feeds in one standard file: the fat and TFA readings of the first must not reach the second.
    <Fact>
    Public Sub ImportAnalysis_ReadingsStayWithTheirFeed()
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        ' Hay carries Fat_EE 5 and TFA 3. Silage, the second sample, carries only CP 21.5.
        File.WriteAllText(sXml, "<Standard_XML_Data><Report_Header/><Sample_Data><Lab_Name Value=""Other""/><Sample_No Value=""S1""/><Name Value=""Hay""/><Fat_EE Value=""5""/><TFA Value=""3""><Note Value=""0""/></TFA></Sample_Data>" & _
            "<Sample_Data><Lab_Name Value=""Other""/><Sample_No Value=""S2""/><Name Value=""Silage""/><CP Value=""21.5""><Note Value=""0""/></CP></Sample_Data></Standard_XML_Data>")
        Dim oImport As New cImportFeedAnalysis
        oImport.FileToImport = sXml
        Assert.True(oImport.LoadAnalysisFile(), oImport.ErrorMessage)
        ' For a feed index, this lists every imported component as "name=value", up to
        ' NoOfChemicalComponenets of them.
        Dim Components = Function(iFeed As Integer) Enumerable.Range(0, oImport.NoOfChemicalComponenets(iFeed)).Select(Function(i) oImport.ImportedChemicalComponent(iFeed, i) & "=" & oImport.ImportedChemicalComponentValue(iFeed, i)).ToArray()
        ' TFA_EE 60 matches 3 / 5 × 100, TFA taken as a share of EE, while TFA_DM keeps the raw 3.
        Assert.Equal({"EE=5", "TFA_EE=60", "TFA_DM=3"}, Components(0))
        ' Any EE or TFA entry here would mean Hay's readings had reached Silage.
        Assert.Equal({"CP=21.5"}, Components(1))
    End Sub
End Class
