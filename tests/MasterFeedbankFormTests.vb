Imports System.IO
Imports Xunit
Imports LanriVex

' The master feedbank form (frmMasterFeedbank) worked as a user does under Mono, on JobSetup's start-up with
' three feeds at the default mill M1 (DM 90, CP 10) of the types library feeds carry, saved with no price date.
Public Class MasterFeedbankFormTests
    Private Shared Sub Press(ByVal oForm As Form, ByVal sButton As String)
        Assert.Empty(Answered(Sub() CType(Field(oForm, sButton), Button).PerformClick()))
    End Sub

    ' Answers one of the form's dialogs: its box sCheck ticked (if given), oValue put in sControl, then Accept.
    Private Shared Sub Accept(ByVal oDialog As Form, ByVal sCheck As String, ByVal sControl As String, ByVal oValue As Object)
        If sCheck <> "" Then CType(Field(oDialog, sCheck), CheckBox).Checked = True
        If TypeOf oValue Is Date Then CType(Field(oDialog, sControl), DateTimePicker).Value = CDate(oValue) Else CType(Field(oDialog, sControl), TextBox).Text = CStr(oValue)
        CType(Field(oDialog, "btnAccept"), Button).PerformClick()
    End Sub

    ' JobSetup's start-up with the three feeds Corn, Cornmeal and Soy saved at M1.
    Private Shared Sub AddFeeds()
        StartJobs()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer
        For Each sFeed As String In {"Corn", "Cornmeal", "Soy"}
            oFeeds.AddFeed(i, sFeed, sFeed & "1", "M1")
            oFeeds.FeedType(i) = If(sFeed = "Soy", "Plant Protein", "Energy")
            oFeeds.FeedChemicalComponent(i).Protine_CP = 10
            oFeeds.FeedChemicalComponent(i).General_DM = 90
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    <Fact>
    Public Sub MasterFeedbank_SearchedEditedPastedNotedDatedDeletedAndListed()
        AddFeeds()
        Dim sList As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat")
        Using oForm As New TalriLio.frmMasterFeedbank
            oForm.Show()
            ' Mill M1 and every feed type ("All") ticked, feeds named like "Corn" searched.
            Dim oMills As CheckedListBox = CType(Field(oForm, "chklistMill"), CheckedListBox), oTypes As CheckedListBox = CType(Field(oForm, "chklistFeedtype"), CheckedListBox)
            oMills.SetItemChecked(oMills.Items.IndexOf("M1"), True)
            oTypes.SetItemChecked(0, True)
            oTypes.SelectedIndex = 0
            CType(Field(oForm, "cmbSearchIn"), ComboBox).SelectedIndex = 0
            CType(Field(oForm, "txtSearchFor"), TextBox).Text = "Corn"
            Press(oForm, "btnSearch")
            Dim oGrid As DataGridView = CType(Field(oForm, "grdMasterFeeds"), DataGridView)
            Assert.Equal({"Corn|10", "Cornmeal|10"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Name").Value & "|" & r.Cells("CP").Value))
            ' Corn's CP typed in and saved; Corn copied, pasted as a new feed renamed Corn2, and saved.
            TypeIn(oGrid, 0, oGrid.Columns("CP").Index, "17.25")
            Press(oForm, "btnSave")
            Click(oGrid.Rows(0).Cells("Select"))
            Press(oForm, "btnCopy")
            Press(oForm, "btnPaste")
            TypeIn(oGrid, 1, oGrid.Columns("Name").Index, "Corn2")
            Press(oForm, "btnSave")
            ' A note and a sample submission date from Corn's cells, every feed's last update date, then saved.
            Assert.Single(Answered(Sub() Click(oGrid.Rows(0).Cells("Notes")), Sub(f) Accept(f, "", "txtNotes", "Bought in May")))
            Assert.Single(Answered(Sub() Click(oGrid.Rows(0).Cells("SubmissionDates")), Sub(f) Accept(f, "chkSampleSubmissionDate", "dtpSubmissionDate", #5/2/2024#)))
            Assert.Single(Answered(Sub() CType(Field(oForm, "btnUpdateDates"), Button).PerformClick(), Sub(f) Accept(f, "chkLastUpdatedDate", "dtpLastUpdatedDate", #6/3/2024#)))
            Press(oForm, "btnSave")
            ' Cornmeal picked and deleted after the form's question; the grid is filled again.
            Click(oGrid.Rows(2).Cells("Select"))
            Assert.Single(Answered(Sub() CType(Field(oForm, "btnDelete"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.Yes)))
            Assert.Equal({"Corn", "Corn2"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Name").Value)))
            ' Corn picked and the feed list saved.
            Click(oGrid.Rows(0).Cells("Select"))
            Assert.Single(Answered(Sub() CType(Field(oForm, "btnSaveList"), Button).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sList, "Save")))
        End Using
        Assert.Equal({17.25, 17.25}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'")), CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn2'"))})
        Assert.Equal({" Bought in May", "05/02/2024", "06/03/2024"}, {CStr(Query("SELECT Notes FROM Feeds WHERE Name='Corn'")), CDate(Query("SELECT LabSubmissionDate FROM Feeds WHERE Name='Corn'")).ToString("MM/dd/yyyy"), CDate(Query("SELECT LastUpdateDate FROM Feeds WHERE Name='Corn2'")).ToString("MM/dd/yyyy")})
        Assert.Equal(0L, CLng(Query("SELECT COUNT(*) FROM Feeds WHERE Name='Cornmeal'")))
        Assert.Equal({"Corn,Corn1,M1", ""}, File.ReadAllLines(sList))
    End Sub

    ' With ADF's limit lowered to 50, the first feed's peNDF of 60 (its own limit 100) typed in and saved, then the row
    ' copied: neither the cell's check nor the copy's holds it against ADF's limit.
    <Fact>
    Public Sub MasterFeedbank_PeNDFCheckedAgainstItsOwnLimit()
        AddFeeds()
        Dim oCHO = cChemicalComponent.CHO_ChemicalComponents, oADF = oCHO(cChemicalCompEnum.CHO_ADF), fMax As Single = oADF.MaxLimit
        oADF.MaxLimit = 50
        oCHO(cChemicalCompEnum.CHO_ADF) = oADF
        Try
            Using oForm As New TalriLio.frmMasterFeedbank
                oForm.Show()
                Dim oMills As CheckedListBox = CType(Field(oForm, "chklistMill"), CheckedListBox), oTypes As CheckedListBox = CType(Field(oForm, "chklistFeedtype"), CheckedListBox)
                oMills.SetItemChecked(oMills.Items.IndexOf("M1"), True)
                oTypes.SetItemChecked(0, True)
                oTypes.SelectedIndex = 0
                Press(oForm, "btnSearch")
                Dim oGrid As DataGridView = CType(Field(oForm, "grdMasterFeeds"), DataGridView)
                Assert.Empty(Answered(Sub()
                                          TypeIn(oGrid, 0, oGrid.Columns(TalriLio.mGlobal.GetLangString(712)).Index, "60")
                                          CType(Field(oForm, "btnSave"), Button).PerformClick()
                                          Click(oGrid.Rows(0).Cells("Select"))
                                      End Sub))
                Press(oForm, "btnCopy")
                Assert.True(CType(Field(oForm, "btnPaste"), Button).Enabled)
            End Using
        Finally
            oADF.MaxLimit = fMax
            oCHO(cChemicalCompEnum.CHO_ADF) = oADF
        End Try
    End Sub
End Class
