' Keeps a composite's data in step with the composite table and the master feedbank. The
' composite's data lives in mColMasterComposites and the Composite* properties. One method scales
' a nutrient value by a composite component's DM share and by a feed's DM or as-fed percentage.
' Another writes one moCompositeData row per composite-and-feed pair, finding each row by a
' DataTable filter and adding it only if none matches. A third saves a single composite as a feed
' through a cFeed_Master. It then records that feed in moCompositeAsFeed under the composite's
' one-based index. Every method reports errors through moException and returns 0 or False instead
' of throwing.
Imports PriroZo
Imports System.Collections.ObjectModel
Partial Public Class cComposite_Master
    Inherits cComposite
    ''' <summary>
    ''' Returns the part of nNutVale that one feed adds to a composite. The result is the value
    ''' times the component's General_DM as a fraction, times that feed's percentage.
    ''' muDoCalculationFor chooses the DM percentage or the as-fed one.
    ''' </summary>
    Private Function CalculateEachChemicalComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer, ByVal nNutVale As Single) As Single
        Dim nCalculatedVal As Single = 0.0
        Try
            ' Example: nNutVale 20, General_DM 50 and a feed percentage of 0.4 give 20 * 0.5 * 0.4
            ' = 4. Only the feed percentage changes between the two branches.
            If muDoCalculationFor = CalculationAsPer.AsDM Then
                nCalculatedVal = nNutVale * (CompositeChemicalComponent_DM(iCompIndex).General_DM / 100) * (mColMasterComposites(iCompIndex).oCompFeedDetails.FeedPercentageValue_DM(iFeedIndex))
            Else
                nCalculatedVal = nNutVale * (CompositeChemicalComponent_DM(iCompIndex).General_DM / 100) * (mColMasterComposites(iCompIndex).oCompFeedDetails.FeedPercentageValue_AsFed(iFeedIndex))
            End If

        Catch ex As Exception
            ' On an index or lookup failure the feed adds 0, so a caller that sums these values
            ' still gets a number.
            nCalculatedVal = 0.0
            moException.HandleException(ex)
        Finally

        End Try
        Return nCalculatedVal
    End Function
    ''' <summary>
    ''' Writes every composite in mColMasterComposites into moCompositeData, one row per feed.
    ''' Existing rows are updated in place and missing rows are added. It returns True only when the
    ''' whole pass ends without an exception.
    ''' </summary>
    Private Function AssignDataToDataTable() As Boolean
        Dim bTOReturn As Boolean = False
        Dim iRowSelected As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim oDataRow As DataRow = Nothing
        Dim oDatarowArray() As DataRow = Nothing
        Dim sSearchString As String = ""
        Dim bIsNewRowAdd As Boolean
        Dim iStartIndex As Integer = 0
        Try
            ' The table is created empty from the database schema on first use, so the Select
            ' calls below always have columns to filter on.
            If moCompositeData Is Nothing Then
                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
            End If

            For iCompIndex As Integer = 0 To mColMasterComposites.Count - 1
                iFeedIndex = 0

                ' Each value goes through moGlobalGen.QuotedString before it is joined into a
                ' DataTable.Select filter. The filter matches on composite name, mill ID and
                ' source ID only.
                sSearchString = msField_CompName & " = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND " & _
                                msField_MillID & " = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND " & _
                                msField_SourceID & " = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False)

                oDatarowArray = moCompositeData.Select(sSearchString)
                ' Only the first match is used. If several rows share these three keys, the others
                ' are left untouched.
                If oDatarowArray.Length > 0 Then
                    oDataRow = oDatarowArray(0)
                    bIsNewRowAdd = False
                Else
                    oDataRow = moCompositeData.NewRow()
                    bIsNewRowAdd = True
                End If
                With oDataRow
                    .Item(msField_CompName) = CompositeName(iCompIndex)
                    .Item(msField_SourceID) = CompositeSourceID(iCompIndex)
                    .Item(msField_MillID) = CompositeMillID(iCompIndex)

                    ' This first row for the composite always carries feed 0's name, IDs and DM
                    ' amount.
                    .Item(msField_FeedName) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(0)
                    .Item(msField_FeedSourceID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(0)
                    .Item(msField_FeedMillID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(0)
                    .Item(msField_DMPercentage) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedAmount_DM(0)
                    ' iFeedIndex was reset to 0 above, so this flag also comes from feed 0.
                    If mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedAsComposite(iFeedIndex) Then
                        .Item(msField_IsComposite) = True
                    Else
                        .Item(msField_IsComposite) = False
                    End If
                    .Item("Notes") = CompositeNotes(iCompIndex)
                End With
                ' A new row has just been written with feed 0, so the feed loop starts at 1 to
                ' avoid adding feed 0 twice. When an existing row was reused, the loop starts at 0
                ' so that feed 0 is matched by the full six-key filter below.
                If bIsNewRowAdd Then
                    moCompositeData.Rows.Add(oDataRow)
                    iStartIndex = 1
                Else
                    iStartIndex = 0
                End If

                ' The upper bound is NoOfFeedsInComposites itself, inclusive. With 3, indexes
                ' iStartIndex through 3 are visited.
                For iFeedIndex = iStartIndex To mColMasterComposites(iCompIndex).oCompFeedDetails.NoOfFeedsInComposites
                    With mColMasterComposites(iCompIndex).oCompFeedDetails
                        ' The filter adds the feed's name, mill ID and source ID to the composite
                        ' keys. Each feed of a composite then has its own row.
                        sSearchString = msField_CompName & " = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND " & _
                                      msField_MillID & " = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND " & _
                                      msField_SourceID & " = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & " AND " & _
                                      msField_FeedName & " = " & moGlobalGen.QuotedString(.FeedName(iFeedIndex), False) & " And " & _
                                      msField_FeedMillID & " = " & moGlobalGen.QuotedString(.FeedMillID(iFeedIndex), False) & " AND " & _
                                      msField_FeedSourceID & " = " & moGlobalGen.QuotedString(.FeedSourceID(iFeedIndex), False)

                    End With

                    oDatarowArray = moCompositeData.Select(sSearchString)
                    If oDatarowArray.Length > 0 Then
                        oDataRow = oDatarowArray(0)
                        bIsNewRowAdd = False
                    Else
                        oDataRow = moCompositeData.NewRow()
                        bIsNewRowAdd = True
                    End If


                    With oDataRow
                        .Item(msField_CompName) = CompositeName(iCompIndex)
                        .Item(msField_SourceID) = CompositeSourceID(iCompIndex)
                        .Item(msField_MillID) = CompositeMillID(iCompIndex)
                        .Item(msField_FeedName) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(iFeedIndex)
                        .Item(msField_FeedSourceID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(iFeedIndex)
                        .Item(msField_FeedMillID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(iFeedIndex)
                        .Item(msField_DMPercentage) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedAmount_DM(iFeedIndex)
                        ' Only the rows written in this loop get the feed index. The
                        ' composite-level row above does not set it.
                        .Item(msField_FdIndex) = iFeedIndex
                        If mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedAsComposite(iFeedIndex) Then
                            .Item(msField_IsComposite) = True
                        Else
                            .Item(msField_IsComposite) = False
                        End If
                        .Item("Notes") = CompositeNotes(iCompIndex)
                    End With
                    ' A row found by Select is already in the table. Only a NewRow needs Rows.Add,
                    ' and adding it again would raise an error.
                    If bIsNewRowAdd Then
                        moCompositeData.Rows.Add(oDataRow)
                    End If
                Next
            Next
            ' This flag is reached only if every composite and feed was written. Any exception
            ' leaves it False.
            bTOReturn = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
        Return bTOReturn
    End Function
    ''' <summary>
    ''' Saves composite iCompIndex as a feed of type "Composite" in the feedbank. It then records
    ''' the link in moCompositeAsFeed. It returns SaveFeedDetails' result, or True when no feed
    ''' details were loaded to save.
    ''' </summary>
    Private Function SaveCompositeAsFeed(ByVal iCompIndex As Integer) As Boolean
        Dim bToReturn As Boolean = False
        Dim oFeedMaster As cFeed_Master = Nothing
        Dim oFeedNutrientDetail As DataTable = Nothing
        Dim iFeedIndex As Integer = 0

        Dim oTempFeedMaster_DeletedFeeds As DataTable = Nothing
        Dim oDataRow As DataRow = Nothing
        Dim sSrcID As String = ""
        Dim oDataRowArray() As DataRow = Nothing
        Dim sSearchString As String = ""
        Dim bIsFeedExists As Boolean = False
        Dim bIsCompositeFeedSaved As Boolean = False
        Dim bIsCompositeFeedExists As Boolean = False

        Dim sCompAsFeedName As String = ""
        Dim sCompAsFeedMillID As String = ""
        Dim sCompAsFeedSrcId As String = ""
        Dim bIsDataPasted As Boolean = False
        Dim sProductType As String = ""
        Dim stransferedToJALNENEX As String = ""
        Try
            oFeedMaster = New cFeed_Master
            ' This cloned table only carries the name, source ID and mill ID keys in its first
            ' three columns. GetFeedDetails uses it below to know which feed to load.
            oTempFeedMaster_DeletedFeeds = oFeedMaster.GetCloneTableForFeedsDeleted()
            oFeedMaster.SaveFeedAsComposite = False

            ' Indexes are stored one-based in moCompositeAsFeed. For iCompIndex 2 the filter reads
            ' "<CompositeIndex field>=3".
            sSearchString = msField_CompositeIndex & "=" & iCompIndex + 1
            If Not moCompositeAsFeed Is Nothing Then
                oDataRowArray = moCompositeAsFeed.Select(sSearchString)
                If oDataRowArray IsNot Nothing Then
                    If oDataRowArray.Length() > 0 Then
                        ' The composite already has a saved feed row, so its keys are queued for
                        ' loading. bIsFeedExists stays False, and in this code False means "load
                        ' the existing feed".
                        oDataRow = oTempFeedMaster_DeletedFeeds.NewRow

                        With oDataRow
                            .Item(0) = CompositeName(iCompIndex)
                            .Item(1) = CompositeSourceID(iCompIndex)
                            .Item(2) = CompositeMillID(iCompIndex)
                            sCompAsFeedName = CompositeName(iCompIndex)
                            sCompAsFeedMillID = CompositeMillID(iCompIndex)
                            sCompAsFeedSrcId = CompositeSourceID(iCompIndex)
                        End With
                        oTempFeedMaster_DeletedFeeds.Rows.Add(oDataRow)
                    Else
                        ' There is no row for this composite yet. bIsDataPasted makes a new
                        ' mapping row be added at the end, and bIsFeedExists = True means a new
                        ' feed is added rather than loaded.
                        sCompAsFeedName = CompositeName(iCompIndex)
                        sCompAsFeedMillID = CompositeMillID(iCompIndex)
                        sCompAsFeedSrcId = CompositeSourceID(iCompIndex)
                        bIsDataPasted = True
                        bIsFeedExists = True
                    End If

                Else
                    ' With no match array, the feed is treated as new.
                    bIsFeedExists = True
                End If
            Else
                ' Without a mapping table only the name is kept. Source and mill IDs are read from
                ' the composite again when the feed is added.
                sCompAsFeedName = CompositeName(iCompIndex)
                bIsFeedExists = True
            End If

            oFeedNutrientDetail = New DataTable
            ' Loads the existing feed from the master feedbank. If NoOfFeedsInMasterFeedBank comes
            ' back negative, the feed is added as new instead.
            If bIsFeedExists = False Then
                oFeedMaster.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                oFeedMaster.FeedsDataToGetFeeds = oTempFeedMaster_DeletedFeeds
                bIsCompositeFeedExists = oFeedMaster.GetFeedDetails()
                If oFeedMaster.NoOfFeedsInMasterFeedBank < 0 Then
                    bIsFeedExists = True
                End If
                sSrcID = CompositeSourceID(iCompIndex)
                ' The product type of an existing mapping row is read here. It is kept only if the
                ' details block below does not run.
                sProductType = "" & oDataRowArray(0)("Product_Type")
            Else
                sSrcID = CompositeSourceID(iCompIndex)
                sProductType = CompositeProductType(iCompIndex)
                bIsCompositeFeedExists = True
            End If
            ' AddFeed always creates the entry at index 0, since iFeedIndex is never changed.
            ' Source and mill IDs are trimmed there.
            If bIsFeedExists Then
                bIsCompositeFeedSaved = oFeedMaster.AddFeed(iFeedIndex, sCompAsFeedName, sSrcID.Trim(), CompositeMillID(iCompIndex).Trim())
            Else
            End If
            ' False here happens only when GetFeedDetails returned False for an existing feed. In
            ' that case nothing is saved, and the method still reports success.
            If bIsCompositeFeedExists Then

                oFeedMaster.FeedName(iFeedIndex) = CompositeName(iCompIndex)
                oFeedMaster.FeedSourceID(iFeedIndex) = sSrcID
                oFeedMaster.FeedMillID(iFeedIndex) = CompositeMillID(iCompIndex)
                ' The as-fed composite price is used only when working prices are not imported and
                ' none is set for this composite. Otherwise the price comes from this object's
                ' default indexed property.
                If Not mbImportWorkingPrice Then
                    If Me.IsWorkingPriceSet(iCompIndex) = False Then
                        oFeedMaster.FeedPrice(iFeedIndex) = mColMasterComposites(iCompIndex).nCompositePrice_AsFED
                    Else
                        oFeedMaster.FeedPrice(iFeedIndex) = Me(iCompIndex)
                    End If
                Else
                    oFeedMaster.FeedPrice(iFeedIndex) = Me(iCompIndex)
                End If
                oFeedMaster.FeedPassword(iFeedIndex) = CompositePasswordLable(iCompIndex)
                oFeedMaster.FeedType(iFeedIndex) = "Composite"
                oFeedMaster.LastEditedBy(iFeedIndex) = cInit.CurrentLoggedInUser
                oFeedMaster.LastEditedOn(iFeedIndex) = Now.Date
                oFeedMaster.IsFeedEdited(iFeedIndex) = True
                ' Components are copied only when the feed already holds a component object, so a
                ' Nothing target is skipped rather than created.
                If (Not oFeedMaster.FeedChemicalComponent(iFeedIndex) Is Nothing) Then
                    AssignChemicalComponentsToFeed(oFeedMaster.FeedChemicalComponent(iFeedIndex), iCompIndex)
                End If
                If IsWorkingPriceSet(iCompIndex) = True Then
                    oFeedMaster.IsWorkingPriceOfFeed(iFeedIndex) = True
                Else
                    oFeedMaster.IsWorkingPriceOfFeed(iFeedIndex) = False
                End If


                ' Settings are reloaded before the lock is set. For a newly added feed, the
                ' composite and the feed both become unlocked when LockedFor_Editing is True, and
                ' locked when it is False.
                cFeedbankSettings.GetDefaultSettings()
                If bIsFeedExists Then
                    If cFeedbankSettings.LockedFor_Editing = True Then
                        Me.IsCompositeLocked(iCompIndex) = False
                        oFeedMaster.IsFeedLockedForEditing(iFeedIndex) = False
                    Else
                        Me.IsCompositeLocked(iCompIndex) = True
                        oFeedMaster.IsFeedLockedForEditing(iFeedIndex) = True
                    End If
                End If

                oFeedMaster.DisplayNutrientsSpecs(iFeedIndex) = Me.CompositeDisplayNutrientSpecs(iCompIndex)
                oFeedMaster.FeedNote(iFeedIndex) = CompositeNotes(iCompIndex)
                ' A new feed always gets today's price-edit date. An existing feed gets it only
                ' when a working price is set.
                If bIsFeedExists = False Then
                    If IsWorkingPriceSet(iCompIndex) = True Then
                        oFeedMaster.PriceLastEditedOn(iFeedIndex) = Now.Date
                    End If
                Else
                    oFeedMaster.PriceLastEditedOn(iFeedIndex) = Now.Date
                End If

                oFeedMaster.FeedLab(iFeedIndex) = CompositeLab(iCompIndex)
                oFeedMaster.FeedLabSampleID(iFeedIndex) = CompositeLabSampleID(iCompIndex)
                ' The submission date is copied only when it is not DBNull and differs from the
                ' midnight value built by CDate. The same check guards the created date further
                ' down.
                If Not IsDBNull(Me.CompositeSubmissionDate(iCompIndex)) Then
                    If Me.CompositeSubmissionDate(iCompIndex) <> CDate("#12:00:00 AM#") Then
                        oFeedMaster.SampleSubmissionDate(iFeedIndex) = Me.CompositeSubmissionDate(iCompIndex)
                    End If
                End If
                oFeedMaster.ProductType(iFeedIndex) = Me.CompositeProductType(iCompIndex)
                ' sProductType is overwritten with the composite's product type, so the mapping
                ' row below stores that value whenever the feed was saved here.
                sProductType = Me.CompositeProductType(iCompIndex)
                oFeedMaster.TAG_ID(iFeedIndex) = Me.CompositeTAG_ID(iCompIndex)
                oFeedMaster.ALT_ID_1(iFeedIndex) = Me.CompositeALT_ID_1(iCompIndex)
                oFeedMaster.ALT_ID_2(iFeedIndex) = Me.CompositeALT_ID_2(iCompIndex)
                oFeedMaster.ALT_ID_3(iFeedIndex) = Me.CompositeALT_ID_3(iCompIndex)
                oFeedMaster.ALT_ID_4(iFeedIndex) = Me.CompositeALT_ID_4(iCompIndex)
                'CHANGES DONE FOR TRANSFERRED TO JALNENEX
                If Not Me.CompositeJALNENEXSourceID(iCompIndex) = "" Then
                    oFeedMaster.AMTSID(iFeedIndex) = Me.CompositeJALNENEXSourceID(iCompIndex)
                End If
                If Not Me.CompositeJALNENEXName(iCompIndex) = "" Then
                    oFeedMaster.JALNENEX_Name(iFeedIndex) = Me.CompositeJALNENEXName(iCompIndex)
                End If
                If Not IsDBNull(Me.CompositeJALNENEXCreatedDate(iCompIndex)) Then
                    If Me.CompositeJALNENEXCreatedDate(iCompIndex) <> CDate("#12:00:00 AM#") Then
                        oFeedMaster.JALNENEX_CreateDate(iFeedIndex) = Me.CompositeJALNENEXCreatedDate(iCompIndex)
                    End If
                End If


                ' All fields are written at index 0 before this single save. Its result decides
                ' whether the mapping table is updated.
                bToReturn = oFeedMaster.SaveFeedDetails()
            Else
                bToReturn = True
            End If

            ' The mapping table is touched only after a successful save, so a failed save leaves
            ' moCompositeAsFeed as it was.
            If bToReturn AndAlso moCompositeAsFeed IsNot Nothing Then
                If bIsDataPasted Then
                    oDataRow = moCompositeAsFeed.NewRow
                Else
                    oDataRow = oDataRowArray(0)
                End If

                ' A NewRow from this method is Detached until the Rows.Add below. That is the
                ' pasted case, and it takes the product type straight from the composite.
                If oDataRow.RowState = DataRowState.Detached Then

                    With oDataRow
                        .Item(msField_FeedName) = CompositeName(iCompIndex) & ""
                        .Item(msField_FeedSourceID) = sSrcID
                        .Item(msField_FeedMillID) = CompositeMillID(iCompIndex) & ""

                        .Item(msField_CompName) = CompositeName(iCompIndex) & ""
                        .Item(msField_SourceID) = CompositeSourceID(iCompIndex) & ""
                        .Item(msField_MillID) = CompositeMillID(iCompIndex) & ""
                        .Item("TAG_ID") = CompositeTAG_ID(iCompIndex)
                        .Item("ALT_ID_1") = CompositeALT_ID_1(iCompIndex) & ""
                        .Item("ALT_ID_2") = CompositeALT_ID_2(iCompIndex) & ""
                        .Item("ALT_ID_3") = CompositeALT_ID_3(iCompIndex) & ""
                        .Item("ALT_ID_4") = CompositeALT_ID_4(iCompIndex) & ""
                        .Item("Product_Type") = CompositeProductType(iCompIndex) & ""

                        .Item(msField_CompositeIndex) = iCompIndex + 1
                    End With

                Else

                    ' An existing mapping row is refreshed with the current keys, IDs and
                    ' sProductType. The one-based composite index is rewritten so later filters
                    ' still find it.
                    With oDataRow
                        .Item(msField_FeedName) = CompositeName(iCompIndex) & ""
                        .Item(msField_FeedSourceID) = sSrcID
                        .Item(msField_FeedMillID) = CompositeMillID(iCompIndex) & ""

                        .Item(msField_CompName) = CompositeName(iCompIndex) & ""
                        .Item(msField_SourceID) = CompositeSourceID(iCompIndex) & ""
                        .Item(msField_MillID) = CompositeMillID(iCompIndex) & ""
                        .Item("TAG_ID") = CompositeTAG_ID(iCompIndex) & ""
                        .Item("ALT_ID_1") = CompositeALT_ID_1(iCompIndex) & ""
                        .Item("ALT_ID_2") = CompositeALT_ID_2(iCompIndex) & ""
                        .Item("ALT_ID_3") = CompositeALT_ID_3(iCompIndex) & ""
                        .Item("ALT_ID_4") = CompositeALT_ID_4(iCompIndex) & ""
                        .Item("Product_Type") = sProductType & ""
                        .Item(msField_CompositeIndex) = iCompIndex + 1
                    End With
                End If

                ' The row is added only for a new composite. An existing row is already in
                ' moCompositeAsFeed and needs no second Add.
                If bIsDataPasted Then
                    moCompositeAsFeed.Rows.Add(oDataRow)
                End If
            End If
        Catch ex As Exception
            ' Any failure returns False and sets msErrorMessage to language string 66 for the
            ' caller to show.
            bToReturn = False
            msErrorMessage = mGlobal.GetLangString(66)
            moException.HandleException(ex)
        Finally
            ' The feed master and the unused nutrient table are released on every path, including
            ' after an exception.
            oFeedMaster = Nothing
            oFeedNutrientDetail = Nothing
        End Try
        Return bToReturn
    End Function

End Class
