Imports System.IO
Imports Xunit
Imports LanriVex

' LanriVex's own classes on cInit.Database, an Access file kept by the Jet OLE DB stand-in.
Public Class LanriVexTests
    Implements IDisposable
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "lv" & Guid.NewGuid().ToString("N"))).FullName

    Private Shared ReadOnly msDbDir As String = Path.Combine(Path.GetDirectoryName(GetType(LanriVexTests).Assembly.Location), "Database")

    ' A copy of the shipped sample master, with one user and one default mill.
    Public Sub New()
        cLangInitialize.ProgramID = "AMTSDLL"
        cLangInitialize.LanguageFilePath = Path.Combine(Path.GetDirectoryName(msDbDir), "LanguageFile")
        cInit.ApplicationPath = msDir
        cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
        cInit.Database.MDBPath = Path.Combine(msDir, "master.jalnenex_mfb")
        File.Copy(Path.Combine(msDbDir, "Master Feedbank_SampleData.jalnenex_mfb"), cInit.Database.MDBPath)
        Exec("INSERT INTO Users VALUES ('ann', '', 'A', '')", "INSERT INTO Mills VALUES ('M1', 'Mill 1', 1, True, True)")
        Assert.True(cProgramSettings.GetProgramSettings())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cInit.Database.CloseConnection()
        Directory.Delete(msDir, True)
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

    ' Two master feeds through cFeed_Master: Corn (DM 40, CP 10) and Soy (DM 90, CP 20).
    Private Shared Function SaveFeeds() As cFeed_Master
        SaveFeeds = New cFeed_Master
        For Each oFeed In {Tuple.Create("Corn", 40.0F, 10.0F), Tuple.Create("Soy", 90.0F, 20.0F)}
            Dim iIndex As Integer
            Assert.True(SaveFeeds.AddFeed(iIndex, oFeed.Item1, "S" & oFeed.Item1, "M1"), SaveFeeds.ErrorMessage)
            SaveFeeds.FeedChemicalComponent(iIndex).General_DM = oFeed.Item2
            SaveFeeds.FeedChemicalComponent(iIndex).Protine_CP = oFeed.Item3
            SaveFeeds.FeedChemicalComponent(iIndex).General_Calibrate_Starch = 2
            SaveFeeds.IsFeedEdited(iIndex) = True
        Next
        Assert.True(SaveFeeds.SaveFeedDetails(), SaveFeeds.ErrorMessage)
    End Function

    ' Saved feeds are in all their tables; edited, a feed keeps the values not edited; deleted, its Feeds
    ' and Feeds_Data_3 rows go (Access relations are left to remove the others).
    <Fact>
    Public Sub MasterFeed_AddedEditedSavedAndDeleted()
        SaveFeeds()
        Assert.Equal(10.0, CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn' AND SourceID='SCorn' AND Mill_ID='M1'")))
        Dim oFeeds As New cFeed_Master With {.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank}
        Assert.True(oFeeds.GetFeedDetails(), oFeeds.ErrorMessage)
        Assert.Equal("Corn", oFeeds(0))
        oFeeds.FeedChemicalComponent(0).Protine_CP = 11
        oFeeds.IsFeedEdited(0) = True
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        Assert.Equal({11.0, 2.0, 20.0}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'")), CDbl(Query("SELECT Calibrate_Starch FROM Feeds_Data_2 WHERE Name='Corn'")), CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Soy'"))})
        Assert.True(oFeeds.DeleteMasterFeeds("Corn", "SCorn", "M1"), oFeeds.ErrorMessage)
        Assert.Equal({0, 0, 1}, {CInt(Query("SELECT COUNT(*) FROM Feeds WHERE Name='Corn'")), CInt(Query("SELECT COUNT(*) FROM Feeds_Data_3 WHERE Name='Corn'")), CInt(Query("SELECT COUNT(*) FROM Feeds"))})
    End Sub

    ' Of two edited feeds, the one whose lab name is longer than the column takes fails to be set,
    ' whether it comes after a saved feed or before one: the other is saved, and the failing one
    ' keeps its stored rows and values.
    <Fact>
    Public Sub MasterFeeds_OneFailingToBeSetKeepsItsStoredRows()
        SaveFeeds()
        Dim oFeeds As New cFeed_Master With {.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank}
        Assert.True(oFeeds.GetFeedDetails(), oFeeds.ErrorMessage)
        For Each iFailing As Integer In {1, 0}
            oFeeds.FeedLab(iFailing) = New String("L"c, 300)
            oFeeds.FeedLab(1 - iFailing) = "Lab A"
            For i As Integer = 0 To 1
                oFeeds.FeedChemicalComponent(i).Protine_CP += 1
                oFeeds.IsFeedEdited(i) = True
            Next
            oFeeds.SaveFeedDetails()
        Next
        Assert.Equal({11.0, 22.0}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'")), CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Soy'"))})
        Assert.Equal("Lab A Lab A", Query("SELECT Lab FROM Feeds WHERE Name='Corn'") & " " & Query("SELECT Lab FROM Feeds WHERE Name='Soy'"))
    End Sub

    ' A feed type that a feed holds is not deleted; one that no feed holds is.
    <Fact>
    Public Sub FeedType_DeletedOnlyWhenNoFeedHoldsIt()
        Exec("INSERT INTO Feeds (Name, SourceID, Mill_ID, FeedType) VALUES ('Corn', 'SCorn', 'M1', 'Energy')")
        Dim oTypes As New cFeedTypes
        Assert.False(oTypes.DeleteFeedType("Energy"))
        Assert.True(oTypes.DeleteFeedType("Fat"), oTypes.ErrorMessage)
        Assert.Equal({1, 0}, {CInt(Query("SELECT COUNT(*) FROM FeedType WHERE FeedType='Energy'")), CInt(Query("SELECT COUNT(*) FROM FeedType WHERE FeedType='Fat'"))})
    End Sub

    ' The composite form's steps: Mix is 60:40 on DM of Corn (DM 40) and Soy (DM 90), saved.
    Private Shared Function SaveMix() As cComposite_Master
        SaveFeeds()
        SaveMix = New cComposite_Master
        Dim iComp, iFeed As Integer
        SaveMix.GetComposites(False)
        Assert.True(SaveMix.AddComposite(iComp, "Mix", "M1", "SMix"), SaveMix.ErrorMessage)
        For Each sFeed As String In {"Corn", "Soy"}
            Assert.True(SaveMix.AddFeedInComposite(iComp, iFeed, sFeed, "M1", "S" & sFeed), SaveMix.ErrorMessage)
            SaveMix.FeedAmount_DM(iComp, iFeed) = If(sFeed = "Corn", 60, 40)
        Next
        SaveMix.TotalCompositeAmount_FED = 100
        SaveMix.CalculationMode = cComposite_Master.CalculationAsPer.AsDM
        SaveMix.CalculatePercentValues(iComp)
        SaveMix.DoConversion(cComposite_Master.CalculationAsPer.AsFed)
        SaveMix.IsCompositeEdited(iComp) = True
        Assert.True(SaveMix.SaveComposites(), SaveMix.ErrorMessage)
    End Function

    ' 60:40 on DM is 150:44.4 as fed, 77.1%:22.9%; the mix, saved as a feed too, has DM 51.43 and CP 14.
    <Fact>
    Public Sub Composite_DMAndAsFedCalculatedAndSaved()
        Assert.Equal(77.14, SaveMix().FeedPercentageValue_AsFed(0, 0), 2)
        Assert.Equal(60.0, CDbl(Query("SELECT Percentage FROM Composite_Feeds_Data WHERE Name='Mix' AND FeedName='Corn'")), 3)
        Assert.Equal("Composite", Query("SELECT FeedType FROM Feeds WHERE Name='Mix'"))
        Assert.Equal({51.43, 14.0}, {Math.Round(CDbl(Query("SELECT DM FROM Feeds_Data_1 WHERE Name='Mix'")), 2), Math.Round(CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Mix'")), 2)})
    End Sub

    ' The saved mix, read back as the export form does, is written as XML with its mill's plant code and DM shares.
    <Fact>
    Public Sub Composites_ExportedToXML()
        SaveMix()
        Dim oMixes As New cComposite_Master With {.TotalCompositeAmount_FED = 2000} ' the default batch weight
        Assert.True(oMixes.GetComposites(False), oMixes.ErrorMessage)
        Dim oExport As New cImportExportComposites With {.FileToExport = Path.Combine(msDir, "mix.xml"), .TypeOfExport = mGlobal.ImportExportData.XML, .MasterComposites = oMixes}
        Assert.True(oExport.ExportComposites(), oExport.ErrorMessage)
        Dim oMix As XElement = XDocument.Load(Path.Combine(msDir, "mix.xml")).Root.Element("Composite")
        Assert.Equal({"Mix", "SMix", "1"}, {oMix.Element("Name").Value, oMix.Element("Source_ID").Value, oMix.Element("Mill_ID").Value})
        Assert.Equal({"Corn 60", "Soy 40"}, oMix.Element("Feeds").Elements("Feed").Select(Function(o) o.Element("Name").Value & " " & Math.Round(CDbl(o.Element("DM_Per").Value), 2)))
    End Sub

    ' A user feedbank made from the template in the program's default folder; two master feeds transferred into it.
    <Fact>
    Public Sub UserFeedbank_CreatedAndTwoFeedsTransferred()
        mGlobal.gnFeedbankVersion = 18 ' as the start-up sets it
        Dim oMaster As cFeed_Master = SaveFeeds(), oBank As New cFeedbank, iBank As Integer
        cInit.DefaultUserFeedbankPath = Path.Combine(msDbDir, "SAMPLE Feedbank.jalnenex_feedbank")
        Exec("UPDATE ProgramSettings SET SettingValue='" & msDir & "' WHERE SettingID=3")
        Assert.True(oBank.CreateFeedbank(iBank, "Farm"), oBank.ErrorMessage)
        Dim sBank As String = Query("SELECT Feedbank_Path FROM UserFeedbankDetails WHERE Feedbank_Name='Farm'")
        Assert.Equal(msDir & "\Farm.jalnenex_feedbank", sBank)
        Dim oBanks As New DataTable
        oBanks.Columns.Add("Feedbank")
        oBanks.Rows.Add("Farm")
        Dim oUser As New cFeed_UserFeedBank With {.FeedbanksToGetFeeds = oBanks}
        For i As Integer = 0 To 1
            Dim iFeed As Integer
            Assert.True(oUser.AddFeed(iFeed, oMaster.FeedName(i), oMaster.FeedSourceID(i), "M1", cCompany.CompanyId))
            oUser.FeedChemicalComponent(iFeed) = oMaster.FeedChemicalComponent(i)
            oUser.IsFeedEdited(iFeed) = True
        Next
        Assert.True(oUser.SaveFeedDetails(), oUser.ErrorMessage)
        cInit.Database.MDBPath = sBank
        Assert.Equal("Corn Soy", Query("SELECT group_concat(FeedName, ' ') FROM (SELECT FeedName FROM Feeds ORDER BY FeedName)"))
        Assert.Equal(20.0, CDbl(Query("SELECT CP FROM Feeds_Chemical WHERE FeedName='Soy'")))
    End Sub

    ' The user feedbank "Farm", made in the test folder from the shipped sample feedbank, as oUser finds it.
    Private Function CreateFarmFeedbank(ByVal oUser As cFeed_UserFeedBank) As cFeedbank
        mGlobal.gnFeedbankVersion = 18
        Dim oBank As New cFeedbank, iBank As Integer
        cInit.DefaultUserFeedbankPath = Path.Combine(msDbDir, "SAMPLE Feedbank.jalnenex_feedbank")
        Exec("UPDATE ProgramSettings SET SettingValue='" & msDir & "' WHERE SettingID=3")
        Assert.True(oBank.CreateFeedbank(iBank, "Farm"), oBank.ErrorMessage)
        Return Invoke(oUser, "GetUserFeedbankPath", "Farm")
    End Function

    ' Emptying a user feedbank before its refill from the feed list commits its one transaction once.
    <Fact>
    Public Sub UserFeedbank_EmptiedWithOneCommit()
        Dim oUser As New cFeed_UserFeedBank, oFarm As cFeedbank = CreateFarmFeedbank(oUser)
        Assert.True(Invoke(oUser, "DeleteAllFeedsAndcompositeFromUserFeedbank", oFarm))
        Assert.Equal("", oFarm.UserFeedbankConnectionObject(0).ErrorMsg)
    End Sub

    ' An XF1 ingredient matching master Corn by its code (source ID), mapped by nutrient number 1 to CP
    ' through the formula "*2", is saved into Corn at mill M1.
    <Fact>
    Public Sub XF1Import_MappedIntoMasterFeed()
        SaveFeeds()
        File.WriteAllLines(Path.Combine(msDir, "ing.xf1"), {"BIM1      SCorn" & "Corn".PadRight(36) & "    0.5000      1.0000  1        20240115  3 ", "IN  1      6.0000", "EI"})
        File.WriteAllText(Path.Combine(msDir, "map.fbm"), "CP|1|%|*2|" & mGlobal.GetLangString(29))
        Dim oImport As New cImportExportFeeds With {.FilePathToImport = msDir, .FileNameToImport = "ing.xf1", .ImportDataSource = mGlobal.ImportExportData.XF1, .PriceFileToRead = ""}
        Assert.True(oImport.ImportFeeds(), oImport.ErrorMessage)
        Assert.Equal({1, 0}, {oImport.NoOfMatchingFeeds, oImport.NoOfMisMatchingFeeds})
        Assert.True(oImport.AddMillToTransferFeed(0, "M1", False))
        oImport.MappingFileName = Path.Combine(msDir, "map.fbm")
        Assert.True(oImport.MapBrillComponentsToJALNENEXAndImport(), oImport.ErrorMessage)
        Assert.Equal({12.0, 20.0}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'")), CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Soy'"))})
    End Sub

    ' The mix's lock, stored with the mix saved as a feed, reads back as it was saved.
    <Fact>
    Public Sub Composite_LockReadBackAsSaved()
        Dim oSaved As cComposite_Master = SaveMix(), oRead As New cComposite_Master
        Assert.True(oRead.GetComposites(False), oRead.ErrorMessage)
        Assert.Equal(oSaved.IsCompositeLocked(0), oRead.IsCompositeLocked(0))
    End Sub

    ' A feed read back from a user feedbank has its CHO C and protein A rates and its C14:0
    ' digestibility each from its own column.
    <Fact>
    Public Sub UserFeedbank_FeedReadBackWithItsOwnRates()
        mGlobal.gnFeedbankVersion = 18
        Dim oMaster As cFeed_Master = SaveFeeds(), oBank As New cFeedbank, iBank As Integer, iFeed As Integer
        cInit.DefaultUserFeedbankPath = Path.Combine(msDbDir, "SAMPLE Feedbank.jalnenex_feedbank")
        Exec("UPDATE ProgramSettings SET SettingValue='" & msDir & "' WHERE SettingID=3", "INSERT INTO CompanyDetails (CompanyID, CompanyName) VALUES ('TST', 'Test company')")
        Assert.True(cCompany.GetCompanyDetails() AndAlso oBank.CreateFeedbank(iBank, "Farm"), oBank.ErrorMessage)
        Dim oBanks As New DataTable
        oBanks.Columns.Add("Feedbank")
        oBanks.Rows.Add("Farm")
        Dim oUser As New cFeed_UserFeedBank With {.FeedbanksToGetFeeds = oBanks}
        Assert.True(oUser.AddFeed(iFeed, oMaster.FeedName(0), oMaster.FeedSourceID(0), "M1", cCompany.CompanyId))
        With oMaster.FeedChemicalComponent(0)
            .Rates_CHO_A1_kd = 300 : .Rates_CHO_C_kd = 2 : .Rates_PRT_A_kd = 150 : .IDFA_C12_0 = 80 : .IDFA_C14_0 = 70
        End With
        oUser.FeedChemicalComponent(iFeed) = oMaster.FeedChemicalComponent(0)
        oUser.IsFeedEdited(iFeed) = True
        Assert.True(oUser.SaveFeedDetails(), oUser.ErrorMessage)
        Dim oRead As New cFeed_UserFeedBank With {.FeedbanksToGetFeeds = oBanks}
        Assert.True(oRead.GetFeedDetails(), oRead.ErrorMessage)
        With oRead.FeedChemicalComponent(0)
            Assert.Equal({2.0F, 150.0F, 70.0F}, {.Rates_CHO_C_kd, .Rates_PRT_A_kd, .IDFA_C14_0})
        End With
    End Sub

    ' The user feedbank's upgrade on a copy of the shipped sample feedbank, current but for the
    ' step whose DBInfo key sKey is taken out; asSql run on it first. Gives ValidateDBVersion's
    ' result, and its message in sMsg.
    Private Function UpgradeUserFeedbank(ByRef sMsg As String, ByVal sKey As String, ParamArray asSql() As String) As Boolean
        cInit.Database.MDBPath = Path.Combine(msDir, "Farm.jalnenex_feedbank")
        File.Copy(Path.Combine(msDbDir, "SAMPLE Feedbank.jalnenex_feedbank"), cInit.Database.MDBPath)
        Exec({"DELETE FROM DBInfo WHERE DBKey='" & sKey & "'"}.Concat(asSql).ToArray)
        Return New cCheckDBVersion With {.DatabaseToValidate = cInit.Database, .ValidateForUserFeedbank = True}.ValidateDBVersion(sMsg)
    End Function

    ' A step that fails on the database ends the upgrade and is reported, not taken as current.
    <Fact>
    Public Sub UserFeedbankUpgrade_FailingStepReported()
        Dim sMsg As String = ""
        Assert.True(UpgradeUserFeedbank(sMsg, "AlterFeedsTbl")) ' its column is gone already
        Assert.NotEqual("", sMsg)
    End Sub

    ' With no feeds, the composites' DHA and EPA still reach CompositeFeeds_Chemical before their old columns go.
    <Fact>
    Public Sub UserFeedbankUpgrade_CompositeDHAAndEPAKeptWithNoFeeds()
        Dim sMsg As String = "", sKeys As String = "'Src', 'S1', 'M1', 'Mix', 'FSrc', 'F1', 'Corn', 'M1'"
        Assert.False(UpgradeUserFeedbank(sMsg, "AlterDHAEPAC", "ALTER TABLE CompositeFeeds_Chemical_II ADD COLUMN DHA Single", "ALTER TABLE CompositeFeeds_Chemical_II ADD COLUMN EPA Single",
                                         "INSERT INTO CompositeFeeds_Chemical (Source, SourceID, Mill_ID, CompositeName, FeedSource, FeedSourceID, FeedName, FeedMill_ID) VALUES (" & sKeys & ")",
                                         "INSERT INTO CompositeFeeds_Chemical_II (Source, SourceID, Mill_ID, CompositeName, FeedSource, FeedSourceID, FeedName, FeedMill_ID, DHA, EPA) VALUES (" & sKeys & ", 2, 3)"), sMsg)
        Assert.Equal({2.0, 3.0}, {CDbl(Query("SELECT DHA FROM CompositeFeeds_Chemical")), CDbl(Query("SELECT EPA FROM CompositeFeeds_Chemical"))})
    End Sub

    ' The per-TFA step whose DHA reset fails (Soy's DHA may not become 0) though the EPA statements after it would
    ' succeed: the step is reported and Corn keeps its DHA 0.5 and EPA 0.25 for the next run, not converted.
    <Fact>
    Public Sub UserFeedbankUpgrade_PerTFAStepFailingMidwayReportedAndUndone()
        Dim sMsg As String = ""
        Assert.True(UpgradeUserFeedbank(sMsg, "2DHA Updated", "DELETE FROM DBInfo WHERE DBKey='2EPA Updated'",
                                        "CREATE TRIGGER NoZeroDHA BEFORE UPDATE OF DHA ON Feeds_Chemical WHEN NEW.DHA = 0 BEGIN SELECT RAISE(ABORT, 'no'); END",
                                        "INSERT INTO Feeds_Chemical (Source, SourceID, Mill_ID, FeedName, DHA, EPA, TFA_EE, EE) VALUES ('Src', 'S1', 'M1', 'Corn', 0.5, 0.25, 80, 5)",
                                        "INSERT INTO Feeds_Chemical (Source, SourceID, Mill_ID, FeedName, DHA, EPA, TFA_EE, EE) VALUES ('Src', 'S2', 'M1', 'Soy', 1, 1, 0, 4)"))
        Assert.Equal({0.5, 0.25}, {CDbl(Query("SELECT DHA FROM Feeds_Chemical WHERE FeedName='Corn'")), CDbl(Query("SELECT EPA FROM Feeds_Chemical WHERE FeedName='Corn'"))})
    End Sub

    ' Emptying a user feedbank whose composite chemical III table is missing fails at that
    ' delete: the feed deletes before it are rolled back and False is returned.
    <Fact>
    Public Sub UserFeedbank_NotEmptiedWhenACompositeTableDeleteFails()
        Dim oUser As New cFeed_UserFeedBank, oFarm As cFeedbank = CreateFarmFeedbank(oUser)
        With oFarm.UserFeedbankConnectionObject(0)
            Assert.True(.OpenConnection(), .ErrorMsg)
            .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, "INSERT INTO Feeds (FeedName, Source, SourceID, Mill_ID) VALUES ('Corn', 'TST', 'SCorn', 'M1')")
            .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, "DROP TABLE CompositeFeeds_Chemical_III")
            Assert.True(.ErrorMsg = "", .ErrorMsg)
            .CloseConnection()
            Assert.False(Invoke(oUser, "DeleteAllFeedsAndcompositeFromUserFeedbank", oFarm))
            Assert.True(.OpenConnection(), .ErrorMsg)
            Assert.Equal(1, CInt(.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, "SELECT COUNT(*) FROM Feeds")))
            .CloseConnection()
        End With
    End Sub

    ' A feed type saved, then another added and saved, each stored once.
    <Fact>
    Public Sub FeedTypes_SavedOneAfterAnotherStoredOnce()
        Dim oTypes As New cFeedTypes, i As Integer
        Assert.True(oTypes.GetFeedTypes(True) AndAlso oTypes.AddFeedType(i, "Silage") AndAlso oTypes.SaveFeedTypes(), oTypes.ErrorMessage)
        Assert.True(oTypes.AddFeedType(i, "Hay") AndAlso oTypes.SaveFeedTypes(), oTypes.ErrorMessage)
        Assert.Equal({1, 1}, {CInt(Query("SELECT COUNT(*) FROM FeedType WHERE FeedType='Silage'")), CInt(Query("SELECT COUNT(*) FROM FeedType WHERE FeedType='Hay'"))})
    End Sub

    ' A new feed that another save stored first fails and is reported so; a feed added after it
    ' is then saved in all its tables, while the first, tried again, is still reported as failed.
    <Fact>
    Public Sub MasterFeeds_FailedSaveReportedAndNotResent()
        Dim oFeeds As New cFeed_Master, i As Integer
        Assert.True(oFeeds.AddFeed(i, "Corn", "SCorn", "M1"))
        oFeeds.IsFeedEdited(i) = True
        SaveFeeds()
        Assert.False(oFeeds.SaveFeedDetails())
        Assert.True(oFeeds.AddFeed(i, "Oats", "SOats", "M1"))
        oFeeds.IsFeedEdited(i) = True
        Assert.False(oFeeds.SaveFeedDetails())
        Assert.Equal(1, CInt(Query("SELECT COUNT(*) FROM Feeds_Data_3 WHERE Name='Oats'")))
    End Sub

    ' Of two new feeds, Oats fails at its last table (a Default_Jalnenex row of it is there already)
    ' and Rye does not: Oats's header and other rows are rolled back, and the save reports the failure.
    <Fact>
    Public Sub MasterFeeds_NewFeedFailingAtADetailTableRolledBackAndReported()
        Exec("INSERT INTO Default_Jalnenex (Name, SourceID, Mill_ID) VALUES ('Oats', 'SOats', 'M1')")
        Dim oFeeds As New cFeed_Master, i As Integer
        For Each sFeed As String In {"Oats", "Rye"}
            Assert.True(oFeeds.AddFeed(i, sFeed, "S" & sFeed, "M1"))
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.False(oFeeds.SaveFeedDetails())
        Assert.Equal("Rye", Query("SELECT group_concat(Name) FROM Feeds"))
    End Sub

    ' A second Mix under the saved Mix's name, mill and source ID is refused by the table's key: the
    ' save is rolled back and reported as failed, and the rows it holds are written once the old Mix is gone.
    <Fact>
    Public Sub Composite_SaveRolledBack_ReportedAsFailed()
        SaveMix()
        Dim oMix As New cComposite_Master, iComp, iFeed As Integer
        Assert.True(oMix.AddComposite(iComp, "Mix", "M1", "SMix") AndAlso oMix.AddFeedInComposite(iComp, iFeed, "Soy", "M1", "SSoy"), oMix.ErrorMessage)
        oMix.FeedDetails(iComp).FeedPercentageValue_DM(iFeed) = 100
        oMix.IsCompositeEdited(iComp) = True
        Assert.False(oMix.SaveComposites())
        Exec("DELETE FROM Composite_Feeds_Data")
        Assert.True(oMix.SaveComposites(), oMix.ErrorMessage)
        Assert.Equal("Soy", Query("SELECT group_concat(FeedName) FROM Composite_Feeds_Data WHERE Name='Mix'"))
    End Sub
End Class
