' Keeps composites and master feedbank feeds consistent when feeds are saved, loaded from a list
' file or deleted, as part of cFeed_Master. DeleteFeed removes a feed's rows from the database
' tables and from the cached DataTables, drops it from muaMasterFeeds, and queues composite-type
' feeds in mColDeletedFeeds. DeleteCompositeAsFeed must run after DeleteFeed, because it drains
' that queue by deleting the matching composites. UpdateComposites strips deleted feeds out of the
' composites that contain them, and UpdateCompositesFromFeeds re-saves composites that hold
' changed feeds. GetFeedsFromFeedList fetches the feeds named in a text file, and
' UpdateDataFromDatatable writes only the chemical component groups whose changed flags are set;
' SetFlagForAllComponentsChanged can force every one of those flags on.
Imports tortaNo
Imports ssiExportImport
Imports PriroZo
Imports System.IO
Imports System.Text
Imports System.Collections.ObjectModel

Partial Public Class cFeed_Master
    Inherits cFeed

#Region "Constants"

    'feed table fields

    'Table names

#End Region

#Region "Varibles"

    'For master feed bank

    'VARIABLES FOR TO UPDATE COMPOSITE AMOUNT WHEN ANY CHEMICAL COMPONENT VALUE IS CHANGED

    'SKIPS UNIT CONVERSION ON CHEMICAL COMPONENT'S AT SAVE

#End Region

#Region "Functions & Subs"

    ''' <summary>
    ''' Adds feeds in composite with changed feed value
    ''' </summary>
    ''' <param name="oFeedsFromComposite">
    ''' repassenting composit feeds
    ''' </param>
    ''' <param name="iCompIndex">
    ''' index of composite to be added
    ''' </param>
    ''' <param name="oCompositeToAdd">
    ''' object of cComposite_master
    ''' </param>
    ''' <returns>
    ''' true--- if saving feeds in composite is success
    ''' false --- when error occur in saving feed
    ''' </returns>
    Private Function SaveFeedsInComposite(ByVal oFeedsFromComposite As cFeed_Master, ByVal iCompIndex As Integer, ByVal oCompositeToAdd As cComposite_Master) As Boolean
        ' oFeedsFromComposite supplies the edited values to copy. oFeedToAdd is a new cFeed_Master
        ' that receives them and is saved once, as a unit, after the loop.
        Dim oFeedsToGetDetails As DataTable = Nothing

        Dim oFeedToAdd As cFeed_Master = Nothing

        Dim iNoOfFeedBankFeedsToLookFor As Integer = 0

        Dim iFeedIndex As Integer = 0
        ' Stays False, and so is returned, when oFeedsFromComposite is Nothing or when no AddFeed
        ' call succeeds, because the save is then skipped.
        Dim bReturnStatus As Boolean = False

        ' iFeedNotAvailIndex walks the composite's feeds. iFeedIndex is the position passed to
        ' AddFeed and used for every field copied after it.
        Dim iFeedNotAvailIndex As Integer
        Dim bTempStatus As Boolean = False
        ' Set by any successful AddFeed. It gates the single SaveFeedDetails call after the loop.
        Dim bFedWasAddedToComp As Boolean = False
        Try
            If oFeedsFromComposite Is Nothing = False Then


                ' Feed names and source IDs for the loop come from the composite's own feed detail
                ' at iCompIndex. The values copied into each feed come from oFeedsFromComposite at
                ' the same position.
                Dim oCompositeFeedToAdd As cCompositeFeed = oCompositeToAdd.FeedDetails(iCompIndex)

                oFeedToAdd = New cFeed_Master
                oFeedToAdd.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank

                ' Status messages that the new feed object raises while it loads and saves are
                ' routed to this instance's UpdateStatus.
                AddHandler oFeedToAdd.DisplayMessage, AddressOf Me.UpdateStatus

                ' The composite's feeds table is handed to oFeedToAdd before GetFeedDetails is
                ' called, so that call works from the feeds of composite iCompIndex.
                oFeedToAdd.FeedsDataToGetFeeds = oCompositeToAdd.FeedsDataTableInComposite(iCompIndex)
                oFeedToAdd.GetFeedDetails()

                For iFeedNotAvailIndex = 0 To oFeedsFromComposite.NoOfFeedsInMasterFeedBank
                    ' Each feed is added under the composite's mill ID, not a mill ID of its own,
                    ' and the name, source ID and mill ID are trimmed first. The remaining fields
                    ' are copied only when AddFeed reports success.
                    bTempStatus = oFeedToAdd.AddFeed(iFeedIndex, oCompositeFeedToAdd.FeedName(iFeedNotAvailIndex).Trim, oCompositeFeedToAdd.FeedSourceID(iFeedNotAvailIndex).Trim, _
                                    oCompositeToAdd.CompositeMillID(iCompIndex).Trim)
                    If bTempStatus = True Then
                        bFedWasAddedToComp = True
                        ' Chemical components and every field after them are taken from the same
                        ' position in oFeedsFromComposite that supplied the name and source ID in
                        ' the composite detail.
                        oFeedToAdd.FeedChemicalComponent(iFeedIndex) = oFeedsFromComposite.FeedChemicalComponent(iFeedNotAvailIndex)
                        ' The price is passed on unchanged when the program runs in metric units.
                        ' Otherwise it goes through ConvertValueToEnglishUnit with the price
                        ' conversion before it is stored.
                        If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                            oFeedToAdd.FeedPrice(iFeedIndex) = oFeedsFromComposite.FeedPrice(iFeedNotAvailIndex)
                        Else
                            oFeedToAdd.FeedPrice(iFeedIndex) = oFeedsFromComposite.ConvertValueToEnglishUnit(oFeedsFromComposite.FeedPrice(iFeedNotAvailIndex), ConverionFor.ForPrice)
                        End If
                        oFeedToAdd.FeedType(iFeedIndex) = oFeedsFromComposite.FeedType(iFeedNotAvailIndex)
                        oFeedToAdd.IsFeedEdited(iFeedIndex) = True
                        oFeedToAdd.LastEditedBy(iFeedIndex) = cInit.CurrentLoggedInUser
                        oFeedToAdd.FeedPassword(iFeedIndex) = oFeedsFromComposite.FeedPassword(iFeedNotAvailIndex)
                        oFeedToAdd.FeedNote(iFeedIndex) = oFeedsFromComposite.FeedNote(iFeedNotAvailIndex)
                        oFeedToAdd.TAG_ID(iFeedIndex) = oFeedsFromComposite.TAG_ID(iFeedNotAvailIndex)
                        oFeedToAdd.ALT_ID_1(iFeedIndex) = oFeedsFromComposite.ALT_ID_1(iFeedNotAvailIndex)
                        oFeedToAdd.ALT_ID_2(iFeedIndex) = oFeedsFromComposite.ALT_ID_2(iFeedNotAvailIndex)
                        oFeedToAdd.ALT_ID_3(iFeedIndex) = oFeedsFromComposite.ALT_ID_3(iFeedNotAvailIndex)
                        oFeedToAdd.ALT_ID_4(iFeedIndex) = oFeedsFromComposite.ALT_ID_4(iFeedNotAvailIndex)
                        oFeedToAdd.ProductType(iFeedIndex) = oFeedsFromComposite.ProductType(iFeedNotAvailIndex)
                        ' Feedbank settings are reloaded for each added feed, so the lock flag
                        ' follows the current LockedFor_Editing value. The feed's lock is set to
                        ' the opposite of that setting.
                        cFeedbankSettings.GetDefaultSettings()
                        If cFeedbankSettings.LockedFor_Editing = True Then
                            oFeedToAdd.IsFeedLockedForEditing(iFeedIndex) = False
                        Else
                            oFeedToAdd.IsFeedLockedForEditing(iFeedIndex) = True
                        End If
                    End If
                Next

                If bFedWasAddedToComp = True Then
                    ' One save covers every feed added in the loop, and its result becomes the
                    ' method's result.
                    bReturnStatus = oFeedToAdd.SaveFeedDetails
                End If

                oCompositeFeedToAdd = Nothing
            End If
        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)
        Finally
            ' Assigning the function name inside Finally fixes the return value on both the normal
            ' path and the exception path.
            SaveFeedsInComposite = bReturnStatus
        End Try
    End Function

    ''' <summary>
    ''' Gets the composites which contain the selected feeds.
    ''' </summary>
    ''' <param name="oFeedDatatable">The feeds to look for.</param>
    ''' <returns>The composite lookup table</returns>
    Private Function GetCompositeWithSelectedFeeds(ByVal oFeedDatatable As DataTable) As DataTable
        Dim bReturnStatus As Boolean = False
        Dim oComposites As cComposite_Master = Nothing
        Dim oCompositeDataset As DataSet = Nothing
        Dim oCompositeDatatable As DataTable = Nothing

        Try
            oComposites = New cComposite_Master()
            ' cComposite_Master uses the given feeds table to find the composites that contain
            ' those feeds. The first table of the lookup dataset is returned.
            oComposites.FeedsToGetComposite = oFeedDatatable
            oCompositeDataset = oComposites.GetCompositeLookupDataset()
            If oCompositeDataset Is Nothing = False Then
                oCompositeDatatable = oCompositeDataset.Tables(0)
            End If
        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)

        Finally
            ' oComposites is released on every path. The returned table stays Nothing when no
            ' dataset comes back or an exception is raised.
            oComposites = Nothing
            GetCompositeWithSelectedFeeds = oCompositeDatatable
        End Try
    End Function

    ''' <summary>
    ''' Updates the composite data.
    ''' </summary>
    ''' <param name="oCompositeDatatable">The o composite datatable.</param>
    ''' <returns>True if success</returns>
    Private Function UpdateComposites(ByVal oCompositeDatatable As DataTable, ByVal oFeedTableToBeDeleted As DataTable) As Boolean
        ' Nothing for oCompositeDatatable gives False. An empty table gives True with nothing
        ' saved. Otherwise the result is that of SaveComposites, or False if the composites cannot
        ' be loaded.
        Dim bReturnStatus As Boolean = False
        Dim oComposites As cComposite_Master = Nothing
        Dim oCompositeDataset As DataSet = Nothing
        Dim iCompsiteIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim sFilterCriteria As String = ""

        Try

            If oCompositeDatatable Is Nothing = False Then

                If oCompositeDatatable.Rows.Count > 0 Then

                    ' Creating instance for the cComposite class
                    oComposites = New cComposite_Master()

                    oComposites.CompositeDataToGetComposites = oCompositeDatatable
                    ' Program settings are refreshed before loading, so the default batch weight
                    ' applied as TotalCompositeAmount_FED is current. The lookup table chooses
                    ' which composites GetComposites loads.
                    cProgramSettings.GetProgramSettings()

                    oComposites.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight

                    ' Getting composites which contains the feeds passed by user
                    If oComposites.GetComposites(False) = True Then

                        Dim rowsToBeDeleted() As DataRow

                        ' Every loaded composite is marked edited and saved, whether or not any of
                        ' its feeds matched a deleted feed.
                        For iCompsiteIndex = 0 To oComposites.NoOfCompositesInMasterFeedbank - 1

                            'DELETING FROM COMPOSITE
                            For iFeedIndex = oComposites.NoOfFeedsInComposites(iCompsiteIndex) - 1 To 0 Step -1

                                ' The inner loop runs backward so that removing a feed does not
                                ' shift feeds not yet visited. With feeds at 0, 1 and 2, removing
                                ' 1 moves the old 2 down to 1, which was already checked. The
                                ' filter matches by name, mill ID and source ID against
                                ' oFeedTableToBeDeleted.
                                sFilterCriteria = "Name=" + moGlobalGen.QuotedString(oComposites.FeedDetails(iCompsiteIndex).FeedName(iFeedIndex), False) + " AND Mill_ID = " + _
                                                  moGlobalGen.QuotedString(oComposites.FeedDetails(iCompsiteIndex).FeedMillID(iFeedIndex), False) + " AND SourceID = " + _
                                                  moGlobalGen.QuotedString(oComposites.FeedDetails(iCompsiteIndex).FeedSourceID(iFeedIndex), False)

                                rowsToBeDeleted = oFeedTableToBeDeleted.Select(sFilterCriteria)
                                If rowsToBeDeleted Is Nothing = False Then
                                    ' Any matching row means this feed is being deleted, so it is
                                    ' removed from the composite using the same three keys.
                                    If rowsToBeDeleted.Length > 0 Then
                                        oComposites.DeleteFeedInComposite(iCompsiteIndex, oComposites.FeedDetails(iCompsiteIndex).FeedName(iFeedIndex), oComposites.FeedDetails(iCompsiteIndex).FeedMillID(iFeedIndex), oComposites.FeedDetails(iCompsiteIndex).FeedSourceID(iFeedIndex))
                                    End If
                                End If

                            Next

                            ' The composite is flagged edited unconditionally so that
                            ' SaveComposites writes it back.
                            oComposites.IsCompositeEdited(iCompsiteIndex) = True

                        Next

                        ' Saving the changes made to composites
                        bReturnStatus = oComposites.SaveComposites()
                    End If
                Else
                    ' An empty lookup table means no composite holds the feeds, and that counts as
                    ' success.
                    bReturnStatus = True
                End If
            End If
        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)

        Finally
            oComposites = Nothing
            oCompositeDataset = Nothing
            UpdateComposites = bReturnStatus
        End Try
    End Function

    Private Function UpdateCompositesFromFeeds() As Boolean
        ' Starts True, so the method succeeds when the update flag is off, when
        ' moMasterFeedChanged is Nothing, when GetComposites fails or when no composites are
        ' found. It becomes False only on a failed save or an exception.
        Dim bReturnStatus As Boolean = True
        Dim oComposites As cComposite_Master = Nothing
        Dim oCompositeDataset As DataSet = Nothing
        Dim iCompsiteIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim sFilterCriteria As String = ""
        Dim bAtLeastOneFeedChnageFound As Boolean = False
        Dim oFeedRows() As DataRow

        Try

            ' Creating instance for the cComposite class
            If mbUpdateCompositeForanyFeedChange = True Then

                If moMasterFeedChanged Is Nothing = False Then
                    oComposites = New cComposite_Master()

                    ' The changed feeds in moMasterFeedChanged decide which composites are loaded,
                    ' namely those that contain any of them.
                    oComposites.FeedsToGetComposite = moMasterFeedChanged
                    cProgramSettings.GetProgramSettings()

                    oComposites.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                    ' Messages from the composite object are forwarded through ShowMessageForFeeds
                    ' to this object's DisplayMessage event.
                    AddHandler oComposites.ShowMessage, AddressOf ShowMessageForFeeds


                    ' Getting composites which contains the feeds passed by user
                    If oComposites.GetComposites(False) = True Then

                        ' Every composite found is marked edited so that SaveComposites writes
                        ' each of them.
                        For iCompsiteIndex = 0 To oComposites.NoOfCompositesInMasterFeedbank - 1


                            sFilterCriteria = "Name=" + moGlobalGen.QuotedString(oComposites.CompositeName(iCompsiteIndex), False) + " AND Mill_ID = " + _
                                               moGlobalGen.QuotedString(oComposites.CompositeMillID(iCompsiteIndex), False) + " AND SourceID = " + _
                                               moGlobalGen.QuotedString(oComposites.CompositeSourceID(iCompsiteIndex), False)


                            oComposites.IsCompositeEdited(iCompsiteIndex) = True
                            ' Set once any composite is found. If none is found, nothing is saved
                            ' and the result stays True.
                            bAtLeastOneFeedChnageFound = True
                        Next

                        'SETTING FLAG TO TRUE SO THAT WE DN NOT SAVE BACK TO COMPSITE FEED
                        If bAtLeastOneFeedChnageFound = True Then
                            oComposites.DoNotSaveCompositeAsFeed = True

                            ' Saving the changes made to composites
                            bReturnStatus = oComposites.SaveComposites()
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)

        Finally
            oComposites = Nothing
            oCompositeDataset = Nothing
            UpdateCompositesFromFeeds = bReturnStatus
        End Try
    End Function

    ''' <summary>
    ''' Relays a message raised by cComposite_Master as this object's own DisplayMessage event.
    ''' </summary>
    Private Sub ShowMessageForFeeds(ByVal sString As String)
        RaiseEvent DisplayMessage(sString)
    End Sub

    ''' <summary>
    ''' Gets the feeds from feed list.
    ''' </summary>
    Private Function GetFeedsFromFeedList() As Boolean
        ' Reads the file named by msFeedListToGetFeeds, fetches each listed feed from the
        ' database, then maps the fetched rows into the feed structures. On failure msErrorMessage
        ' says why.
        Dim bReturnStatus As Boolean = False
        Dim oFileStream As FileStream = Nothing
        Dim oStreamReader As StreamReader = Nothing
        Dim oStringBuilder As StringBuilder = Nothing
        Dim sStringLine As String = ""
        Dim sLineElements As Array
        ' Holds one MasterFeeds entry per non-blank line. Only the name, source ID and mill ID of
        ' its uFeed part are filled.
        Dim oFeedsTOGetFeedsFromFeedbank As New Collection(Of MasterFeeds)
        Dim uFeedBankFeed As cFeed_Master.MasterFeeds
        Dim sFilterCriteria As String = ""

        Try
            'readfeed ids from file
            If msFeedListToGetFeeds.Trim <> "" Then
                If File.Exists(msFeedListToGetFeeds) Then
                    ' The file is opened read-only and wrapped in a StreamReader. Both are closed
                    ' after the loop, and again in Finally if still open.
                    oFileStream = New FileStream(msFeedListToGetFeeds, FileMode.Open, FileAccess.Read)
                    If oFileStream Is Nothing = False Then
                        oStreamReader = New StreamReader(oFileStream)
                        If oStreamReader Is Nothing = False Then
                            bReturnStatus = True
                            While oStreamReader.EndOfStream = False
                                ' Getting one line from file
                                ' FeedName,SourceId,MillId
                                sStringLine = oStreamReader.ReadLine

                                ' Blank lines are skipped. Each line is split on commas into name,
                                ' source ID and mill ID, in that order, with no trimming: the line
                                ' Corn,S1,M1 gives name Corn, source S1 and mill M1. A line with
                                ' four or more fields stops reading and fails the whole list.
                                If sStringLine.Trim <> "" Then
                                    ' splitting line and converting it into array
                                    sLineElements = Split(sStringLine, ",")
                                    If sLineElements Is Nothing = False Then
                                        If sLineElements.Length > 3 Then
                                            msErrorMessage = GetLangString(m_InvalidRecordinFeedlist) + Space(1) + GetLangString(m_CheckFeedlist)
                                            bReturnStatus = False
                                            Exit While
                                        Else

                                            'ADDING VALUES IN FEED BANK FEED COLLECTION
                                            uFeedBankFeed = Nothing
                                            ' uFeedBankFeed was reset to Nothing just above, so no
                                            ' field from the previous line carries over into this
                                            ' entry.
                                            uFeedBankFeed.uFeed.sFeedName = CStr(sLineElements(0))
                                            uFeedBankFeed.uFeed.sFeedSourceID = CStr(sLineElements(1))
                                            uFeedBankFeed.uFeed.sFeedMillID = CStr(sLineElements(2))
                                            oFeedsTOGetFeedsFromFeedbank.Add(uFeedBankFeed)
                                        End If
                                    End If
                                End If
                            End While

                            ' Closing StreamReader object
                            oStreamReader.Close()
                            oStreamReader = Nothing
                        End If

                        ' Closing FileStream object
                        oFileStream.Close()
                        oFileStream = Nothing
                    End If

                Else
                    ' The missing-file message places the path and the feedbank name between
                    ' language strings.
                    msErrorMessage = GetLangString(m_DataCollectionFailed) + msFeedListToGetFeeds + GetLangString(m_NotExistsOn) _
                                  + msFeedbankName + GetLangString(m_PleaseVerify)

                End If
            Else
                msErrorMessage = GetLangString(m_provideValidFileNamePath)

            End If

            If bReturnStatus = True Then
                If oFeedsTOGetFeedsFromFeedbank Is Nothing = False Then

                    ' All feeds are fetched over one connection. Each WHERE clause qualifies its
                    ' columns with the Feeds table. A failed fetch clears the status, but the
                    ' remaining feeds are still fetched.
                    If cInit.Database.OpenConnection = True Then
                        For Each uFeedBankFeed In oFeedsTOGetFeedsFromFeedbank
                            sFilterCriteria = " WHERE Feeds.Name = " + moGlobalGen.QuotedString(uFeedBankFeed.uFeed.sFeedName, False) + " AND Feeds.SourceID = " + _
                                                moGlobalGen.QuotedString(uFeedBankFeed.uFeed.sFeedSourceID, False) + " AND Feeds.Mill_ID = " + moGlobalGen.QuotedString(uFeedBankFeed.uFeed.sFeedMillID, False)

                            If GetFeedsWithSelectionCriteria(sFilterCriteria, False) = False Then
                                bReturnStatus = False
                            End If
                        Next
                        cInit.Database.CloseConnection()
                    End If
                End If
            End If


            If bReturnStatus = True Then

                ' For Access databases, a header column named msTable_Feeds + "." + a key column
                ' name is renamed to the plain key name. Later lookups by the plain name then find
                ' it.
                If cInit.Database.DatabaseType = mCommonGlobals.DataSourceType.Access Then
                    If moFeed_Header.Columns.Contains(msTable_Feeds + "." + msFeedName) = True Then
                        moFeed_Header.Columns.Item(msTable_Feeds + "." + msFeedName).ColumnName = msFeedName
                    End If

                    If moFeed_Header.Columns.Contains(msTable_Feeds + "." + msSourceID) = True Then
                        moFeed_Header.Columns.Item(msTable_Feeds + "." + msSourceID).ColumnName = msSourceID
                    End If

                    If moFeed_Header.Columns.Contains(msTable_Feeds + "." + msMill_ID) = True Then
                        moFeed_Header.Columns.Item(msTable_Feeds + "." + msMill_ID).ColumnName = msMill_ID
                    End If

                End If

                If mbGetChemicalComponentValue = True Then
                    Dim iTotalChemicalCompCount As Integer = 16
                    ' The renames run only when moFeed_Data3 exists. moFeed_DefaultJalnenex is
                    ' renamed under the same check, without a separate test of its own.
                    If moFeed_Data3 Is Nothing = False Then
                        ' Assumes the first three columns of Feeds_Data_3 and Default_Jalnenex
                        ' are name, source and mill, in that order.
                        moFeed_Data3.Columns.Item(0).ColumnName = msFeedName
                        moFeed_Data3.Columns.Item(1).ColumnName = msSourceID
                        moFeed_Data3.Columns.Item(2).ColumnName = msMill_ID
                        moFeed_DefaultJalnenex.Columns.Item(0).ColumnName = msFeedName
                        moFeed_DefaultJalnenex.Columns.Item(1).ColumnName = msSourceID
                        moFeed_DefaultJalnenex.Columns.Item(2).ColumnName = msMill_ID

                    End If

                End If

                ' Mapping into the feed structures runs only after all the renames, and its result
                ' becomes the method's result.
                bReturnStatus = AssignFeedFromFBMToStructure()

            End If
            ' The steps above handle their own exceptions, so a failure there sets no message.
            If Not bReturnStatus AndAlso msErrorMessage = "" Then msErrorMessage = GetLangString(m_ErrorGettingFeeds)

        Catch ex As Exception
            msErrorMessage = GetLangString(m_ErrorGettingFeeds)
            bReturnStatus = False
            moException.HandleException(ex)
        Finally
            ' The reader and stream are closed here only if still open, which covers an exception
            ' raised mid-read. On the normal path they were already closed and set to Nothing.
            If oStreamReader Is Nothing = False Then
                oStreamReader.Close()
                oStreamReader = Nothing
            End If
            If oFileStream Is Nothing = False Then
                oFileStream.Close()
                oFileStream = Nothing
            End If
            GetFeedsFromFeedList = bReturnStatus
        End Try
    End Function

    ''' <summary>
    ''' Ensures that the header, Feeds_Data1, Feeds_Data2 and default amounts tables exist, filling
    ''' any that are Nothing through cInit.GetBlankDataTable. Existing tables are left untouched,
    ''' and nothing is created when the connection cannot be opened.
    ''' </summary>
    Private Sub GetBlankDatatable()
        Dim oDatabase As cDatabase = Nothing
        Try
            oDatabase = cInit.Database
            If oDatabase.OpenConnection = True Then
                If moFeed_Header Is Nothing = True Then
                    ' For the feed library source, the header comes from GetFeedDetails. Otherwise
                    ' an empty Feeds table is fetched and mapped into the structures.
                    If muSourceToGetFeeds = SourceForFeed.FromFeedLibrary Then
                        GetFeedDetails()
                    Else
                        moFeed_Header = cInit.GetBlankDataTable(msTable_Feeds, cInit.Database, "")
                        AssignFeedFromFBMToStructure()
                    End If

                End If
                If moFeed_Data1 Is Nothing = True Then
                    moFeed_Data1 = cInit.GetBlankDataTable(msTable_Feeds_Data1, cInit.Database, "")
                End If
                If moFeed_Data2 Is Nothing = True Then
                    moFeed_Data2 = cInit.GetBlankDataTable(msTable_Feeds_Data2, cInit.Database, "")
                End If
                If moFeed_DefaultJalnenex Is Nothing = True Then
                    moFeed_DefaultJalnenex = cInit.GetBlankDataTable(msTable_Feeds_DefAmounts, cInit.Database, "")
                End If
                oDatabase.CloseConnection()
            End If
            oDatabase = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Turns on every changed flag that UpdateDataFromDatatable checks for this feed, so that
    ''' method will write every chemical component group.
    ''' </summary>
    Private Sub SetFlagForAllComponentsChanged(ByVal iFeedIndex As Integer)
        'SETTING ALL FLAGS TO TRUE SO THAT WHEN SAVE TRIES TO GET ALL CHANGED CHEMICAL COMP AMOUNT VALUES
        Dim uFeed As New MasterFeeds
        Try
            ' The entry is read into a local copy, changed, and stored back at the same index
            ' below. Without that store-back the flags would stay on the copy.
            uFeed = muaMasterFeeds(iFeedIndex)
            uFeed.bIsAAValueChanged = True
            uFeed.bIsAdditivesValueChanged = True
            uFeed.bIsBioAvailValueChanged = True
            uFeed.bIsCHOValueChanged = True
            uFeed.bIsFATValueChanged = True
            uFeed.bIsGeneralValueChanged = True
            uFeed.bIsIDFAsValueChanged = True
            uFeed.bIsIDsValueChanged = True
            uFeed.bIsMineralValueChanged = True
            uFeed.bIsOptimizeValueChanged = True
            uFeed.bIsProtineValueChanged = True
            uFeed.bIsRatesValueChanged = True
            uFeed.bIsVitamineValueChanged = True
            uFeed.bIsMycotoxinValueChanged = True

            muaMasterFeeds(iFeedIndex) = uFeed
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            uFeed = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes each component group whose changed flag is set into its rows. Amino acids and
    ''' bio-availability go to the Data2 row, optimizers to the default amounts row and mycotoxins
    ''' to the Data3 row. The other groups go to the Data1 or Data2 row, plus the Data3 row for most
    ''' of them. Each call overwrites bReturnStatus, so the result is the status of the last group
    ''' written, or True when no flag is set.
    ''' </summary>
    Private Function UpdateDataFromDatatable(ByRef oFeed_Data1Row As DataRow, ByRef oFeed_Data2Row As DataRow, ByRef oFeed_Data3Row As DataRow, ByRef oFeed_DefaultJalnenexRow As DataRow, ByVal iFeedIndex As Integer) As Boolean
        Dim bReturnStatus As Boolean = True
        Try
            If muaMasterFeeds(iFeedIndex).bIsAAValueChanged Then
                bReturnStatus = UpdateChemicalComponents_AmioAcids(oFeed_Data2Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsAdditivesValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Additives(oFeed_Data2Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsBioAvailValueChanged Then
                bReturnStatus = UpdateChemicalComponents_BioAvails(oFeed_Data2Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsVitamineValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Vitamins(oFeed_Data2Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsMineralValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Minerals(oFeed_Data2Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsGeneralValueChanged Then
                bReturnStatus = UpdateChemicalComponents_General(oFeed_Data1Row, oFeed_Data3Row, iFeedIndex)

                ' NEl_3X is stored as is when the program uses metric units or unit conversion is
                ' skipped; otherwise it is converted to metric first. The calibration, GPN and FPN
                ' values that follow are copied without conversion.
                If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion = True Then
                    oFeed_Data2Row(msGeneral_NEl_3X) = FeedChemicalComponent(iFeedIndex).General_NEl_3X
                Else
                    oFeed_Data2Row(msGeneral_NEl_3X) = ConvertValueToMetricUnit(FeedChemicalComponent(iFeedIndex).General_NEl_3X, ConverionFor.ForVit_NEL)
                End If

                oFeed_Data2Row(msGeneral_Calibrate_Starch) = FeedChemicalComponent(iFeedIndex).General_Calibrate_Starch
                oFeed_Data2Row(msGeneral_Calibrate_Fiber) = FeedChemicalComponent(iFeedIndex).General_Calibrate_Fiber
                oFeed_Data2Row(msGeneral_GPN) = FeedChemicalComponent(iFeedIndex).General_GPN
                oFeed_Data2Row(msGeneral_FPN) = FeedChemicalComponent(iFeedIndex).General_FPN
            End If

            If muaMasterFeeds(iFeedIndex).bIsProtineValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Protines(oFeed_Data1Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsCHOValueChanged Then
                bReturnStatus = UpdateChemicalComponents_CHO(oFeed_Data1Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsRatesValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Rates(oFeed_Data1Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsIDsValueChanged Then
                bReturnStatus = UpdateChemicalComponents_IDs(oFeed_Data1Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsIDFAsValueChanged Then
                bReturnStatus = UpdateChemicalComponents_FAIDs(oFeed_Data1Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsFATValueChanged Then
                bReturnStatus = UpdateChemicalComponents_FAT(oFeed_Data1Row, oFeed_Data3Row, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsOptimizeValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Optimizers(oFeed_DefaultJalnenexRow, iFeedIndex)
            End If

            If muaMasterFeeds(iFeedIndex).bIsMycotoxinValueChanged Then
                bReturnStatus = UpdateChemicalComponents_Mycotoxin(oFeed_Data3Row, iFeedIndex)
            End If

        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)
        Finally
            UpdateDataFromDatatable = bReturnStatus
        End Try
    End Function

    ''' <summary>
    ''' Deletes a feed from the master feedbank.
    ''' </summary>
    ''' <param name="sFeedName"></param>
    ''' <param name="sSourceID"></param>
    ''' <param name="sMillID"></param>
    ''' <returns>
    ''' True if success
    ''' False if fails
    ''' </returns>
    Private Overloads Function DeleteFeed(ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean
        Dim bReturnStatus As Boolean = False
        Dim sSQLstring As String = ""
        Dim sFilterCriteria As String = ""
        Dim uaFeedToDelete() As DataRow = Nothing
        Dim uDeletedFeed As New MasterFeeds
        Dim iFeedIndex As Integer = 0

        Dim bIsFeedExists As Boolean = False
        Try


            ' The feed's position and structure are captured before anything is deleted, because
            ' the header lookup, the composite check and the removal from muaMasterFeeds all need
            ' them. IsFeedExits takes the mill ID before the source ID. A feed absent from the
            ' list is still deleted from the database.
            If IsFeedExits(sFeedName, sMillID, sSourceID, iFeedIndex) = True Then

                uDeletedFeed = New MasterFeeds
                uDeletedFeed = muaMasterFeeds(iFeedIndex)
                bIsFeedExists = True

            End If

            RaiseEvent DisplayMessage(GetLangString(skMSG_Deleting) + sFeedName + "," + sMillID + "," + sSourceID)

            ' Access deletes only Feeds_Data_3 and then Feeds. Other databases delete
            ' Default_Jalnenex, Feeds_Data_1, Feeds_Data_2, Feeds_Data_3 and finally Feeds. Each
            ' step runs only when the previous one left ErrorMsg empty, so a failure stops the
            ' chain, leaves the later tables unchanged and keeps the status False.
            If cInit.Database.DatabaseType = mCommonGlobals.DataSourceType.Access Then

                With cInit.Database
                    sSQLstring = "DELETE FROM Feeds_Data_3 WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                    ' On Access the change is logged after each statement, before that statement's
                    ' error is checked.
                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)

                    If .ErrorMsg = "" Then

                        sSQLstring = "DELETE FROM Feeds WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                        cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                        If .ErrorMsg = "" Then
                            bReturnStatus = True
                        End If
                    Else
                        bReturnStatus = False
                    End If
                End With
            Else


                With cInit.Database
                    sSQLstring = "DELETE FROM Default_Jalnenex WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)

                    If .ErrorMsg = "" Then
                        sSQLstring = "DELETE FROM Feeds_Data_1 WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                        If .ErrorMsg = "" Then
                            sSQLstring = "DELETE FROM Feeds_Data_2 WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                            If .ErrorMsg = "" Then
                                sSQLstring = "DELETE FROM Feeds_Data_3 WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                                If .ErrorMsg = "" Then
                                    sSQLstring = "DELETE FROM Feeds WHERE Name=" + moGlobalGen.QuotedString(sFeedName, False) + " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)
                                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLstring)
                                    If .ErrorMsg = "" Then
                                        bReturnStatus = True
                                        ' On the other databases the change is logged once, only
                                        ' after all five deletes succeed.
                                        cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                    End If
                                End If

                            End If

                        End If

                    End If

                End With
            End If


            ' After a database success, the same key filter removes the first matching row from
            ' each cached table. AcceptChanges then takes the row out of the table instead of
            ' leaving it marked Deleted.
            If bReturnStatus = True Then
                'delete from datatable too
                sFilterCriteria = "Name=" + moGlobalGen.QuotedString(sFeedName, False) + _
                                  " AND SourceID=" + moGlobalGen.QuotedString(sSourceID, False) + _
                                  " AND Mill_ID=" + moGlobalGen.QuotedString(sMillID, False)

                'feed data 1
                If moFeed_Data1 Is Nothing = False Then
                    uaFeedToDelete = moFeed_Data1.Select(sFilterCriteria)
                    If uaFeedToDelete Is Nothing = False Then
                        If uaFeedToDelete.Length > 0 Then
                            uaFeedToDelete(0).Delete()
                            moFeed_Data1.AcceptChanges()
                        End If
                    End If
                End If

                'feed data 2
                If moFeed_Data2 Is Nothing = False Then
                    uaFeedToDelete = moFeed_Data2.Select(sFilterCriteria)
                    If uaFeedToDelete Is Nothing = False Then
                        If uaFeedToDelete.Length > 0 Then
                            uaFeedToDelete(0).Delete()
                            moFeed_Data2.AcceptChanges()
                        End If
                    End If
                End If

                'default amounts
                If moFeed_DefaultJalnenex Is Nothing = False Then
                    uaFeedToDelete = moFeed_DefaultJalnenex.Select(sFilterCriteria)
                    If uaFeedToDelete Is Nothing = False Then
                        If uaFeedToDelete.Length > 0 Then
                            uaFeedToDelete(0).Delete()
                            moFeed_DefaultJalnenex.AcceptChanges()
                        End If
                    End If
                End If

                'feed header
                If moFeed_Header Is Nothing = False AndAlso bIsFeedExists = True Then
                    ' The header row is matched by the FeedIndex value from the captured
                    ' structure, not by name, so it is skipped when the feed was not in
                    ' muaMasterFeeds.
                    sFilterCriteria = "FeedIndex=" + CStr(uDeletedFeed.iFeedIndex)
                    uaFeedToDelete = moFeed_Header.Select(sFilterCriteria)

                    If uaFeedToDelete Is Nothing = False Then
                        If uaFeedToDelete.Length > 0 Then
                            uaFeedToDelete(0).Delete()
                            moFeed_Header.AcceptChanges()
                        End If
                    End If
                End If


                ' FeedType must be read here, before the index-based DeleteFeed call below.
                ' Composite feeds are queued in mColDeletedFeeds for DeleteCompositeAsFeed.
                If bIsFeedExists = True AndAlso FeedType(iFeedIndex) = "Composite" Then
                    'ONLY COMPOSITES CAN BE DELETED FROM ARRAY
                    If mColDeletedFeeds Is Nothing = True Then
                        mColDeletedFeeds = New Collection(Of MasterFeeds)
                    End If
                    mColDeletedFeeds.Add(uDeletedFeed)
                End If

                If bIsFeedExists = True Then
                    ' The index-based overload runs first. Only when it succeeds is the captured
                    ' structure removed from muaMasterFeeds, and that removal's result becomes the
                    ' return value.
                    If DeleteFeed(iFeedIndex) = True Then
                        bReturnStatus = muaMasterFeeds.Remove(uDeletedFeed)
                    End If
                End If

            Else
                ' A failed database delete leaves every cached table and the list unchanged and
                ' sets the failure message.
                bReturnStatus = False
                msErrorMessage = GetLangString(m_FailedToDeleteFeed)
            End If

        Catch ex As Exception
            bReturnStatus = False
            msErrorMessage = GetLangString(m_FailedToDeleteFeed)
            moException.HandleException(ex)
        Finally
            ' The empty message clears the progress text raised at the start, on every path.
            RaiseEvent DisplayMessage("")
            uDeletedFeed = Nothing
            DeleteFeed = bReturnStatus
        End Try

    End Function

    ''' <summary>
    ''' Drains mColDeletedFeeds, which DeleteFeed fills. For each queued feed it gathers the
    ''' Composite_Feeds rows that use it into one table, then deletes the composite with that name,
    ''' mill and source. An empty or missing queue returns True. A failed DeleteComposite makes the
    ''' result False, but the rest are still attempted, and the queue is cleared after the loop
    ''' unless an exception occurs.
    ''' </summary>
    Private Function DeleteCompositeAsFeed() As Boolean
        Dim bReturnStatus As Boolean = False
        Dim oComposite As cComposite_Master = Nothing
        Dim iCompIndex As Integer = 0

        Dim oCompositeFeedDataTable As DataTable = Nothing
        Dim sSQLString As String = ""
        Try

            If mColDeletedFeeds Is Nothing = False Then
                If mColDeletedFeeds.Count > 0 Then
                    Dim uFeed As New MasterFeeds
                    'GETTING FEEDS DATA
                    If cInit.Database.OpenConnection = True Then
                        For iCompIndex = 0 To mColDeletedFeeds.Count - 1
                            uFeed = mColDeletedFeeds.Item(iCompIndex)

                            sSQLString = " SELECT * FROM Composite_Feeds" & _
                                        " WHERE " & _
                                        " FeedName = " & moGlobalGen.QuotedString(uFeed.uFeed.sFeedName, False) & _
                                        " AND FeedSourceID = " & moGlobalGen.QuotedString(uFeed.uFeed.sFeedSourceID, False) & _
                                        " AND FeedMill_ID = " + moGlobalGen.QuotedString(uFeed.uFeed.sFeedMillID, False)

                            ' The first query result becomes the table, and later results are
                            ' merged into it.
                            If oCompositeFeedDataTable Is Nothing Then

                                oCompositeFeedDataTable = cInit.Database.GetDataTableUsingDataReader(sSQLString, "CompositeFeed")
                            Else
                                oCompositeFeedDataTable.Merge(cInit.Database.GetDataTableUsingDataReader(sSQLString, "CompositeFeed"))
                            End If

                            uFeed = Nothing
                        Next
                        cInit.Database.CloseConnection()
                    End If 'DATABASE OPEN
                    'NOW DELTING FROM COMPOSITE MASTER
                    bReturnStatus = True
                    ' This loop runs even when the connection for gathering rows could not be
                    ' opened.
                    For iCompIndex = 0 To mColDeletedFeeds.Count - 1

                        oComposite = New cComposite_Master
                        ' DeleteComposite takes the mill ID before the source ID.
                        If oComposite.DeleteComposite(mColDeletedFeeds(iCompIndex).uFeed.sFeedName, mColDeletedFeeds(iCompIndex).uFeed.sFeedMillID, mColDeletedFeeds(iCompIndex).uFeed.sFeedSourceID) = False Then
                            bReturnStatus = False
                        End If
                    Next
                    mColDeletedFeeds.Clear()

                Else
                    bReturnStatus = True
                End If
            Else
                bReturnStatus = True
            End If


        Catch ex As Exception
            bReturnStatus = False
            moException.HandleException(ex)
        Finally
            oComposite = Nothing
            DeleteCompositeAsFeed = bReturnStatus
        End Try
    End Function

#End Region

End Class
