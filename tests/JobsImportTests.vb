Imports System.IO
Imports Xunit
Imports LanriVex

' Feed data and prices imported through frmImportData (unmatched feeds through frmMissingFeeds)
' and one mill's prices through frmSingleMillImportPriceCSV, on JobSetup's start-up with a default mill M1 and
' master feeds Corn (source SCorn, price 100) and Soy (SSoy).
Public Class JobsImportTests
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ji" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        StartJobs()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer
        For Each sFeed As String In {"Corn", "Soy"}
            oFeeds.AddFeed(i, sFeed, "S" & sFeed, "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.FeedPrice(i) = 100
            oFeeds.FeedChemicalComponent(i).General_DM = 80
            oFeeds.FeedChemicalComponent(i).Protine_CP = 10
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    Private Shared Function Master() As cFeed_Master
        Master = New cFeed_Master With {.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank}
        Assert.True(Master.GetFeedDetails(), Master.ErrorMessage)
    End Function

    ' Picks mill M1 in frmImportData's mill list, which adds its column (6) to the grid, and ticks the first feed there.
    Private Shared Function AddMillM1(ByVal oForm As Form) As DataGridView
        Dim oMills As CheckedListBox = Field(oForm, "chklstMills")
        oMills.SetItemChecked(oMills.Items.IndexOf("M1"), True)
        oMills.SelectedItem = "M1"
        AddMillM1 = Field(oForm, "grdFeedsImported")
        Click(AddMillM1.Rows(1).Cells(6))
    End Function

    ' Shows frmImportData and loads the test folder's feeds.XML with the mapping map.FBM.
    Private Sub LoadXML(ByVal oForm As Form)
        oForm.Show()
        Field(oForm, "optXML").Checked = True
        Field(oForm, "lblSelectedFile").Text = Path.Combine(msDir, "feeds.XML")
        Field(oForm, "lblMappingFile").Text = Path.Combine(msDir, "map.FBM")
        Assert.Empty(Answered(Sub() Invoke(oForm, "btnLoad_Click")))
    End Sub

    ' An XML file of Corn (matching master Corn by its code) and Wheat (matching none) imported at mill M1
    ' with a mapping CP = 2 x the file's CP; Wheat is given Soy's values in frmMissingFeeds and added as a new feed.
    <Fact>
    Public Sub FeedData_ImportedFromXMLWithMissingFeed()
        Dim sIngredients As String = String.Concat({"Corn", "Wheat"}.Select(Function(s, i) "<Ingredient><IngredientCode>S" & s & "</IngredientCode><IngredientDescription>" & s & "</IngredientDescription><PlantCode>M1</PlantCode><NutrientAnalysisList><NutrientAnalysis itemNumber=""1""><NutrientCode>CP</NutrientCode><NutAnalysis><Value>" & (6 + i) & "</Value><Units>%</Units></NutAnalysis></NutrientAnalysis></NutrientAnalysisList></Ingredient>"))
        File.WriteAllText(Path.Combine(msDir, "feeds.XML"), "<?xml version=""1.0""?><FormulationML><IngredientList>" & sIngredients & "</IngredientList></FormulationML>")
        File.WriteAllText(Path.Combine(msDir, "map.FBM"), "CP|CP|%|*2|" & mGlobal.GetLangString(29))
        Using oForm As New TalriLio.frmImportData
            LoadXML(oForm)
            Dim oGrid As DataGridView = AddMillM1(oForm)
            Assert.Equal({"frmMissingFeeds[]", "frmLookup[]"}, Answered(Sub() Invoke(oForm, "lnklblMissMatch_LinkClicked", Nothing, Nothing),
                Sub(f)
                    If TypeOf f Is TalriLio.frmMissingFeeds Then
                        Invoke(f, "grdFeedLibrary_CellClick", Nothing, New DataGridViewCellEventArgs(6, 0))
                        Invoke(f, "btnAccept_Click")
                    Else
                        Dim oLookup As DataGridView = Field(f, "grdLookup")
                        oLookup(Field(f, "miSelect"), oLookup.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "Soy".Equals(c.Value))).Index).Value = True
                        Invoke(f, "btnAccept_Click")
                    End If
                End Sub))
            Click(oGrid(6, 2))
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        End Using
        Dim oMaster As cFeed_Master = Master()
        Assert.Equal({"Corn 12", "Soy 10", "Wheat 14"}, Enumerable.Range(0, 3).Select(Function(i) oMaster(i) & " " & oMaster.FeedChemicalComponent(i).Protine_CP))
    End Sub

    ' Prices alone from an XF1 price file (no feed file): Corn's 0.25 per kg saved as 250 per tonne.
    <Fact>
    Public Sub Prices_ImportedFromXF1PriceFile()
        File.WriteAllText(Path.Combine(msDir, "price.TXT"), "IPM1      SCorn" & "0.25".PadLeft(12) & "0".PadLeft(12) & "Y" & "0".PadLeft(12))
        Using oForm As New TalriLio.frmImportData
            oForm.Show()
            Field(oForm, "optXF1").Checked = True
            Field(oForm, "lblSelectedFile").Text = ""
            Field(oForm, "lblSelectedPricefile").Text = Path.Combine(msDir, "price.TXT")
            Field(oForm, "cboPriceUnit").SelectedIndex = mGlobal.PricingUnit.Unit_PerKg
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnLoad_Click")))
            AddMillM1(oForm)
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        End Using
        Assert.Equal(250.0F, Master().FeedPrice(0))
    End Sub

    ' A price for Corn at the default mill M1 read from a CSV (feed name, price per tonne) and saved.
    <Fact>
    Public Sub SingleMillPrices_ImportedFromCSV()
        File.WriteAllLines(Path.Combine(msDir, "prices.csv"), {"Corn,250", "Wheat,90"})
        Using oForm As New TalriLio.frmSingleMillImportPriceCSV
            oForm.Show()
            Field(oForm, "cboPriceUnit").SelectedIndex = mGlobal.PricingUnit.Unit_PerTonne
            Field(oForm, "lblSelectedFile").Text = Path.Combine(msDir, "prices.csv")
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnLoad_Click")))
            Dim oGrid As DataGridView = Field(oForm, "grdFeedPriceImported")
            Assert.Equal(2, oGrid.RowCount)
            Click(oGrid(3, 1))
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnAccept_Click")))
        End Using
        Dim oMaster As cFeed_Master = Master()
        Assert.Equal({250.0F, 100.0F}, {oMaster.FeedPrice(0), oMaster.FeedPrice(1)})
    End Sub

    ' Wheat (no master match) given Soy in frmMissingFeeds, then the close answered Cancel: the form stays open;
    ' No then closes it.
    <Fact>
    Public Sub MissingFeeds_CancelledCloseKeepsFormOpen()
        File.WriteAllText(Path.Combine(msDir, "feeds.XML"), "<FormulationML><IngredientList><Ingredient><IngredientCode>SWheat</IngredientCode><IngredientDescription>Wheat</IngredientDescription><PlantCode>M1</PlantCode></Ingredient></IngredientList></FormulationML>")
        File.WriteAllText(Path.Combine(msDir, "map.FBM"), "CP|CP|%|*2|" & mGlobal.GetLangString(29))
        Using oImport As New TalriLio.frmImportData
            LoadXML(oImport)
            Using oForm As New TalriLio.frmMissingFeeds With {.ImportData = Field(oImport, "moImportData")}
                oForm.Show()
                Assert.Single(Answered(Sub() Invoke(oForm, "grdFeedLibrary_CellClick", Nothing, New DataGridViewCellEventArgs(6, 0)), Sub(f)
                    Dim oLookup As DataGridView = Field(f, "grdLookup")
                    oLookup(Field(f, "miSelect"), oLookup.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "Soy".Equals(c.Value))).Index).Value = True
                    Invoke(f, "btnAccept_Click")
                End Sub))
                Assert.Single(Answered(Sub() oForm.Close(), Sub(f) Reply(f, DialogResult.Cancel, Nothing, "Cancel")))
                Assert.False(oForm.IsDisposed)
                Assert.Single(Answered(Sub() oForm.Close(), Sub(f) Reply(f, DialogResult.No, Nothing, "No")))
                Assert.True(oForm.IsDisposed)
            End Using
        End Using
    End Sub
End Class
