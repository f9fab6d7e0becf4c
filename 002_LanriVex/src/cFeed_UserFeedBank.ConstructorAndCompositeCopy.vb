' Copies composite feeds from a master composite source into the user feedbank, and can also empty
' a user feedbank of all its feeds and composites. The constructor gives the class empty feedbank
' and feed-type tables. GetCompositeDetailsFromMaster later passes the feedbank table on to a
' cComposite_UserFeedbank. That method loads the composites named in a DataTable from a
' cComposite_Master and copies each composite and its feeds into the user composite bank. It calls
' itself for any feed that is itself a composite, then saves the bank.
' DeleteAllFeedsAndcompositeFromUserFeedbank clears the feed tables and then the composite tables
' inside one transaction, and commits only when every delete reports no error.
Option Strict Off
Option Explicit On

Imports SSIExportSolver
Imports SSIExportImport
Imports PriroZo


Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

#Region " Private Declarations "
    ''' <summary>
    ''' Cleared at the start of every GetCompositeDetailsFromMaster call, recursive calls included,
    ''' so entries from an earlier fetch never carry over into the next one.
    ''' </summary>
    Private muaUserFeedbanksFeeds As New System.Collections.ObjectModel.Collection(Of UserFeedbankFeeds)
    Private msFeedSearchString As String = ""
    Private msErrorMessage As String = ""
    Private mbSaveFromFeedList As Boolean = False
    Private mbFillFeedAsComposite As Boolean = False
    Private mbSaveFeedDetails As Boolean = True
    Private msFeedListSavedMessage As String = ""
    Private mbSaveFeedAsComposite As Boolean = False
    Private msLogFileName As String = ""
    ''' <summary>
    ''' Feedbank format version. GetCompositeDetailsFromMaster copies a composite feed's lab, lab
    ''' sample ID and sample submission date only when this is 12.0 or higher, so at the default of
    ''' 0 those three fields are skipped.
    ''' </summary>
    Private mnFeedBankVersion As Single = 0
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Both selection tables are replaced with empty DataTables before InitializeCommmonObject
    ''' runs. As a result, moFeedBanksToGetFeeds is a table rather than Nothing right after
    ''' construction, which matters because GetCompositeDetailsFromMaster hands it to the composite
    ''' bank.
    ''' </summary>
    Public Sub New()
        moFeedBanksToGetFeeds = New DataTable()
        moFeedTypesToGetFeed = New DataTable()
        InitializeCommmonObject()
    End Sub

#End Region

#Region " Private subroutines "

    ''' <summary>
    ''' Takes a DataTable whose rows name composites (Name, mill ID and source ID columns) and
    ''' copies those composites from the master into the user composite bank. It returns the result
    ''' of SaveCompositeDetails. It returns False when GetComposites fails, when the master finds no
    ''' composites, or when an exception is caught.
    ''' </summary>
    Private Function GetCompositeDetailsFromMaster(ByVal oCompositeToGetDetail As DataTable) As Boolean

        Dim oMasterCompositeDataset As cComposite_Master = Nothing
        Dim bCompositeFromMasterFetched As Boolean = False
        Dim iCompositeCounter As Integer = 0
        Dim iFeedCounter As Integer = 0
        Dim iNoOfCompositesInDetailFeedbank As Integer = 0
        Dim iNoOfFeedsInComposites As Integer = 0
        Dim oCompositeBank As cComposite_UserFeedbank = Nothing
        Dim oCompositeToCollectDetail As DataTable = Nothing
        Dim oTempRow As DataRow
        Dim bFeedPresentInUserFeedbank As Boolean

        Try
            muaUserFeedbanksFeeds.Clear()
            oMasterCompositeDataset = New cComposite_Master()
            oMasterCompositeDataset.CompositeDataToGetComposites = oCompositeToGetDetail
            ' This is set before GetComposites runs, so the master load works with the program's
            ' default batch weight rather than an unset amount.
            oMasterCompositeDataset.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
            ' Progress messages from the master are routed to UpdateStatus, so the user sees
            ' status text while composites load.
            AddHandler oMasterCompositeDataset.ShowMessage, AddressOf UpdateStatus
            If (oMasterCompositeDataset.GetComposites(True) = True) Then
                If (oMasterCompositeDataset.NoOfCompositesInMasterFeedbank > 0) Then
                    'Add the details of composite feeds into the user composite feedbank
                    oCompositeBank = New cComposite_UserFeedbank()
                    AddHandler oCompositeBank.DisplayMessage, AddressOf UpdateStatus
                    AddHandler oCompositeBank.ShowMessage, AddressOf UpdateStatus
                    ' The composite bank receives this object's feedbank selection table, the one
                    ' the constructor created or a later caller replaced.
                    oCompositeBank.FeedbanksToGetComposites = moFeedBanksToGetFeeds
                    ' Walks the master composites by position, from 0 to the count minus one. A
                    ' count of zero was already ruled out by the check above.
                    For iCompositeCounter = 0 To (oMasterCompositeDataset.NoOfCompositesInMasterFeedbank - 1)
                        ' Announces each composite before it is copied: the text GetLangString
                        ' returns for 207, followed by the composite name.
                        RaiseEvent DisplayMessage(mGlobal.GetLangString(207) & oMasterCompositeDataset.CompositeName(iCompositeCounter))
                        ' Creates the target composite slot; every property write below addresses
                        ' the slot index passed here. The company ID comes from cCompany, not from
                        ' the master row.
                        oCompositeBank.AddComposite(iNoOfCompositesInDetailFeedbank, oMasterCompositeDataset.CompositeName(iCompositeCounter), _
                                                    oMasterCompositeDataset.CompositeMillID(iCompositeCounter), oMasterCompositeDataset.CompositeSourceID(iCompositeCounter), _
                                                    cCompany.CompanyId)
                        oCompositeBank.CompositePasswordLable(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositePasswordLable(iCompositeCounter)
                        oCompositeBank.CompositePrice(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositePrice(iCompositeCounter)
                        ' The master's lock flag is negated before it is stored, so a master
                        ' composite reporting True is written into the user bank as False, and the
                        ' reverse.
                        oCompositeBank.IsCompositeLocked(iNoOfCompositesInDetailFeedbank) = Not oMasterCompositeDataset.IsCompositeLocked(iCompositeCounter)
                        oCompositeBank.IsWorkingPriceSet(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.IsWorkingPriceSet(iCompositeCounter)
                        oCompositeBank.CompositeNotes(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeNotes(iCompositeCounter)
                        oCompositeBank.CompositeChemicalComponent(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeChemicalComponent_DM(iCompositeCounter)
                        oCompositeBank.CompositeLab(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeLab(iCompositeCounter)
                        oCompositeBank.CompositeLabSampleID(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeLabSampleID(iCompositeCounter)
                        oCompositeBank.CompositeSubmissionDate(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeSubmissionDate(iCompositeCounter)
                        ' A missing date is either DBNull or equal to the midnight date literal.
                        ' In that case the copy gets today's date instead of the master's value.
                        If (IsDBNull(oMasterCompositeDataset.CompositeLastEditedOn(iCompositeCounter)) = False And _
                            oMasterCompositeDataset.CompositeLastEditedOn(iCompositeCounter) <> CDate("#12:00:00 AM#")) Then
                            oCompositeBank.CompositeLastEditedOn(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeLastEditedOn(iCompositeCounter)
                        Else
                            oCompositeBank.CompositeLastEditedOn(iNoOfCompositesInDetailFeedbank) = Now.Date
                        End If
                        ' Uses the same rule as the last-edited date. A price date that is DBNull
                        ' or the midnight literal becomes today's date.
                        If (IsDBNull(oMasterCompositeDataset.CompositePriceLastEditedOn(iCompositeCounter)) = False And _
                            oMasterCompositeDataset.CompositePriceLastEditedOn(iCompositeCounter) <> CDate("#12:00:00 AM#")) Then
                            oCompositeBank.CompositePriceLastEditedOn(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositePriceLastEditedOn(iCompositeCounter)
                        Else
                            oCompositeBank.CompositePriceLastEditedOn(iNoOfCompositesInDetailFeedbank) = Now.Date
                        End If
                        oCompositeBank.CompositeTAG_ID(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeTAG_ID(iCompositeCounter)
                        oCompositeBank.CompositeALT_ID_1(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeALT_ID_1(iCompositeCounter)
                        oCompositeBank.CompositeALT_ID_2(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeALT_ID_2(iCompositeCounter)
                        oCompositeBank.CompositeALT_ID_3(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeALT_ID_3(iCompositeCounter)
                        oCompositeBank.CompositeALT_ID_4(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeALT_ID_4(iCompositeCounter)
                        oCompositeBank.CompositeJALNENEXSourceID(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeJALNENEXSourceID(iCompositeCounter)
                        oCompositeBank.CompositeJALNENEXName(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeJALNENEXName(iCompositeCounter)
                        oCompositeBank.CompositeJALNENEXCreatedDate(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeJALNENEXCreatedDate(iCompositeCounter)
                        oCompositeBank.CompositeProductType(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeProductType(iCompositeCounter)
                        oCompositeBank.CompositeDisplayNutrientSpecs(iNoOfCompositesInDetailFeedbank) = oMasterCompositeDataset.CompositeDisplayNutrientSpecs(iCompositeCounter)
                        ' Copies each feed of the current master composite. Feeds are read from
                        ' the master by iFeedCounter, from 0 to that composite's feed count minus
                        ' one.
                        For iFeedCounter = 0 To oMasterCompositeDataset.NoOfFeedsInComposites(iCompositeCounter) - 1
                            oCompositeBank.AddFeedInComposite(iNoOfCompositesInDetailFeedbank, iNoOfFeedsInComposites, _
                                                              oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedName(iFeedCounter), _
                                                              oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedMillID(iFeedCounter), _
                                                              oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedSourceID(iFeedCounter))
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedType(iFeedCounter) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedType(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedPercentageValue_DM(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedPercentageValue_DM(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).IsFeedAsComposite(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).IsFeedAsComposite(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedChemicalComponent(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedChemicalComponent(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedPrice(iFeedCounter) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedPrice(iFeedCounter)
                            ' Applies the same missing-date rule to the feed's last-edited date:
                            ' DBNull or midnight becomes today.
                            If (IsDBNull(oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter)) = False And _
                                oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter) <> CDate("#12:00:00 AM#")) Then
                                oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).LastEditedOn(iFeedCounter) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter)
                            Else
                                oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).LastEditedOn(iFeedCounter) = Now.Date
                            End If
                            ' A feed's price date has a two-step fallback. First it uses the
                            ' master's own price date. If that is missing, it uses the feed's
                            ' last-edited date. If that is missing too, it uses today. For
                            ' example, when the price date is DBNull but the last-edited date is a
                            ' real date, the price date receives the last-edited date.
                            If (IsDBNull(oMasterCompositeDataset.FeedDetails(iCompositeCounter).PriceLastEditedOn(iFeedCounter)) = False And _
                                oMasterCompositeDataset.FeedDetails(iCompositeCounter).PriceLastEditedOn(iFeedCounter) <> CDate("#12:00:00 AM#")) Then
                                oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).PriceLastEditedOn(iFeedCounter) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).PriceLastEditedOn(iFeedCounter)
                            Else
                                If (IsDBNull(oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter)) = False And _
                                     oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter) <> CDate("#12:00:00 AM#")) Then
                                    oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).PriceLastEditedOn(iFeedCounter) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).LastEditedOn(iFeedCounter)
                                Else
                                    oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).PriceLastEditedOn(iFeedCounter) = Now.Date
                                End If
                            End If
                            ' Lab fields are copied only for feedbank version 12.0 or higher. At
                            ' lower versions this method does not write them at all.
                            If (mnFeedBankVersion >= 12.0) Then
                                oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedLab(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedLab(iFeedCounter)
                                oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).FeedLabSampleID(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedLabSampleID(iFeedCounter)
                                ' The sample submission date is kept only if it is none of four
                                ' empty markers: DBNull, the midnight literal, the 12/30/1899 base
                                ' date and the 01/01/0001 minimum date. Any of those is replaced
                                ' by a fixed default date that is parsed from a string and stored
                                ' as a short date string, which works here through the implicit
                                ' conversion that Option Strict Off allows.
                                If (IsDBNull(oMasterCompositeDataset.FeedDetails(iCompositeCounter).SampleSubmissionDate(iFeedCounter)) = False And _
                                    oMasterCompositeDataset.FeedDetails(iCompositeCounter).SampleSubmissionDate(iFeedCounter) <> CDate("#12:00:00 AM#") And _
                                    oMasterCompositeDataset.FeedDetails(iCompositeCounter).SampleSubmissionDate(iFeedCounter) <> #12/30/1899# And _
                                    oMasterCompositeDataset.FeedDetails(iCompositeCounter).SampleSubmissionDate(iFeedCounter) <> CDate("#01/01/0001#")) Then
                                    oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).SampleSubmissionDate(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).SampleSubmissionDate(iFeedCounter)
                                Else
                                    oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).SampleSubmissionDate(iNoOfFeedsInComposites) = Date.Parse("1/1/1900").Date.ToShortDateString()
                                End If
                            End If
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).TAG_ID(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).TAG_ID(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).ALT_ID_1(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).ALT_ID_1(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).ALT_ID_2(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).ALT_ID_2(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).ALT_ID_3(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).ALT_ID_3(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).ALT_ID_4(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).ALT_ID_4(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).AMTSID(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).AMTSID(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).JALNENEX_Name(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).JALNENEX_Name(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).JALNENEX_CreateDate(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).JALNENEX_CreateDate(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).ProductType(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).ProductType(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).Display_Formula(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).Display_Formula(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).IWPCompositeFeed(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).IWPCompositeFeed(iFeedCounter)
                            oCompositeBank.FeedDetails(iNoOfCompositesInDetailFeedbank).Density(iNoOfFeedsInComposites) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).Density(iFeedCounter)
                            ' A feed that is itself a composite has its own feed list in the
                            ' master. This branch builds a one-row request for that feed and calls
                            ' this method again on it, so nested composites are copied as well.
                            If (oMasterCompositeDataset.FeedDetails(iCompositeCounter).IsFeedAsComposite(iFeedCounter) = True) Then
                                ' Clone copies the caller's table structure but none of its rows.
                                ' The new table therefore has the same columns and holds only the
                                ' one row added below.
                                oCompositeToCollectDetail = oCompositeToGetDetail.Clone()
                                oTempRow = oCompositeToCollectDetail.NewRow()
                                With oTempRow
                                    ' The column names Name, msMill_ID and msSourceID must exist
                                    ' in the caller's table schema. If one is missing, Item
                                    ' throws, the Catch below runs, and this call returns False.
                                    .Item("Name") = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedName(iFeedCounter)
                                    .Item(msMill_ID) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedMillID(iFeedCounter)
                                    .Item(msSourceID) = oMasterCompositeDataset.FeedDetails(iCompositeCounter).FeedSourceID(iFeedCounter)
                                End With
                                oCompositeToCollectDetail.Rows.Add(oTempRow)
                                ' The recursive call runs its own master load and its own save
                                ' before this outer loop continues. Its result goes into
                                ' bFeedPresentInUserFeedbank and does not affect the value this
                                ' call returns.
                                bFeedPresentInUserFeedbank = GetCompositeDetailsFromMaster(oCompositeToCollectDetail)
                            End If
                        Next
                    Next

                    ' The bank is saved once, after all composites and feeds have been added. Its
                    ' success becomes this method's result.
                    bCompositeFromMasterFetched = oCompositeBank.SaveCompositeDetails

                End If

            End If
        Catch excep As Exception
            ' Any exception makes the method return False and is passed to moException, not
            ' rethrown to the caller.
            bCompositeFromMasterFetched = False
            moException.HandleException(excep)
        Finally
            oMasterCompositeDataset = Nothing
            oCompositeBank = Nothing
            ' Assigning the function name inside Finally sets the return value on both the normal
            ' path and the exception path.
            GetCompositeDetailsFromMaster = bCompositeFromMasterFetched
        End Try
    End Function

    ''' <summary>
    ''' Empties every feed table and every composite table of the given user feedbank through its
    ''' first connection object. It returns True only when all deletes in both groups ran without an
    ''' error message. It returns False if the feedbank or its connection object is Nothing, or if
    ''' the connection fails to open.
    ''' </summary>
    Private Function DeleteAllFeedsAndcompositeFromUserFeedbank(ByVal oUserFeedbank As cFeedbank) As Boolean

        Dim sQuery As String = ""
        Dim bBeginTrans As Boolean = False
        Dim bConnectionOpen As Boolean = False
        Dim oLocalDb As cDatabase = Nothing
        Dim bAllFeedsDeleted As Boolean = False

        Try

            ' If the feedbank is Nothing, nothing is opened or deleted and the method returns
            ' False.
            If ((oUserFeedbank Is Nothing) = False) Then
                oLocalDb = oUserFeedbank.UserFeedbankConnectionObject(0)
                If (oLocalDb Is Nothing = False) Then
                    With oLocalDb
                        If (.OpenConnection() = True) Then
                            bConnectionOpen = True
                            ' bBeginTrans records whether BeginTrans succeeded. If it did not, the
                            ' deletes still run, but the code afterwards neither commits nor rolls
                            ' back.
                            bBeginTrans = .BeginTrans()

                            'Delete all values from the feed tables
                            sQuery = "DELETE FROM Feeds_DefaultJalnenex"
                            ' Each delete runs only if the previous one left ErrorMsg empty. The
                            ' first delete that reports an error stops the chain and leaves
                            ' bAllFeedsDeleted False.
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                            If (.ErrorMsg = "") Then
                                sQuery = "DELETE FROM Feeds_Chemical_III"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If (.ErrorMsg = "") Then
                                    sQuery = "DELETE FROM Feeds_Chemical_II"
                                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                    If (.ErrorMsg = "") Then
                                        sQuery = "DELETE FROM Feeds_Chemical"
                                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                        If (.ErrorMsg = "") Then
                                            sQuery = "DELETE FROM Feeds"
                                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                            If (.ErrorMsg = "") Then
                                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                                bAllFeedsDeleted = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Composite tables are cleared only after every feed table delete has
                            ' succeeded. The flag is cleared first, so that only a full run of the
                            ' composite deletes sets it again.
                            If (bAllFeedsDeleted = True) Then
                                bAllFeedsDeleted = False
                                sQuery = "DELETE FROM CompositeFeeds_DefaultJalnenex"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If (.ErrorMsg = "") Then
                                    sQuery = "DELETE FROM CompositeFeeds_Chemical_III"
                                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                    If (.ErrorMsg = "") Then
                                        sQuery = "DELETE FROM CompositeFeeds_Chemical_II"
                                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                        If (.ErrorMsg = "") Then
                                            sQuery = "DELETE FROM CompositeFeeds_Chemical"
                                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                            If (.ErrorMsg = "") Then
                                                sQuery = "DELETE FROM CompositeFeeds"
                                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                                If (.ErrorMsg = "") Then
                                                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                                    bAllFeedsDeleted = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' This is the normal end of the transaction. Only when both delete
                            ' groups completed is the work committed; any stop partway through
                            ' rolls back every delete already made.
                            If (bBeginTrans = True) Then
                                If (bAllFeedsDeleted = True) Then
                                    'all deletes have succeded
                                    .CommitTrans()
                                Else
                                    'all deletes are not successful
                                    .RollbackTrans()

                                End If
                            End If
                            ' Clearing this flag stops the Finally block from ending the
                            ' transaction a second time.
                            bBeginTrans = False

                            ' Closing here and clearing bConnectionOpen stops the Finally block
                            ' from closing the connection a second time.
                            .CloseConnection()
                            bConnectionOpen = False
                        End If
                    End With
                End If
            End If


        Catch excep As Exception
            ' The exception is handed to moException and not rethrown, so the caller sees only the
            ' False result.
            moException.HandleException(excep)

        Finally
            ' The transaction is still marked open only when an exception was raised after
            ' BeginTrans and before the normal commit or rollback. In that case the same flag rule
            ' decides it, and any failed run is rolled back.
            If (bBeginTrans = True) Then
                If (bAllFeedsDeleted = True) Then
                    'all deletes have succeded
                    oLocalDb.CommitTrans()
                Else
                    'all deletes are not successful
                    oLocalDb.RollbackTrans()

                End If
            End If
            ' Closes the connection only if the exception path left it open.
            If (bConnectionOpen = True) Then
                oLocalDb.CloseConnection()
            End If
            ' The result is set in Finally so it is returned on every path: True only when both
            ' the feed deletes and the composite deletes finished.
            DeleteAllFeedsAndcompositeFromUserFeedbank = bAllFeedsDeleted
        End Try

    End Function

#End Region

#Region " Public declarations "

    ''' <summary>
    ''' Signature for handlers that receive a single status message string.
    ''' </summary>
    Public Delegate Sub DisplayMessageEventHandler(ByVal sMessage As String)

    ''' <summary>
    ''' Element type held in muaUserFeedbanksFeeds. It stores one feed's source, working price,
    ''' density, data source, purchase and edit flags, and its index.
    ''' </summary>
    Private Structure UserFeedbankFeeds
        Dim sFeedSource As String
        Dim nFeedWorkingPrice As Single
        Dim bIdFeedHasIndependentWkgPrice As Boolean
        Dim bIdFeedAvailableInMill As Boolean
        Dim nFeedDensity As Single
        Dim sFeedDataSource As String
        Dim bIsFeedPurchased As Boolean
        Dim bIsFeedEdited As Boolean
        Dim iFeedIndex As Integer
    End Structure

#End Region

End Class
