Option Strict Off
Option Explicit On

Partial Public Class cImportExportFeeds
    Inherits cFeed

    ''' <summary>
    ''' Final save of a feed import: every matching feed is written into its master feed at each mill
    ''' chosen for it (added there if that mill has no feed with its source ID), then the master
    ''' feedbank is saved.
    ''' </summary>
    Private Function SaveMatchingFeeds() As Boolean
        Dim bRetVal As Boolean = False
        Try
            For Each uFeed As ImportedFeedsDetails In mColMatchingFeed
                For Each sMillID As String In uFeed.oColMillToTransfer
                    SetImportedFeedInMaster(uFeed, sMillID, GetMasterFeedIndex(uFeed.oFeedDetails.sFeedSourceID, sMillID))
                Next
            Next
            bRetVal = moMasterFeeds.SaveFeedDetails()
            If Not bRetVal Then msErrorMessage = moMasterFeeds.ErrorMessage
        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Adds every mismatched feed to the master feedbank at each mill chosen for it, with the values
    ''' mapped from the import, then saves.
    ''' </summary>
    Private Function SaveMisMatchingFeeds() As Boolean
        Dim bRetVal As Boolean = False
        Try
            For Each uFeed As ImportedFeedsDetails In mColMisMatchFeeds
                For Each sMillID As String In uFeed.oColMillToTransfer
                    SetImportedFeedInMaster(uFeed, sMillID, -1)
                Next
            Next
            bRetVal = moMasterFeeds.SaveFeedDetails()
            If Not bRetVal Then msErrorMessage = moMasterFeeds.ErrorMessage
        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Price-only import: the imported price, converted from the chosen pricing unit as ImportData does
    ''' for an XF1 price file, goes into the master feed with the same source ID at each chosen mill;
    ''' nutrients are left as they are.
    ''' </summary>
    Private Function SaveMatchingFeedsPrices() As Boolean
        Dim bRetVal As Boolean = False
        Dim iMasterIndex As Integer
        Try
            moMasterFeeds.ImportOnlyPrices = True
            For Each uFeed As ImportedFeedsDetails In mColMatchingFeed
                For Each sMillID As String In uFeed.oColMillToTransfer
                    iMasterIndex = GetMasterFeedIndex(uFeed.oFeedDetails.sFeedSourceID, sMillID)
                    If iMasterIndex >= 0 Then
                        moMasterFeeds.FeedPrice(iMasterIndex) = mGlobal.ConvertPrice(uFeed.oFeedDetails.nFeedPrice, muPricingUnit)
                        moMasterFeeds.PriceLastEditedOn(iMasterIndex) = Now
                        moMasterFeeds.IsFeedEdited(iMasterIndex) = True
                    End If
                Next
            Next
            bRetVal = moMasterFeeds.SaveFeedDetails()
            If Not bRetVal Then msErrorMessage = moMasterFeeds.ErrorMessage
        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Index of the master feed with this source ID at this mill, or -1.
    ''' </summary>
    Private Function GetMasterFeedIndex(ByVal sSourceID As String, ByVal sMillID As String) As Integer
        Dim oRows() As DataRow = moMasterFeeds.FeedsDataTable.Select("SourceID=" & moGlobalGen.QuotedString(sSourceID.Trim, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False))
        If oRows.Length > 0 Then Return moGlobalGen.CInt1("" & oRows(0).Item("FeedIndex"))
        Return -1
    End Function

    ''' <summary>
    ''' Writes one imported feed into master feed iMasterIndex, or into a new master feed at sMillID
    ''' when iMasterIndex is -1. A matched feed keeps its master name unless ChangeIngNameWithImportFile.
    ''' </summary>
    Private Sub SetImportedFeedInMaster(ByVal uFeed As ImportedFeedsDetails, ByVal sMillID As String, ByVal iMasterIndex As Integer)
        With moMasterFeeds
            If iMasterIndex < 0 Then
                If Not .AddFeed(iMasterIndex, uFeed.oFeedDetails.sFeedName.Trim, uFeed.oFeedDetails.sFeedSourceID.Trim, sMillID) Then Exit Sub
                .FeedType(iMasterIndex) = uFeed.oFeedDetails.sFeedType
                If uFeed.iMaterFeedIndexAssigned >= 0 And Not uFeed.bIsMatchingFeed Then .FeedType(iMasterIndex) = moFeedsForAssignigMisMatchData.FeedType(uFeed.iMaterFeedIndexAssigned)
                .IsFeedPurchased(iMasterIndex) = True
            ElseIf mbChangeIngNameWithImportFile Then
                .FeedName(iMasterIndex) = uFeed.oFeedDetails.sFeedName.Trim
            End If
            .FeedChemicalComponent(iMasterIndex) = uFeed.oFeedDetails.oChemicalComponents
            .FeedPrice(iMasterIndex) = uFeed.oFeedDetails.nFeedPrice
            .LastEditedOn(iMasterIndex) = Now
            .LastEditedBy(iMasterIndex) = cInit.CurrentLoggedInUser
            .PriceLastEditedOn(iMasterIndex) = Now
            .IsFeedEdited(iMasterIndex) = True
        End With
    End Sub

End Class
