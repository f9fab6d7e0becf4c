' Saves feeds into one or more user feed bank databases, deletes single feeds from them, and
' queues composite feeds so their details can be fetched in a separate step. SaveFeedDetails walks
' the feed banks listed in moFeedBanksToGetFeeds. For each bank it either writes the feeds already
' held in this object, or first replaces them with the feeds of the bank's associated master feed
' list. It then hands off to SaveFeedsToEachFeedbank, which writes each feed in its own
' transaction across the Feeds, chemical, characteristics and default-amount tables and collects
' composite feeds into moCompositesToGet. Public methods report failures through msErrorMessage
' and moException rather than throwing, and composites that cannot be fetched are logged for
' ShowLogFile.
Imports System.Text
Imports System.Collections.ObjectModel
Imports PriroZo
Imports PriroZo.cGlobalGen
Imports PriroZo.cException
Imports PriroZo.mCommonGlobals
Imports PriroZo.cDatabase
Imports JalnoVan
Imports JalnoVan.cInit
Imports LanriVex.mGlobal
Imports LanriVex.cFeed


Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

#Region "Variable and Enums declarations"

#End Region


#Region "Overload function SaveFeedDetails"

    ''' <summary>
    ''' Subs To save user details in userfeedbank file.
    ''' </summary>
    Public Function SaveFeedDetails() As Boolean
        ' blRetainSolve is overwritten by each feed bank save and by the composite fetch below, so
        ' the value returned is that of the last step that set it, not a summary of every feed
        ' bank.
        Dim blRetainSolve As Boolean = False
        Dim nColID As Integer = 0
        Dim sSQLFeedString As String = ""
        Dim nFeedBnkID As Integer = 0
        Dim nFeedID As Integer = 0
        ' Slot in this object that AddFeed fills for each master feed; every copied property below
        ' is written at this index, while values are read at nFeedID.
        Dim iCompFeedId As Integer                                              'To add a new feed
        Dim oUserFbnkFeed As UserFeedbankFeeds
        ' Counts feed banks that have no associated feed list, so only the first such bank adds
        ' the heading text to msErrorMessage.
        Dim nCompFeedCounter As Integer = 0

        Try
            ' Cleared at the start so text from an earlier call does not carry over; later steps
            ' only append to it or replace it.
            msErrorMessage = ""
            ' With no feed banks listed, the Else branch calls GetUserFeedbankPath with an empty
            ' name and saves no feeds; only the composite step further down can still run.
            If moFeedBanksToGetFeeds.Rows.Count > 0 Then
                ' Reset once per call; SaveFeedsToEachFeedbank appends one summary block per feed
                ' bank when saving from a feed list.
                msFeedListSavedMessage = ""
                For nFeedBnkID = 0 To moFeedBanksToGetFeeds.Rows.Count - 1
                    'Path of the feed bank in which feed will
                    'be getting saved.
                    Dim lUserFeedBank As cFeedbank = GetUserFeedbankPath((moFeedBanksToGetFeeds.Rows(nFeedBnkID)("Feedbank")))
                    ' Two modes. The default writes the feeds already loaded in this object.
                    ' Feed-list mode first reloads this object's feeds from the master feed list
                    ' tied to the bank, then writes them.
                    If mbSaveFromFeedList = False Then
                        blRetainSolve = SaveFeedsToEachFeedbank(lUserFeedBank)
                    Else
                        ' A master feed object set to read from a feed list, using the first feed
                        ' list and the first name of the resolved feed bank.
                        Dim loMasterFeedBank As New cFeed_Master()
                        loMasterFeedBank.SourceToGetFeeds = SourceForFeed.FromFeedList
                        loMasterFeedBank.FeedListToGetFeeds = lUserFeedBank.FeedListAssociatedWithFeedbank(0)
                        loMasterFeedBank.FeedbankName = lUserFeedBank.FeedbankName(0)

                        ' Feed banks without a feed list are left unchanged and are only reported
                        ' in msErrorMessage in the Else branch below.
                        If lUserFeedBank.FeedListAssociatedWithFeedbank(0) <> "" Then
                            ' Existing feeds and composites are removed from the user feed bank
                            ' before the master data is fetched; if that delete returns False,
                            ' this bank is skipped.
                            If DeleteAllFeedsAndcompositeFromUserFeedbank(lUserFeedBank) = True Then
                                If loMasterFeedBank.GetFeedDetails = True Then
                                    ' The loop runs from 0 through NoOfFeedsInMasterFeedBank
                                    ' inclusive, so the value is used as the last index. A value
                                    ' of 2 copies indexes 0, 1 and 2, and a negative value copies
                                    ' nothing.
                                    If Not (loMasterFeedBank.NoOfFeedsInMasterFeedBank < 0) Then
                                        For nFeedID = 0 To loMasterFeedBank.NoOfFeedsInMasterFeedBank
                                            ' Values are read from the master with nFeedID and
                                            ' written to this object with iCompFeedId. The two
                                            ' indexes are not interchangeable.
                                            AddFeed(iCompFeedId, loMasterFeedBank.FeedName(nFeedID), loMasterFeedBank.FeedSourceID(nFeedID), loMasterFeedBank.FeedMillID(nFeedID), cCompany.CompanyId)
                                            ' The collection entry is read into oUserFbnkFeed,
                                            ' updated with the working price, purchase flag and
                                            ' density, and assigned back to the same index further
                                            ' down.
                                            oUserFbnkFeed = muaUserFeedbanksFeeds(iCompFeedId)
                                            IsFeedEdited(iCompFeedId) = True
                                            FeedName(iCompFeedId) = loMasterFeedBank.FeedName(nFeedID)
                                            FeedMillID(iCompFeedId) = loMasterFeedBank.FeedMillID(nFeedID)
                                            FeedSourceID(iCompFeedId) = loMasterFeedBank.FeedSourceID(nFeedID)
                                            FeedPrice(iCompFeedId) = loMasterFeedBank.FeedPrice(nFeedID)
                                            FeedType(iCompFeedId) = loMasterFeedBank.FeedType(nFeedID)
                                            FeedPassword(iCompFeedId) = loMasterFeedBank.FeedPassword(nFeedID)
                                            FeedNote(iCompFeedId) = loMasterFeedBank.FeedNote(nFeedID)
                                            IsFeedLockedForEditing(iCompFeedId) = Not (loMasterFeedBank.IsFeedLockedForEditing(nFeedID))
                                            ' The working price starts equal to the copied feed
                                            ' price and is flagged as independent for this feed.
                                            oUserFbnkFeed.nFeedWorkingPrice = FeedPrice(iCompFeedId)
                                            oUserFbnkFeed.bIdFeedHasIndependentWkgPrice = True
                                            oUserFbnkFeed.bIsFeedPurchased = loMasterFeedBank.IsFeedPurchased(nFeedID)
                                            IsFeedPurchased(iCompFeedId) = loMasterFeedBank.IsFeedPurchased(nFeedID)
                                            ' Density is taken from the master's chemical
                                            ' component record before that whole record is copied
                                            ' onto this feed.
                                            oUserFbnkFeed.nFeedDensity = loMasterFeedBank.FeedChemicalComponent(nFeedID).General_Density
                                            FeedChemicalComponent(iCompFeedId) = loMasterFeedBank.FeedChemicalComponent(nFeedID)
                                            muaUserFeedbanksFeeds(iCompFeedId) = oUserFbnkFeed
                                            ' A missing value, the bare midnight value or 1/1/1900
                                            ' counts as no date, and today's date is used instead;
                                            ' any other master date is copied as it is.
                                            If IsDBNull(loMasterFeedBank.LastEditedOn(nFeedID)) Or loMasterFeedBank.LastEditedOn(nFeedID) = CDate("#12:00:00 AM#") Or loMasterFeedBank.LastEditedOn(nFeedID) = #1/1/1900# Then
                                                'User request.
                                                LastEditedOn(iCompFeedId) = Now.Date
                                            Else
                                                LastEditedOn(iCompFeedId) = loMasterFeedBank.LastEditedOn(nFeedID)
                                            End If

                                            ' The price date falls back in two steps: first to the
                                            ' master's LastEditedOn if that passes the same test,
                                            ' otherwise to today. For example, an unset price date
                                            ' with a real LastEditedOn takes that LastEditedOn
                                            ' value.
                                            If IsDBNull(loMasterFeedBank.PriceLastEditedOn(nFeedID)) Or loMasterFeedBank.PriceLastEditedOn(nFeedID) = CDate("#12:00:00 AM#") Or loMasterFeedBank.PriceLastEditedOn(nFeedID) = #1/1/1900# Then
                                                If Not IsDBNull(loMasterFeedBank.LastEditedOn(nFeedID)) And loMasterFeedBank.LastEditedOn(nFeedID) <> CDate("#12:00:00 AM#") And loMasterFeedBank.LastEditedOn(nFeedID) <> #1/1/1900# Then
                                                    PriceLastEditedOn(iCompFeedId) = loMasterFeedBank.LastEditedOn(nFeedID)
                                                Else
                                                    PriceLastEditedOn(iCompFeedId) = Now.Date()
                                                End If
                                            Else
                                                PriceLastEditedOn(iCompFeedId) = loMasterFeedBank.PriceLastEditedOn(nFeedID)
                                            End If

                                            FeedLab(iCompFeedId) = loMasterFeedBank.FeedLab(nFeedID)
                                            FeedLabSampleID(iCompFeedId) = loMasterFeedBank.FeedLabSampleID(nFeedID)

                                            ' This test also treats 1/1/0001 as unset. Unset
                                            ' values become the 1/1/1900 short date string rather
                                            ' than today, unlike the two edit dates above.
                                            If IsDBNull(loMasterFeedBank.SampleSubmissionDate(nFeedID)) Or loMasterFeedBank.SampleSubmissionDate(nFeedID) = CDate("#12:00:00 AM#") Or loMasterFeedBank.SampleSubmissionDate(nFeedID) = #1/1/1900# Or loMasterFeedBank.SampleSubmissionDate(nFeedID) = CDate("#1/1/0001#") Then
                                                'User request.
                                                SampleSubmissionDate(iCompFeedId) = Date.Parse("1/1/1900").Date.ToShortDateString
                                            Else
                                                SampleSubmissionDate(iCompFeedId) = loMasterFeedBank.SampleSubmissionDate(nFeedID)
                                            End If

                                            TAG_ID(iCompFeedId) = loMasterFeedBank.TAG_ID(nFeedID)
                                            ALT_ID_1(iCompFeedId) = loMasterFeedBank.ALT_ID_1(nFeedID)
                                            ALT_ID_2(iCompFeedId) = loMasterFeedBank.ALT_ID_2(nFeedID)
                                            ALT_ID_3(iCompFeedId) = loMasterFeedBank.ALT_ID_3(nFeedID)
                                            ALT_ID_4(iCompFeedId) = loMasterFeedBank.ALT_ID_4(nFeedID)
                                            ProductType(iCompFeedId) = loMasterFeedBank.ProductType(nFeedID)
                                            ' Only composite feeds keep the master's flag for
                                            ' displaying nutrient specs; every other feed type
                                            ' gets False.
                                            If Me.FeedType(iCompFeedId) = "Composite" Then
                                                DisplayNutrientsSpecs(iCompFeedId) = loMasterFeedBank.DisplayNutrientsSpecs(nFeedID)
                                            Else
                                                DisplayNutrientsSpecs(iCompFeedId) = False
                                            End If

                                        Next

                                        ' Saved once per feed bank, after all master feeds are
                                        ' copied, so a bank is written only when the copy loop
                                        ' finished without an exception.
                                        blRetainSolve = SaveFeedsToEachFeedbank(lUserFeedBank)
                                        If blRetainSolve Then
                                        End If
                                    End If
                                Else
                                    ' Appends rather than replaces, so failures from several feed
                                    ' banks build up line by line.
                                    msErrorMessage = String.Concat(msErrorMessage, vbCrLf, loMasterFeedBank.ErrorMessage)
                                End If
                            End If
                        Else
                            ' The first bank without a feed list adds the heading text, and each
                            ' such bank then adds a tab-indented line with its name. Two such
                            ' banks give the heading followed by two indented lines.
                            If nCompFeedCounter = 0 Then
                                msErrorMessage = mGlobal.GetLangString(187)
                            End If
                            msErrorMessage = String.Concat(msErrorMessage, vbCrLf & vbTab, mGlobal.GetLangString(188), lUserFeedBank.FeedbankName(0))

                            nCompFeedCounter += 1
                        End If

                    End If
                Next
            Else
                'When No feed selected then and feedlist is selected update the feeds of default user feedbank.
                Dim lUserFeedBank As cFeedbank = GetUserFeedbankPath("")
            End If

            ' When composites are not saved as feeds, those queued in moCompositesToGet by
            ' SaveFeedsToEachFeedbank are fetched here. If that fetch returns False, the queued
            ' rows are logged and msErrorMessage is replaced by one message, dropping earlier
            ' text.
            If mbSaveFeedAsComposite = False Then
                If Not moCompositesToGet Is Nothing Then
                    If moCompositesToGet.Rows.Count > 0 Then
                        blRetainSolve = GetCompositeDetailsFromMaster(moCompositesToGet)
                        If blRetainSolve = False Then
                            WriteNotFoundCompositesToLog(moCompositesToGet)
                            msErrorMessage = mGlobal.GetLangString(75)
                        End If
                    End If
                End If
            End If

            ' An empty message is raised at the end, after the per-feed progress messages raised
            ' while saving.
            RaiseEvent DisplayMessage("")
        Catch ex As Exception
            ' Any exception makes the call return False; the details go to moException, not to the
            ' caller.
            blRetainSolve = False
            moException.HandleException(ex)
        Finally

            SaveFeedDetails = blRetainSolve

        End Try

    End Function

#End Region

#Region "Show log file."


    ''' <summary>
    ''' Show the log file.
    ''' </summary>
    Public Sub ShowLogFile()
        ' moLogDetls is created in WriteNotFoundCompositesToLog; while it is Nothing, no log is
        ' shown.
        Try
            If Not moLogDetls Is Nothing Then
                moLogDetls.ShowLogFile()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub
#End Region

#Region "Write log file."

    ''' <summary>
    ''' Writes one line per composite that could not be fetched. Each line is built from localized
    ''' label strings and the row's columns 0, 1 and 2, which hold the name, mill ID and source ID
    ''' as queued by SaveFeedsToEachFeedbank.
    ''' </summary>
    Private Sub WriteNotFoundCompositesToLog(ByVal oComposite As DataTable)
        Dim blIsLogOpened As Boolean
        Dim oCompositeRow As DataRow
        Try
            ' A new log object is created on every call, named under the application path, and
            ' kept in moLogDetls, which ShowLogFile later uses.
            moLogDetls = New cLogDetails()
            moLogDetls.AppendToFile = False
            moLogDetls.LogFileName = cInit.ApplicationPath & "\" & "UserFeedBankTransfer.Log"
            moLogDetls.ApplicationName = "JALNENEX"
            moLogDetls.AppProcessType = cLogDetails.ProcessType.Other
            blIsLogOpened = moLogDetls.OpenLogFile()
            For Each oCompositeRow In oComposite.Rows
                moLogDetls.WriteLineIntoLogfile(GetLangString(293) & " " & GetLangString(246) & " " & oCompositeRow.Item(0) & " " & GetLangString(309) & " " & oCompositeRow.Item(1) & " " & GetLangString(310) & " " & oCompositeRow.Item(2), False)
            Next
            moLogDetls.CloseLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "Overload function DeleteFeed"

    ''' <summary>
    ''' Deletes the Feed from UserFeedbank.
    ''' </summary>
    Public Overloads Function DeleteFeed(ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean
        ' Deletes one feed from the Feeds, Feeds_Chemical, Feeds_DefaultJalnenex and
        ' Feeds_Chemical_II tables. Each delete runs only after the previous one reported no
        ' error, and no transaction wraps them. Returns True only if all four succeed.
        Dim blRetainSolve As Boolean = False
        Dim sSQLFeedString As String = ""
        Dim blIsDBOpened As Boolean = False
        Dim drFindRow() As DataRow = Nothing
        Dim oUserFbnkFeed As New UserFeedbankFeeds
        Dim nFeedID As Integer = 0
        Dim sFilterString As String = ""
        Try
            ' The statements depend only on the three arguments, so each pass over the feed bank
            ' rows issues the same deletes against moUserFeedbankDatabase. The value returned is
            ' that of the last pass.
            For nFeedBnkID As Integer = 0 To moFeedBanksToGetFeeds.Rows.Count - 1
                sSQLFeedString = "DELETE * FROM Feeds " & _
                                 "WHERE FeedName=" & moGlobalGen.QuotedString(sFeedName, False) & " " & _
                                 "AND SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & " " & _
                                 "AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)

                ' The in-memory entry is captured before the rows are deleted, so it can be
                ' removed from muaUserFeedbanksFeeds after the database and cached tables are
                ' updated.
                If IsFeedExits(sFeedName, sMillID, sSourceID, nFeedID) Then
                    oUserFbnkFeed = New UserFeedbankFeeds
                    oUserFbnkFeed = muaUserFeedbanksFeeds(nFeedID)
                End If

                With moUserFeedbankDatabase
                    If .OpenConnection() Then
                        blIsDBOpened = True
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)
                        If .ErrorMsg = "" Then
                            ' This filter for the cached DataTables matches on the company ID in
                            ' Source rather than on Mill_ID, unlike the SQL deletes.
                            sFilterString = "FeedName=" & moGlobalGen.QuotedString(sFeedName, False) & " " & _
                                            "AND SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & " " & _
                                            "AND Source=" & moGlobalGen.QuotedString(cCompany.CompanyId, False)
                            blRetainSolve = False

                            ' Each later delete runs only if the previous one left ErrorMsg empty,
                            ' so the chain stops at the first failure.
                            sSQLFeedString = "DELETE * FROM Feeds_Chemical " & _
                                        "WHERE FeedName=" & moGlobalGen.QuotedString(sFeedName, False) & " " & _
                                        "AND SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & " " & _
                                        "AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)

                            If .ErrorMsg = "" Then
                                sSQLFeedString = "DELETE * FROM Feeds_DefaultJalnenex " & _
                                                "WHERE FeedName=" & moGlobalGen.QuotedString(sFeedName, False) & " " & _
                                                "AND SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & " " & _
                                                "AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)

                                'delete into feeds charactristics
                                If .ErrorMsg = "" Then
                                    sSQLFeedString = "DELETE * FROM Feeds_Chemical_II " & _
                                                   "WHERE FeedName=" & moGlobalGen.QuotedString(sFeedName, False) & " " & _
                                                   "AND SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & " " & _
                                                   "AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)
                                    .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)
                                    If .ErrorMsg = "" Then

                                        blRetainSolve = True


                                        ' The changed file is recorded as the first column of the
                                        ' current feed bank row.
                                        cInit.UserLog.AddChangedFileToLog(moFeedBanksToGetFeeds.Rows(nFeedBnkID)(0))
                                    End If
                                Else
                                    blRetainSolve = False
                                    ' Failures of the Feeds_Chemical and Feeds_DefaultJalnenex
                                    ' deletes set this same generic message.
                                    msErrorMessage = mGlobal.GetLangString(86)
                                End If
                            Else
                                blRetainSolve = False
                                msErrorMessage = mGlobal.GetLangString(86)
                            End If
                        End If
                        ' The connection is closed whether or not the deletes succeeded, and
                        ' before the cached tables are touched.
                        .CloseConnection()
                        blIsDBOpened = False
                    End If

                    ' After all four deletes succeed, the matching row is also dropped from each
                    ' cached DataTable. Only the first match is removed, and AcceptChanges takes
                    ' the deleted row out of the table at once.
                    If blRetainSolve Then
                        If Not moFeed_ChemicalComponents Is Nothing Then
                            drFindRow = moFeed_ChemicalComponents.Select(sFilterString)
                            If Not drFindRow Is Nothing Then
                                If drFindRow.Length > 0 Then
                                    drFindRow(0).Delete()
                                    moFeed_ChemicalComponents.AcceptChanges()
                                End If
                            End If
                        End If
                        If Not moFeed_DefaultJalnenex Is Nothing Then
                            drFindRow = moFeed_DefaultJalnenex.Select(sFilterString)
                            If Not drFindRow Is Nothing Then
                                If drFindRow.Length > 0 Then
                                    drFindRow(0).Delete()
                                    moFeed_DefaultJalnenex.AcceptChanges()
                                End If
                            End If
                        End If
                        If Not moFeed_ChemicalComponents_II Is Nothing Then
                            drFindRow = moFeed_ChemicalComponents_II.Select(sFilterString)
                            If Not drFindRow Is Nothing Then
                                If drFindRow.Length > 0 Then
                                    drFindRow(0).Delete()
                                    moFeed_ChemicalComponents_II.AcceptChanges()
                                End If
                            End If
                        End If
                        If Not moFeed_Header Is Nothing Then
                            drFindRow = moFeed_Header.Select(sFilterString)
                            If Not drFindRow Is Nothing Then
                                If drFindRow.Length > 0 Then
                                    drFindRow(0).Delete()
                                    moFeed_Header.AcceptChanges()
                                End If
                            End If
                        End If

                        ' The feed's index is looked up again, and the integer overload of
                        ' DeleteFeed must also report success before the captured entry is removed
                        ' from the collection.
                        If IsFeedExits(sFeedName, sMillID, sSourceID, nFeedID) AndAlso DeleteFeed(nFeedID) Then
                            muaUserFeedbanksFeeds.Remove(oUserFbnkFeed)
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            blRetainSolve = False
            msErrorMessage = mGlobal.GetLangString(86)
            moException.HandleException(ex)
        Finally
            DeleteFeed = blRetainSolve
        End Try
    End Function

#End Region

#Region "Function To Get The Feed Details Of User Feed Bank"


    ''' <summary>
    ''' Function to get  details of user feedbank 
    ''' </summary>
    ''' <returns>Feed Bank Details</returns>
    Public Function GetFeedDetails() As Boolean
        ' Delegates to GetFeedsFromUserFeedbank; an exception from it becomes a False result and
        ' is passed to moException.
        Dim blRet As Boolean = False

        Try
            blRet = GetFeedsFromUserFeedbank()

        Catch ex As Exception
            blRet = False
            moException.HandleException(ex)
        Finally
            GetFeedDetails = blRet
        End Try
    End Function

#End Region

#Region "Initialize Common Object"

    ''' <summary>
    ''' Initialize the common object 
    ''' </summary>
    Private Sub InitializeCommmonObject()
        ' Other methods here call moException and moGlobalGen directly, so this must run before
        ' any of them.
        moException = New cException
        moGlobalGen = New cGlobalGen
    End Sub

#End Region


#Region "Save feeds in User FeedBank"

    ''' <summary>
    ''' Saves feed and feed details in User FeedBank.
    ''' </summary>
    Private Function SaveFeedsToEachFeedbank(ByVal oUserFeedbank As cFeedbank) As Boolean

        ' The result reflects the last feed that set it, not all feeds. A failure on an earlier
        ' feed is rolled back but can be followed by True from a later feed.
        Dim blRetainSolve As Boolean = False
        Dim drFiltered_Row As DataRow = Nothing
        Dim drFiltered_Row_II As DataRow = Nothing
        Dim drFiltered_Row_III As DataRow = Nothing
        Dim sFilter_String As String = ""
        Dim drFindRow_Header() As DataRow = Nothing
        Dim drFindRow_ChemicalComponents() As DataRow = Nothing
        Dim drFindRow_ChemicalComponents_II() As DataRow = Nothing
        Dim drFindRow_DefaultJalnenex() As DataRow = Nothing

        ' True when no cached Feeds row matches the current feed; it is passed to the SQL
        ' generators.
        Dim blIsInsert As Boolean = False
        Dim sSQLFeedString As String = ""
        Dim sSQLFeedChemical As String = ""
        Dim sSQLFeedDefaultJalnenex As String = ""
        Dim sSQLFeedCharactristics As String = ""
        Dim sSQLFeedList As String = ""
        Dim blIsDBOpened As Boolean = False
        Dim blIsTransOpen As Boolean = False
        Dim sDBTableName As String = ""
        Dim blIsFeedExits As Boolean = False

        'For Feedbank version 1.2
        Dim sSQLFeedChemicalII As String = ""

        Dim oCompositeRow As DataRow
        ' Set True when no matching row is found in the Chemical_II cache, or when no header row
        ' exists; it is passed to the characteristics generator.
        Dim bFeeds_Chemic2_RowExists As Boolean = False
        ' Collects one line per committed feed for the summary built when saving from a feed list.
        Dim oSbFeedNames As New StringBuilder

        Try
            ' Only moFeed_Header is tested, so the four cached tables must all be created or all
            ' be Nothing together. Each feed bank then starts from empty tables before
            ' GetFeedsWithFeedTypeCriteria runs.
            If moFeed_Header Is Nothing Then
                moFeed_Header = cInit.GetBlankDataTable(msTable_Feeds, moUserFeedbankDatabase, "")
                moFeed_ChemicalComponents = cInit.GetBlankDataTable(msTable_Feeds_Chemical, moUserFeedbankDatabase, "")
                moFeed_ChemicalComponents_II = cInit.GetBlankDataTable(msTable_Feeds_Chemical_II, moUserFeedbankDatabase, "")
                moFeed_DefaultJalnenex = cInit.GetBlankDataTable(msTable_Feeds_DefAmounts, moUserFeedbankDatabase, "")
            Else
                moFeed_Header.Rows.Clear()
                moFeed_ChemicalComponents.Rows.Clear()
                moFeed_ChemicalComponents_II.Rows.Clear()
                moFeed_DefaultJalnenex.Rows.Clear()
            End If

            GetFeedsWithFeedTypeCriteria(oUserFeedbank)

            With moUserFeedbankDatabase
                If .OpenConnection Then
                    blIsDBOpened = True

                    'Get the feedbank version.
                    sSQLFeedList = "SELECT Feedbank_Version FROM Feedbank_Properties"
                    ' The scalar is joined to an empty string so CSng1 always receives text, and
                    ' the result is stored in mnFeedBankVersion.
                    mnFeedBankVersion = moGlobalGen.CSng1("" & .ExecuteQuery(CommandType.ExecuteScalar, sSQLFeedList))
                    For nCompFeedId As Integer = 0 To muaUserFeedbanksFeeds.Count - 1
                        ' Each feed gets its own transaction, begun before the lookup. Every path
                        ' below commits it or rolls it back before the next iteration begins
                        ' another.
                        .BeginTrans()
                        blIsTransOpen = True
                        blIsFeedExits = True

                        'Query to find Feed in Feed table of Feedbank 
                        sFilter_String = "FeedName=" & moGlobalGen.QuotedString(Me.FeedName(nCompFeedId), False) & " AND " & _
                                         "Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
                                         "Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(nCompFeedId), False) & " AND " & _
                                         "SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(nCompFeedId), False)
                        ' A matching header row means the feed already exists in this feed bank;
                        ' no match means it will be inserted.
                        drFindRow_Header = moFeed_Header.Select(sFilter_String)
                        If Not drFindRow_Header Is Nothing Then
                            If drFindRow_Header.Length > 0 Then
                                blIsInsert = False

                                'Row exists in Feed_Chemical_II 
                                drFindRow_ChemicalComponents_II = moFeed_ChemicalComponents_II.Select(sFilter_String)
                                If Not drFindRow_ChemicalComponents_II Is Nothing Then
                                    If drFindRow_ChemicalComponents_II.Length = 0 Then
                                        bFeeds_Chemic2_RowExists = True
                                    Else
                                        bFeeds_Chemic2_RowExists = False
                                    End If
                                End If
                            Else

                                blIsInsert = True
                                bFeeds_Chemic2_RowExists = True
                            End If
                        Else
                            'Set a Flag for insertion
                            blIsInsert = True
                            bFeeds_Chemic2_RowExists = True
                        End If

                        ' Non-composite feeds are written in this branch; composite feeds go to
                        ' the Else branch.
                        If Me.FeedType(nCompFeedId) <> "Composite" Then
                            blRetainSolve = False
                            RaiseEvent DisplayMessage(GetLangString(208) & Space(1) & Me.FeedName(nCompFeedId) & GetLangString(209) & oUserFeedbank.FeedbankName(0))
                            ' All statements are generated before any is executed, so a generator
                            ' failure leaves the database untouched and the transaction is rolled
                            ' back. Without mbSaveFeedDetails, only the header statement is
                            ' generated and run.
                            If GenerateSQLFor_Header(sSQLFeedString, nCompFeedId, blIsInsert) Then
                                If mbSaveFeedDetails = True Then
                                    If GenerateSQLFor_FeedChemicalComponents(sSQLFeedChemical, sDBTableName, nCompFeedId, blIsInsert) Then
                                        If GenerateSQLFor_FeedChemicalComponentsII(sSQLFeedCharactristics, nCompFeedId, bFeeds_Chemic2_RowExists) Then
                                            If GenerateSQLFor_FeedChemicalComponentsIII(sSQLFeedChemicalII, nCompFeedId, blIsInsert) Then
                                                If GenerateSQLFor_DefaultJalnenex(sSQLFeedDefaultJalnenex, nCompFeedId, blIsInsert) Then
                                                    blRetainSolve = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    blRetainSolve = True
                                End If
                            End If
                            If blRetainSolve = True Then
                                blRetainSolve = False
                                ' Execution order is header, chemical components, the optional
                                ' extra statement, characteristics if non-empty, default amounts,
                                ' then Chemical_II. ErrorMsg is checked after each one, so the
                                ' first failure stops the chain and leads to a rollback.
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)
                                If .ErrorMsg = "" Then
                                    blRetainSolve = True

                                    'Execute Chemical Components, and Charactristic Tables only if feed detail = SaveFeedDetail.
                                    If mbSaveFeedDetails = True Then
                                        blRetainSolve = False
                                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedChemical)
                                        If .ErrorMsg = "" Then

                                            ' sDBTableName is filled by
                                            ' GenerateSQLFor_FeedChemicalComponents and executed
                                            ' as a statement, but only when it is not blank.
                                            If sDBTableName.Trim <> "" Then
                                                .ExecuteQuery(CommandType.ExecuteNonQuery, sDBTableName)
                                            End If

                                            If .ErrorMsg = "" AndAlso sSQLFeedCharactristics.Trim <> "" Then
                                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedCharactristics)
                                            End If
                                            If .ErrorMsg = "" Then
                                                'Execute Default Amount Table 
                                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedDefaultJalnenex)
                                                If .ErrorMsg = "" Then
                                                    .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedChemicalII)
                                                    If .ErrorMsg = "" Then
                                                        blRetainSolve = True
                                                    Else
                                                        msErrorMessage = mGlobal.GetLangString(155)
                                                    End If
                                                Else
                                                    msErrorMessage = mGlobal.GetLangString(155)
                                                End If
                                            Else
                                                msErrorMessage = mGlobal.GetLangString(155)
                                            End If
                                        Else
                                            msErrorMessage = mGlobal.GetLangString(155)
                                        End If
                                    Else
                                    End If
                                Else
                                    msErrorMessage = mGlobal.GetLangString(155)
                                End If
                            Else
                                msErrorMessage = mGlobal.GetLangString(155)
                            End If
                            'Rollbacks the transactions if it doesn't go through any of the above insert\update commmond
                            If blIsFeedExits = True Then
                                If blRetainSolve Then
                                    ' Index 0 gets no leading line break, while later feeds start
                                    ' with one. With feeds A and B committed, the text is a tab
                                    ' and -A,source,mill, then a line break, a tab and
                                    ' -B,source,mill.
                                    If nCompFeedId = 0 Then
                                        oSbFeedNames.Append(vbTab & "-" & Me.FeedName(nCompFeedId) & "," & Me.FeedSourceID(nCompFeedId) & "," & Me.FeedMillID(nCompFeedId))
                                    Else
                                        oSbFeedNames.Append(vbCrLf & vbTab & "-" & Me.FeedName(nCompFeedId) & "," & Me.FeedSourceID(nCompFeedId) & "," & Me.FeedMillID(nCompFeedId))
                                    End If
                                    .CommitTrans()
                                    blIsTransOpen = False
                                    ' Each committed feed adds the feed bank name to the user
                                    ' change log.
                                    cInit.UserLog.AddChangedFileToLog(oUserFeedbank.FeedbankName(0))
                                Else
                                    .RollbackTrans()
                                    blIsTransOpen = False
                                End If
                            Else
                            End If
                        Else
                            ' Composite feeds are queued by name, mill ID and source ID unless
                            ' mbFillFeedAsComposite is already set, in which case they are not
                            ' queued again.
                            If Not mbFillFeedAsComposite Then
                                If moCompositesToGet Is Nothing Then
                                    Dim oCompos As New cComposite_UserFeedbank
                                    ' The queue takes its columns from a clone supplied by
                                    ' cComposite_UserFeedbank, with the first column renamed to
                                    ' Name.
                                    moCompositesToGet = oCompos.GetCloneTableForComposite
                                    moCompositesToGet.Columns(0).ColumnName = "Name"
                                Else

                                End If
                                oCompositeRow = moCompositesToGet.NewRow
                                With oCompositeRow
                                    .Item(0) = Me.FeedName(nCompFeedId)
                                    .Item(1) = FeedMillID(nCompFeedId)
                                    .Item(2) = FeedSourceID(nCompFeedId)
                                End With
                                moCompositesToGet.Rows.Add(oCompositeRow)
                            End If

                            ' Composites are written only when saved as feeds, using the same
                            ' generators and order as above. Otherwise the transaction opened for
                            ' this feed is rolled back with nothing written.
                            If mbSaveFeedAsComposite = True Then
                                blRetainSolve = False
                                If GenerateSQLFor_Header(sSQLFeedString, nCompFeedId, blIsInsert) Then
                                    If GenerateSQLFor_FeedChemicalComponents(sSQLFeedChemical, sDBTableName, nCompFeedId, blIsInsert) Then
                                        If GenerateSQLFor_FeedChemicalComponentsII(sSQLFeedCharactristics, nCompFeedId, bFeeds_Chemic2_RowExists) Then
                                            If GenerateSQLFor_FeedChemicalComponentsIII(sSQLFeedChemicalII, nCompFeedId, bFeeds_Chemic2_RowExists) Then
                                                If GenerateSQLFor_DefaultJalnenex(sSQLFeedDefaultJalnenex, nCompFeedId, blIsInsert) Then
                                                    blRetainSolve = True
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Each step runs only while ErrorMsg is still empty, and the
                                    ' transaction commits only after the Chemical_II statement
                                    ' succeeds.
                                    If blRetainSolve Then .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedString)
                                    If blRetainSolve AndAlso .ErrorMsg = "" Then
                                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedChemical)
                                        If .ErrorMsg = "" Then
                                            If sDBTableName.Trim <> "" Then
                                                .ExecuteQuery(CommandType.ExecuteNonQuery, sDBTableName)
                                            End If

                                            If .ErrorMsg = "" Then
                                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedCharactristics)
                                                If .ErrorMsg = "" Then

                                                    .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedDefaultJalnenex)
                                                    If .ErrorMsg = "" Then
                                                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQLFeedChemicalII)
                                                        If .ErrorMsg = "" Then
                                                            .CommitTrans()
                                                            blIsTransOpen = False
                                                            blRetainSolve = True
                                                        Else
                                                            msErrorMessage = mGlobal.GetLangString(155)
                                                        End If
                                                    Else
                                                        msErrorMessage = mGlobal.GetLangString(155)
                                                    End If
                                                Else
                                                    msErrorMessage = mGlobal.GetLangString(155)
                                                End If
                                            Else
                                                msErrorMessage = mGlobal.GetLangString(155)
                                            End If
                                        Else
                                            msErrorMessage = mGlobal.GetLangString(155)
                                        End If
                                    Else
                                        .RollbackTrans()
                                        blIsTransOpen = False
                                        blRetainSolve = False
                                    End If
                                End If
                                ' Any path that did not commit, whether from a generator failure
                                ' or a failed statement, is rolled back here.
                                If blIsTransOpen Then
                                    .RollbackTrans()
                                    blIsTransOpen = False
                                    blRetainSolve = False
                                End If
                            Else
                                .RollbackTrans()
                                blIsTransOpen = False
                            End If
                        End If
                    Next
                    ' After all feeds are processed, queued composites have their headers fetched
                    ' once and mbFillFeedAsComposite is set. While the flag stays set, later calls
                    ' neither queue nor fetch composites again.
                    If Not mbFillFeedAsComposite Then
                        If Not moCompositesToGet Is Nothing Then
                            If moCompositesToGet.Rows.Count > 0 Then
                                GetCompositeHeaderToGetCompositeDetls()
                                mbFillFeedAsComposite = True
                            End If
                        End If
                    End If
                    moUserFeedbankDatabase.CloseConnection()
                    blIsDBOpened = False
                    ' In feed-list mode, one block per feed bank is appended: a localized heading,
                    ' the bank name, a line break, then the committed feed lines.
                    If mbSaveFromFeedList Then
                        msFeedListSavedMessage = String.Concat(msFeedListSavedMessage, vbCrLf, GetLangString(201), oUserFeedbank.FeedbankName(0), vbCrLf, oSbFeedNames.ToString())
                        oSbFeedNames.ToString()
                    End If
                End If
            End With
        Catch ex As Exception
            ' On an exception, any open transaction is rolled back and the connection closed
            ' before the generic save message is set.
            blRetainSolve = False
            If blIsTransOpen Then moUserFeedbankDatabase.RollbackTrans()
            If blIsDBOpened Then moUserFeedbankDatabase.CloseConnection()
            msErrorMessage = mGlobal.GetLangString(155)
            moException.HandleException(ex)
        Finally
            SaveFeedsToEachFeedbank = blRetainSolve
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Reads Composite_Feeds rows from the database returned by cInit.Database for every queued
    ''' composite and gathers them in moCompositeToGetDetail. Queue columns 0, 1 and 2 are name,
    ''' mill ID and source ID, matching how SaveFeedsToEachFeedbank fills moCompositesToGet.
    ''' </summary>
    Private Function GetCompositeHeaderToGetCompositeDetls() As Boolean
        Dim blRetainSolve As Boolean = False
        Dim sSql As String = ""
        Dim oJALNENEXFeedBank As cDatabase
        Try
            ' Earlier rows are cleared so the table holds only this call's composites.
            If Not moCompositeToGetDetail Is Nothing Then
                moCompositeToGetDetail.Rows.Clear()
            End If
            oJALNENEXFeedBank = cInit.Database
            If oJALNENEXFeedBank.OpenConnection Then
                For Each oCompositeRow As DataRow In moCompositesToGet.Rows
                    sSql = " SELECT * FROM Composite_Feeds WHERE " & _
                           " FeedName = " & moGlobalGen.QuotedString(oCompositeRow(0), False) & " AND " & _
                                    " FeedSourceID = " & moGlobalGen.QuotedString(oCompositeRow(2), False) & " AND " & _
                                    " FeedMill_ID = " & moGlobalGen.QuotedString(oCompositeRow(1), False)
                    ' The first query creates the table and later results are merged into it, so
                    ' rows for every queued composite accumulate in one table.
                    If moCompositeToGetDetail Is Nothing Then
                        moCompositeToGetDetail = oJALNENEXFeedBank.GetDataTableUsingDataReader(sSql, "CompFeeds")
                    Else
                        moCompositeToGetDetail.Merge(oJALNENEXFeedBank.GetDataTableUsingDataReader(sSql, "CompFees"))
                    End If
                Next
                oJALNENEXFeedBank.CloseConnection()
            End If
        Catch ex As Exception
            blRetainSolve = False
            moException.HandleException(ex)
        Finally
            GetCompositeHeaderToGetCompositeDetls = blRetainSolve
        End Try


    End Function


End Class
