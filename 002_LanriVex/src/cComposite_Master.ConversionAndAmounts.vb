' Holds the conversion, amount and price routines of cComposite_Master, along with database
' helpers for composite lookups and for composites stored as feeds. Each calculation reads a
' MasterCompositesDetails entry from mColMasterComposites by index, lets a worker method change a
' local copy, and assigns that copy back at the same index, so the collection is the state every
' method shares. Most per-composite steps run only when GetFeedsDataForComposite returns True for
' that index. Database work opens cInit.Database, records the open state in a flag and closes in
' Finally when the flag is still set. Exceptions go to moException and reach the caller only as a
' False result or Nothing.
Option Explicit On
Imports System.Data
Imports System.Collections.ObjectModel
Imports PriroZo
Imports PriroZo.mCommonGlobals
Partial Public Class cComposite_Master
    Inherits cComposite

#Region "Private Methods"
    ''' <summary>
    ''' This function is used to assign optimized valued from Feed component to composite chemical component.
    ''' </summary>
    ''' <param name="oChemicalComponentToAssginValues"></param>
    ''' <param name="oFeedChemicalComponent"></param>
    ''' <remarks></remarks>
    Private Sub AssignOptimizeValuestoComposite(ByVal oChemicalComponentToAssginValues As cFeedChemicalComponent, ByVal oFeedChemicalComponent As cFeedChemicalComponent)
        ' Copies the five optimize bounds (Default, Max, Min, Safe_Max, Safe_Min) of each of
        ' twelve groups from the feed component onto the target component; any exception is passed
        ' to moException rather than raised to the caller.
        Try
            ' A missing source leaves the target untouched; a missing target makes the first
            ' assignment inside the With block raise, and the handler receives that exception.
            If (oFeedChemicalComponent IsNot Nothing) Then
                With oChemicalComponentToAssginValues
                    .Optimize_DC_Default = oFeedChemicalComponent.Optimize_DC_Default
                    .Optimize_DC_Max = oFeedChemicalComponent.Optimize_DC_Max
                    .Optimize_DC_Min = oFeedChemicalComponent.Optimize_DC_Min
                    .Optimize_DC_Safe_Max = oFeedChemicalComponent.Optimize_DC_Safe_Max
                    .Optimize_DC_Safe_Min = oFeedChemicalComponent.Optimize_DC_Safe_Min

                    .Optimize_DG_Default = oFeedChemicalComponent.Optimize_DG_Default
                    .Optimize_DG_Max = oFeedChemicalComponent.Optimize_DG_Max
                    .Optimize_DG_Min = oFeedChemicalComponent.Optimize_DG_Min
                    .Optimize_DG_Safe_Max = oFeedChemicalComponent.Optimize_DG_Safe_Max
                    .Optimize_DG_Safe_Min = oFeedChemicalComponent.Optimize_DG_Safe_Min

                    .Optimize_DP_Default = oFeedChemicalComponent.Optimize_DP_Default
                    .Optimize_DP_Max = oFeedChemicalComponent.Optimize_DP_Max
                    .Optimize_DP_Min = oFeedChemicalComponent.Optimize_DP_Min
                    .Optimize_DP_Safe_Max = oFeedChemicalComponent.Optimize_DP_Safe_Max
                    .Optimize_DP_Safe_Min = oFeedChemicalComponent.Optimize_DP_Safe_Min

                    .Optimize_DS_Default = oFeedChemicalComponent.Optimize_DS_Default
                    .Optimize_DS_Max = oFeedChemicalComponent.Optimize_DS_Max
                    ' Optimize_Ds_Min differs only in letter case from the other DS members; VB
                    ' identifiers are case-insensitive, so it binds to the same member as
                    ' Optimize_DS_Min would.
                    .Optimize_Ds_Min = oFeedChemicalComponent.Optimize_Ds_Min
                    .Optimize_DS_Safe_Max = oFeedChemicalComponent.Optimize_DS_Safe_Max
                    .Optimize_DS_Safe_Min = oFeedChemicalComponent.Optimize_DS_Safe_Min

                    .Optimize_GF_Default = oFeedChemicalComponent.Optimize_GF_Default
                    .Optimize_GF_Max = oFeedChemicalComponent.Optimize_GF_Max
                    .Optimize_GF_Min = oFeedChemicalComponent.Optimize_GF_Min
                    .Optimize_GF_Safe_Max = oFeedChemicalComponent.Optimize_GF_Safe_Max
                    .Optimize_GF_Safe_Min = oFeedChemicalComponent.Optimize_GF_Safe_Min

                    .Optimize_GG_Default = oFeedChemicalComponent.Optimize_GG_Default
                    .Optimize_GG_Max = oFeedChemicalComponent.Optimize_GG_Max
                    .Optimize_GG_Min = oFeedChemicalComponent.Optimize_GG_Min
                    .Optimize_GG_Safe_Max = oFeedChemicalComponent.Optimize_GG_Safe_Max
                    .Optimize_GG_Safe_Min = oFeedChemicalComponent.Optimize_GG_Safe_Min

                    .Optimize_GS_Default = oFeedChemicalComponent.Optimize_GS_Default
                    .Optimize_GS_Max = oFeedChemicalComponent.Optimize_GS_Max
                    .Optimize_GS_Min = oFeedChemicalComponent.Optimize_GS_Min
                    .Optimize_GS_Safe_Max = oFeedChemicalComponent.Optimize_GS_Safe_Max
                    .Optimize_GS_Safe_Min = oFeedChemicalComponent.Optimize_GS_Safe_Min

                    .Optimize_LBC_Default = oFeedChemicalComponent.Optimize_LBC_Default
                    .Optimize_LBC_Max = oFeedChemicalComponent.Optimize_LBC_Max
                    .Optimize_LBC_Min = oFeedChemicalComponent.Optimize_LBC_Min
                    .Optimize_LBC_Safe_Max = oFeedChemicalComponent.Optimize_LBC_Safe_Max
                    .Optimize_LBC_Safe_Min = oFeedChemicalComponent.Optimize_LBC_Safe_Min
                    .Optimize_LDC_Default = oFeedChemicalComponent.Optimize_LDC_Default
                    .Optimize_LDC_Max = oFeedChemicalComponent.Optimize_LDC_Max
                    .Optimize_LDC_Min = oFeedChemicalComponent.Optimize_LDC_Min
                    .Optimize_LDC_Safe_Max = oFeedChemicalComponent.Optimize_LDC_Safe_Max
                    .Optimize_LDC_Safe_Min = oFeedChemicalComponent.Optimize_LDC_Safe_Min

                    .Optimize_LG_Default = oFeedChemicalComponent.Optimize_LG_Default
                    .Optimize_LG_Max = oFeedChemicalComponent.Optimize_LG_Max
                    .Optimize_LG_Min = oFeedChemicalComponent.Optimize_LG_Min
                    .Optimize_LG_Safe_Max = oFeedChemicalComponent.Optimize_LG_Safe_Max
                    .Optimize_LG_Safe_Min = oFeedChemicalComponent.Optimize_LG_Safe_Min

                    .Optimize_LS_Default = oFeedChemicalComponent.Optimize_LS_Default
                    .Optimize_LS_Max = oFeedChemicalComponent.Optimize_LS_Max
                    .Optimize_LS_Min = oFeedChemicalComponent.Optimize_LS_Min
                    .Optimize_LS_Safe_Max = oFeedChemicalComponent.Optimize_LS_Safe_Max
                    .Optimize_LS_Safe_Min = oFeedChemicalComponent.Optimize_LS_Safe_Min

                    .Optimize_RH_Default = oFeedChemicalComponent.Optimize_RH_Default
                    .Optimize_RH_Max = oFeedChemicalComponent.Optimize_RH_Max
                    .Optimize_RH_Min = oFeedChemicalComponent.Optimize_RH_Min
                    .Optimize_RH_Safe_Max = oFeedChemicalComponent.Optimize_RH_Safe_Max
                    .Optimize_RH_Safe_Min = oFeedChemicalComponent.Optimize_RH_Safe_Min

                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' This function is used to get the composite lookup dataset
    ''' for selected millid and its source.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCompositeLookupDataset() As DataSet
        ' Stays Nothing unless a connection opens, so a failed OpenConnection gives the caller
        ' Nothing just as an exception does.
        Dim oCompositeDataSet As DataSet = Nothing
        Dim sSelectQuery As String = ""
        Dim sFlds As String = ""
        Dim sConditionString As String = ""
        Dim bConnectionOpen As Boolean = False
        Dim oDt As DataTable
        Dim strColumns() As String
        Dim odview As DataView
        Dim oDb As cDatabase
        Try
            ' These three column names drive the distinct projection at the end. They must match
            ' the Name, SourceID and Mill_ID columns selected below, or ToTable raises.
            ReDim strColumns(2)
            strColumns(0) = msField_CompName
            strColumns(1) = msField_SourceID
            strColumns(2) = msField_MillID
            sFlds = "Name,SourceID,Mill_ID"
            ' Starting the WHERE clause with 1 = 1 lets each optional filter be appended with a
            ' leading AND.
            sSelectQuery = "SELECT " & sFlds & " FROM " & "Composite_Feeds_Data" & " WHERE 1 =1 "
            ' An empty mill id means no mill filter, so rows for every mill are read.
            If Not Convert.ToString(msMillIDToGetComposite) = "" Then
                sSelectQuery = sSelectQuery & " AND Mill_ID = " & moGlobalGen.QuotedString(msMillIDToGetComposite, False)
            End If
            oDb = cInit.Database
            If oDb.OpenConnection Then
                bConnectionOpen = True
                ' Without a feed table, one query loads all matching composites; with one, a
                ' separate query runs for each feed row.
                If moFeedDataToGetComposite Is Nothing Then
                    oCompositeDataSet = oDb.GetDataSet(sSelectQuery, msTable_composite)
                    odview = oCompositeDataSet.Tables(0).DefaultView
                Else
                    oCompositeDataSet = New DataSet()
                    For Each otherRow As DataRow In moFeedDataToGetComposite.Rows
                        ' Each feed row supplies its name from column 0, its source id from column
                        ' 1 and its mill id from column 2, so moFeedDataToGetComposite must keep
                        ' that column order.
                        sConditionString = sSelectQuery + " AND FeedName =" + moGlobalGen.QuotedString("" & otherRow.Item(0), False) + " AND FeedMill_ID=" + moGlobalGen.QuotedString("" & otherRow.Item(2), False) + " AND FeedSourceID=" + moGlobalGen.QuotedString("" & otherRow.Item(1), False)
                        ' The first result becomes the table and later results are merged into it,
                        ' giving one table of every composite that uses any listed feed. If the
                        ' feed table has no rows, no table is added, Tables(0) below raises, and
                        ' the method returns Nothing.
                        If oCompositeDataSet.Tables.Count = 0 Then
                            oCompositeDataSet.Tables.Add(oDb.GetDataTableUsingDataReader(sConditionString, msTable_composite))
                        Else
                            oCompositeDataSet.Tables(0).Merge(oDb.GetDataTableUsingDataReader(sConditionString, msTable_composite))
                        End If
                    Next
                    odview = oCompositeDataSet.Tables(0).DefaultView
                End If
                ' ToTable with distinct True keeps one row per name, source and mill combination.
                ' For example, a composite that contains three listed feeds comes back from the
                ' merge three times but appears once here.
                oDt = odview.ToTable(msTable_composite, True, strColumns)
                ' The raw table is replaced by the distinct copy, so callers get exactly one
                ' table, named by msTable_composite.
                oCompositeDataSet.Tables.Clear()
                oCompositeDataSet.Tables.Add(oDt.Copy)
                oDb.CloseConnection()
                bConnectionOpen = False
            End If
            oDb = Nothing
        Catch ex As Exception
            ' On any error the caller gets Nothing, never a partly filled dataset.
            oCompositeDataSet = Nothing
            moException.HandleException(ex)
        Finally
            ' Closes the connection only when it was opened and the normal path did not already
            ' close it.
            If bConnectionOpen Then
                cInit.Database.CloseConnection()
                bConnectionOpen = False
            End If
            GetCompositeLookupDataset = oCompositeDataSet
        End Try
    End Function

    ''' <summary>
    ''' This function is used to do conversion of DM to AsFED. 
    ''' </summary>
    ''' <param name="uCalculationAsPer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoConversion(ByVal uCalculationAsPer As CalculationAsPer) As Boolean
        Dim bFunctionReturnValue As Boolean
        Dim nCompositeCnt As Integer
        Dim uMasterCompositeDetails As MasterCompositesDetails
        Dim nFeedFraction As Single = 0
        Dim nSumofFeedAmounts As Single
        Dim nSumofFeedFraction As Single
        Dim cur_comp_feedctr As Integer = 0

        bFunctionReturnValue = True
        nCompositeCnt = 0
        Try
            ' Converts each composite in turn. For AsFed, each feed's DM percentage is divided by
            ' its General_DM fraction, the results are rescaled to total 100, and amounts are then
            ' taken from mnTotalBatchWeight_FED. Otherwise, each AsFed amount is scaled by
            ' General_DM, rescaled into DM percentages, and the DM amounts are summed into
            ' nBatchWeight.
            For nCompositeCnt = 0 To mColMasterComposites.Count - 1
                uMasterCompositeDetails = mColMasterComposites.Item(nCompositeCnt)
                nSumofFeedFraction = 0

                'Record the sum of the batch weight while doing this calculation for Fed
                'and at the same time initialize the batch weight to 0.
                If muDoCalculationFor = CalculationAsPer.AsDM Then
                    mnTotalBatchWeight = 0
                    uMasterCompositeDetails.nBatchWeight = 0
                End If

                ' The progress text is language string 239 followed by the composite index.
                RaiseEvent ShowMessage(GetLangString(239) & nCompositeCnt)
                'Get all the feeds in the composte.


                If (GetFeedsDataForComposite(nCompositeCnt, Nothing)) Then
                    'For each feed in the composte but on the DM base
                    'total the DMs of the feeds to get the sum of DMs.
                    For cur_comp_feedctr = 0 To (uMasterCompositeDetails.oCompFeedDetails.NoOfFeedsInComposites - 1)
                        ' General_DM is used as a percentage (it is divided by 100). Feeds whose
                        ' General_DM is zero are skipped in both passes: they keep whatever values
                        ' they had and do not count toward the sum.
                        nSumofFeedAmounts = uMasterCompositeDetails.oCompFeedDetails.FeedChemicalComponent(cur_comp_feedctr).General_DM
                        If nSumofFeedAmounts <> 0 Then
                            nFeedFraction = uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(cur_comp_feedctr)
                            If uCalculationAsPer = CalculationAsPer.AsFed Then
                                ' Example: a DM percentage of 40 with General_DM 80 gives 40 / 0.8
                                ' = 50. A second feed at 60 with General_DM 50 gives 120, so the
                                ' running sum is 170.
                                uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_AsFed(cur_comp_feedctr) = nFeedFraction / (nSumofFeedAmounts / 100)
                                nSumofFeedFraction = nSumofFeedFraction + uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_AsFed(cur_comp_feedctr)
                            Else
                                ' Example: an AsFed amount of 100 with General_DM 80 gives a DM
                                ' value of 80, which the second pass turns into a share of 100.
                                uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(cur_comp_feedctr) = uMasterCompositeDetails.oCompFeedDetails.FeedAmount_AsFed(cur_comp_feedctr) * (nSumofFeedAmounts / 100)
                                nSumofFeedFraction = nSumofFeedFraction + uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(cur_comp_feedctr)
                            End If
                        End If
                    Next
                    ' A zero sum, as when every feed has General_DM 0, skips rescaling and leaves
                    ' the first-pass values as they are.
                    If nSumofFeedFraction <> 0 Then
                        For cur_comp_feedctr = 0 To uMasterCompositeDetails.oCompFeedDetails.NoOfFeedsInComposites - 1
                            nSumofFeedAmounts = uMasterCompositeDetails.oCompFeedDetails.FeedChemicalComponent(cur_comp_feedctr).General_DM
                            If nSumofFeedAmounts <> 0 Then
                                If uCalculationAsPer = CalculationAsPer.AsFed Then
                                    ' Rescales to a total of 100. With the sums above, 50 / 170 *
                                    ' 100 ≈ 29.41 and 120 / 170 * 100 ≈ 70.59.
                                    uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_AsFed(cur_comp_feedctr) = (uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_AsFed(cur_comp_feedctr) / nSumofFeedFraction) * 100
                                    ' The AsFed amount is that share of mnTotalBatchWeight_FED;
                                    ' for example, 29.41 percent of 1000 is about 294.1.
                                    uMasterCompositeDetails.oCompFeedDetails.FeedAmount_AsFed(cur_comp_feedctr) = ((uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_AsFed(cur_comp_feedctr) / 100) * mnTotalBatchWeight_FED)
                                Else
                                    uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(cur_comp_feedctr) = (uMasterCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(cur_comp_feedctr) / nSumofFeedFraction) * 100
                                    ' The DM amount is recomputed from the AsFed amount, not from
                                    ' the rescaled percentage, so it equals the first-pass value
                                    ' (80 in the earlier example).
                                    uMasterCompositeDetails.oCompFeedDetails.FeedAmount_DM(cur_comp_feedctr) = uMasterCompositeDetails.oCompFeedDetails.FeedAmount_AsFed(cur_comp_feedctr) * (nSumofFeedAmounts / 100)
                                    ' nBatchWeight ends as the sum of the DM amounts of every feed
                                    ' with non-zero General_DM, added to whatever it held if it
                                    ' was not reset.
                                    uMasterCompositeDetails.nBatchWeight = uMasterCompositeDetails.nBatchWeight + (uMasterCompositeDetails.oCompFeedDetails.FeedAmount_DM(cur_comp_feedctr))
                                End If
                            End If
                        Next
                    End If

                End If

                ' Assigning the local details back makes the converted values visible to later
                ' steps that read the collection.
                mColMasterComposites.Item(nCompositeCnt) = uMasterCompositeDetails
            Next
        Catch ex As Exception
            bFunctionReturnValue = False
            ' The error message is cleared, and the exception details go only to moException.
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            DoConversion = bFunctionReturnValue
        End Try

    End Function

    ''' <summary>
    ''' This function will calculate the Percent values for all the feeds of 
    '''   the composite in a collection
    ''' </summary>
    ''' <param name="iCompIndex"></param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function CalculatePercentValues(ByVal iCompIndex As Integer) As Boolean

        'Variables needed for this function

        Dim bFunctionReturnValue As Boolean = False
        Dim uMasterCompositeDetails As MasterCompositesDetails
        uMasterCompositeDetails = New MasterCompositesDetails()
        Try
            ' An invalid index leaves through Exit Try with False, and the collection is not
            ' touched.
            If Not ValidateCompositeIndex(iCompIndex) Then Exit Try
            uMasterCompositeDetails = Me.mColMasterComposites.Item(iCompIndex)
            ' Percentages are computed only when feed data for this composite loads, but the local
            ' details are stored back either way.
            If Me.GetFeedsDataForComposite(iCompIndex, Nothing) Then
                ' CalculateFeedPercentForEachFeed works on the local copy, and the assignment that
                ' follows stores the result in the collection.
                Call Me.CalculateFeedPercentForEachFeed(uMasterCompositeDetails)
            End If
            Me.mColMasterComposites.Item(iCompIndex) = uMasterCompositeDetails
            bFunctionReturnValue = True
        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            Me.moException.HandleException(ex)
        Finally
            CalculatePercentValues = bFunctionReturnValue
        End Try

    End Function

    ''' <summary>
    ''' This function will calculate all the Percent values 
    ''' of all composites in the colMasterComposites
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculatePercentValues() As Boolean
        'Variables needed for this function

        Dim bFunctionReturnValue As Boolean = False
        Dim iCompIndex As Integer = 0
        Try
            Dim uMasterCompositeDetails As MasterCompositesDetails
            ' Same steps as the indexed overload but over every composite. The loop bounds keep
            ' the index within Count, so no validation call is made.
            For iCompIndex = 0 To mColMasterComposites.Count - 1
                uMasterCompositeDetails = mColMasterComposites.Item(iCompIndex)
                If Me.GetFeedsDataForComposite(iCompIndex, Nothing) Then
                    Me.CalculateFeedPercentForEachFeed(uMasterCompositeDetails)
                End If
                mColMasterComposites.Item(iCompIndex) = uMasterCompositeDetails
            Next
            ' True means the loop finished without an exception, not that every composite had feed
            ' data.
            bFunctionReturnValue = True
        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            CalculatePercentValues = bFunctionReturnValue
        End Try

    End Function

    ''' <summary>
    ''' This function will calculate Feed amounts based on the % values 
    '''   of all the feeds in a composite, calculates Feed Amounts for 
    '''   given composite index.
    ''' </summary>
    ''' <param name="iCompIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateFeedAmount(ByVal iCompIndex As Integer) As Boolean

        Dim bFunctionReturnValue As Boolean = False
        Dim nCompositeCnt As Integer = 0
        Dim uMasterCompositeDetails As MasterCompositesDetails
        uMasterCompositeDetails = New MasterCompositesDetails()
        Try
            ' Unlike the all-composites overload, this does not call GetFeedsDataForComposite
            ' first; it works from the feed details already held in the collection.
            If ValidateCompositeIndex(iCompIndex) Then
                uMasterCompositeDetails = mColMasterComposites.Item(iCompIndex)
                Call CalculateFeedAmountForEachFeed(uMasterCompositeDetails)
            End If
            mColMasterComposites.Item(iCompIndex) = uMasterCompositeDetails
            bFunctionReturnValue = True
        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            CalculateFeedAmount = bFunctionReturnValue
        End Try

    End Function

    ''' <summary>
    ''' This function will calculate Feed amounts based on the % values 
    '''   of all the feeds in all the composites found in the composite list
    '''   collection
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateFeedAmount() As Boolean
        'Variables needed for this function

        Dim bFunctionReturnValue As Boolean = False
        Dim nCompositeCnt As Integer = 0
        Try
            Dim uMasterCompositeDetails As MasterCompositesDetails
            ' Each composite is announced with language string 73 and its name before its amounts
            ' are recomputed from the stored percentages.
            For iCount As Integer = 0 To mColMasterComposites.Count - 1
                RaiseEvent ShowMessage(GetLangString(73) & Me.CompositeName(iCount))
                uMasterCompositeDetails = mColMasterComposites.Item(iCount)
                ' Composites whose feed data fails to load keep their old amounts, but their
                ' details are still written back.
                If Me.GetFeedsDataForComposite(iCount, Nothing) Then
                    Call CalculateFeedAmountForEachFeed(uMasterCompositeDetails)
                End If
                mColMasterComposites.Item(iCount) = uMasterCompositeDetails
            Next
            bFunctionReturnValue = True
        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            CalculateFeedAmount = bFunctionReturnValue
        End Try
    End Function

    ''' <summary>
    ''' This calculates the Composite Price = Sum(Feed % * Feed.Price)
    ''' for all composites
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateCompositePrice() As Boolean
        'Variables needed for this function
        Dim bFunctionReturnValue As Boolean = False
        Dim iCompCount As Integer = 0
        Dim iFeedCount As Integer = 0

        Try
            Dim uMasterCompositeDetails As MasterCompositesDetails
            ' Each composite is priced by CalculateCompositePriceForEachComposite, but only where
            ' feed data loads; progress uses language string 78 and the composite name.
            For iCompCount = 0 To mColMasterComposites.Count - 1
                uMasterCompositeDetails = mColMasterComposites.Item(iCompCount)
                RaiseEvent ShowMessage(GetLangString(78) & Me.CompositeName(iCompCount))
                If Me.GetFeedsDataForComposite(iCompCount, Nothing) Then
                    Call CalculateCompositePriceForEachComposite(uMasterCompositeDetails)

                End If
                mColMasterComposites.Item(iCompCount) = uMasterCompositeDetails
            Next
            bFunctionReturnValue = True
        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            CalculateCompositePrice = bFunctionReturnValue
        End Try
    End Function

    ''' <summary>
    ''' This calculates the Composite Price for given composite index
    '''  Composite Price = Sum(Feed % * Feed.Price)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateCompositePrice(ByVal iCompIndex As Integer) As Boolean

        'Variables needed for this function
        Dim bFunctionReturnValue As Boolean = False

        Try
            ' An invalid index returns False. A valid one is priced directly from the stored feed
            ' details, without reloading them through GetFeedsDataForComposite.
            If Not ValidateCompositeIndex(iCompIndex) Then Exit Try
            Dim uMasterCompositeDetails As MasterCompositesDetails
            uMasterCompositeDetails = mColMasterComposites.Item(iCompIndex)
            Call CalculateCompositePriceForEachComposite(uMasterCompositeDetails)
            mColMasterComposites.Item(iCompIndex) = uMasterCompositeDetails
            bFunctionReturnValue = True

        Catch ex As Exception
            bFunctionReturnValue = False
            msErrorMessage = ""
            moException.HandleException(ex)
        Finally
            CalculateCompositePrice = bFunctionReturnValue
        End Try
    End Function

    ''' <summary>
    ''' This function is used to check the existence of composite
    ''' </summary>
    ''' <param name="sCompositeName"></param>
    ''' <param name="sMillName"></param>
    ''' <param name="sSourceId"></param>
    ''' <returns></returns>
    ''' <remarks>It will return true if composite is already existing in database else it will return false.</remarks>
    Public Overloads Function IsCompositeExits(ByVal sCompositeName As String, ByVal sMillName As String, ByVal sSourceId As String) As Boolean
        Dim iCount As Integer = 0
        Dim sSelectQuery As String = ""
        Dim bFunctionReturnValue As Boolean = False
        Dim bConnectionOpen As Boolean = False

        Try
            ' Counts rows with the same composite name, mill and source. Each value is wrapped by
            ' QuotedString before being placed into the SQL text.
            sSelectQuery = " SELECT COUNT(" & msField_CompName & ") FROM " & msTable_composite & " WHERE " & msField_CompName & " = " & Me.moGlobalGen.QuotedString(sCompositeName, False) & " AND  " & msField_MillID & " = " & Me.moGlobalGen.QuotedString(sMillName, False) & " AND  " & msField_SourceID & " = " & Me.moGlobalGen.QuotedString(sSourceId, False)
            With cInit.Database
                If .OpenConnection Then
                    bConnectionOpen = True
                    ' The scalar is concatenated with an empty string before CInt1, so a Nothing
                    ' result reaches the conversion as an empty string.
                    iCount = Me.moGlobalGen.CInt1("" & .ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSelectQuery))
                    ' Any count above zero, including more than one matching row, means the
                    ' composite exists.
                    If iCount > 0 Then
                        bFunctionReturnValue = True
                    End If
                    .CloseConnection()
                    bConnectionOpen = False
                End If
            End With
        Catch ex As Exception
            ' A failed query reports False, the same result as a composite that does not exist.
            bFunctionReturnValue = False
            moException.HandleException(ex)
        Finally
            If bConnectionOpen Then
                cInit.Database.CloseConnection()
            End If
            IsCompositeExits = bFunctionReturnValue
        End Try

    End Function
    ''' <summary>
    ''' This method used to write 
    ''' </summary>
    ''' <param name="sCompositeName"></param>
    ''' <param name="sSourceID"></param>
    ''' <remarks></remarks>
    Private Sub WriteNotFoundCompositesToLog(ByVal sCompositeName As String, ByVal sSourceID As String)
        Dim bLogOpen As Boolean = False
        Try
            ' A fresh cLogDetails is created on each call and set to append, so earlier entries in
            ' the log file under the application path are kept.
            moLogDetls = New cLogDetails
            moLogDetls.AppendToFile = True
            moLogDetls.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLogDetls.ApplicationName = "JALNENEX"
            moLogDetls.AppProcessType = cLogDetails.ProcessType.Other

            Call moLogDetls.OpenLogFile()
            bLogOpen = True

            ' Writes one line per call: language strings 245 and 246, the composite name, language
            ' string 247 and the source id, separated by spaces.
            Call moLogDetls.WriteLineIntoLogfile(mGlobal.GetLangString(245) & " " & mGlobal.GetLangString(246) & " " & sCompositeName & " " & mGlobal.GetLangString(247) & " " & sSourceID, False)

            moLogDetls.CloseLogFile()
            bLogOpen = False
        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            ' Closes the file here only if an error occurred after it opened; moLogDetls is then
            ' cleared so no log object outlives the call.
            If bLogOpen Then
                moLogDetls.CloseLogFile()
            End If
            moLogDetls = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to delete the composite as feed
    ''' </summary>
    ''' <param name="iCompIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteCompositeAsFeed(ByVal iCompIndex As Integer) As Boolean
        Dim bFunctionReturnValue As Boolean = False
        Dim oCompFilter() As DataRow = Nothing
        Dim sFilter As String = ""
        Dim oFeed As cFeed_Master = Nothing
        Dim oTable As DataTable = Nothing
        Dim oRowComposite As DataRow = Nothing
        Try
            ' With no composite-as-feed table, or an empty one, there is nothing to remove and the
            ' result is True.
            If Not moCompositeAsFeed Is Nothing Then
                If moCompositeAsFeed.Rows.Count > 0 Then
                    ' Selects the row whose Name, SourceID and Mill_ID equal those of the
                    ' composite at iCompIndex.
                    sFilter = " Name= " & moGlobalGen.QuotedString(Me.CompositeName(iCompIndex), False) & " AND SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex), False) & " AND Mill_ID = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex), False)
                    oCompFilter = moCompositeAsFeed.Select(sFilter)
                    If Not oCompFilter Is Nothing Then
                        ' When no row matches, nothing is deleted and the result stays False.
                        If oCompFilter.Length > 0 Then
                            oFeed = New cFeed_Master
                            ' On SQL Server, the feed keys are passed as a one-row table built
                            ' from the clone returned by GetCloneTableForFeedsDeleted.
                            If cInit.Database.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                oTable = oFeed.GetCloneTableForFeedsDeleted
                                oRowComposite = oTable.NewRow
                                With oRowComposite
                                    ' The matched row's FeedName, FeedSourceID and FeedMillID
                                    ' values are copied into the Name, SourceID and Mill_ID
                                    ' columns of the delete table.
                                    .Item(msField_CompName) = "" & oCompFilter(0)(msField_FeedName)
                                    .Item(msField_SourceID) = "" & oCompFilter(0)(msField_FeedSourceID)
                                    .Item(msField_MillID) = "" & oCompFilter(0)(msField_FeedMillID)

                                End With
                                oTable.Rows.Add(oRowComposite)
                                bFunctionReturnValue = oFeed.DeleteMasterFeeds(oTable)
                            ElseIf cInit.Database.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                bFunctionReturnValue = oFeed.DeleteMasterFeeds("" & oCompFilter(0)(msField_FeedName), "" & oCompFilter(0)(msField_FeedSourceID), "" & oCompFilter(0)(msField_FeedMillID))
                            End If
                            ' The matched row is marked deleted in moCompositeAsFeed whatever the
                            ' delete call returned. DataRow.Delete removes a row outright if it
                            ' was added and not yet accepted.
                            Call oCompFilter(0).Delete()
                        End If
                    End If
                Else
                    bFunctionReturnValue = True
                End If
            Else
                bFunctionReturnValue = True
            End If
        Catch ex As Exception
            bFunctionReturnValue = False
            moException.HandleException(ex)
        Finally
            oFeed = Nothing
            oCompFilter = Nothing
            DeleteCompositeAsFeed = bFunctionReturnValue
        End Try
    End Function

    ''' <summary>
    ''' This function is used to get composite as feed details
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCompositeAsFeedDetails()
        Dim sSelectQuery As String = ""
        Dim bConnectionOpen As Boolean = False
        Dim sFindFilter As String
        Dim oCompFilter() As DataRow
        Dim oDb As cDatabase
        Dim iCompositeCnt As Integer
        Dim oRow As DataRow
        Try
            ' The default product type is loaded only when it is still empty, then reused for
            ' every composite that has no product type.
            If msDefaultProductType = "" Then
                Call GetDefaultProductType()
            End If
            sSelectQuery = "SELECT * FROM Composite_Feeds"
            oDb = cInit.Database
            If oDb.OpenConnection Then
                bConnectionOpen = True
                ' Loads every composite-as-feed row and adds an in-memory integer column named by
                ' msField_CompositeIndex; Add raises if the loaded table already has a column of
                ' that name.
                moCompositeAsFeed = oDb.GetDataTableUsingDataReader(sSelectQuery, "CompositeAsFeed")
                moCompositeAsFeed.Columns.Add(msField_CompositeIndex, Type.GetType("System.Int32"))
                For iCompositeCnt = 0 To mColMasterComposites.Count - 1
                    sFindFilter = "Name = " & moGlobalGen.QuotedString(Me.CompositeName(iCompositeCnt) & "", False) & " AND SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompositeCnt) & "", False) & " AND Mill_ID = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompositeCnt) & "", False)
                    oCompFilter = moCompositeAsFeed.Select(sFindFilter)
                    ' A composite with no row yet gets one whose feed keys equal the composite's
                    ' own name, source and mill.
                    If oCompFilter.Length <= 0 Then
                        'Record not found hence get all details of the composite
                        oRow = moCompositeAsFeed.NewRow
                        oRow.Item(msField_CompName) = Me.CompositeName(iCompositeCnt) & ""
                        oRow.Item(msField_SourceID) = Me.CompositeSourceID(iCompositeCnt) & ""
                        oRow.Item(msField_MillID) = Me.CompositeMillID(iCompositeCnt) & ""
                        oRow.Item(msField_FeedName) = Me.CompositeName(iCompositeCnt) & ""
                        oRow.Item(msField_FeedSourceID) = Me.CompositeSourceID(iCompositeCnt) & ""
                        oRow.Item(msField_FeedMillID) = Me.CompositeMillID(iCompositeCnt) & ""
                        oRow.Item("TAG_ID") = Me.CompositeTAG_ID(iCompositeCnt) & ""
                        oRow.Item("ALT_ID_1") = Me.CompositeALT_ID_1(iCompositeCnt) & ""
                        oRow.Item("ALT_ID_2") = Me.CompositeALT_ID_2(iCompositeCnt) & ""
                        oRow.Item("ALT_ID_3") = Me.CompositeALT_ID_3(iCompositeCnt) & ""
                        oRow.Item("ALT_ID_4") = Me.CompositeALT_ID_4(iCompositeCnt) & ""
                        If Me.CompositeProductType(iCompositeCnt) <> "" Then
                            oRow.Item("Product_Type") = Me.CompositeProductType(iCompositeCnt)
                        Else 'Feed Type should be default type
                            ' The default is also written back to the composite, so the composite
                            ' and its new row agree.
                            oRow.Item("Product_Type") = msDefaultProductType
                            Me.CompositeProductType(iCompositeCnt) = msDefaultProductType
                        End If
                        ' New rows take the loop index directly, which is this composite's
                        ' position in mColMasterComposites.
                        oRow.Item(msField_CompositeIndex) = iCompositeCnt
                        moCompositeAsFeed.Rows.Add(oRow)
                    End If
                Next
                ' Only the rows added above are saved. GetChanges returns Nothing when every
                ' composite already had a row, and then nothing is written.
                If Not moCompositeAsFeed.GetChanges Is Nothing Then
                    cInit.Database.Save_To_Database(moCompositeAsFeed.GetChanges(), "SELECT * FROM Composite_Feeds")
                End If
                oDb.CloseConnection()
                ' Every row, old or new, then takes its CompositeIndex from the matching row in
                ' moCompositeData. A row with no match keeps its current value, which for rows
                ' loaded from the database is DBNull.
                For Each oCompAsFeedRow As DataRow In moCompositeAsFeed.Rows
                    sFindFilter = "Name = " & moGlobalGen.QuotedString("" & oCompAsFeedRow.Item(msField_CompName), False) & " AND SourceID = " & moGlobalGen.QuotedString("" & oCompAsFeedRow.Item(msField_SourceID), False) & " AND Mill_ID = " & moGlobalGen.QuotedString("" & oCompAsFeedRow.Item(msField_MillID), False)
                    oCompFilter = moCompositeData.Select(sFindFilter)
                    If oCompFilter.Length > 0 Then
                        oCompAsFeedRow.Item(msField_CompositeIndex) = oCompFilter(0).Item(msField_CompositeIndex)
                    End If
                Next
                ' AcceptChanges clears the added state, so a later GetChanges reports only edits
                ' made after this load, such as rows marked deleted by DeleteCompositeAsFeed.
                moCompositeAsFeed.AcceptChanges()
                bConnectionOpen = False
            End If
            oDb = Nothing
        Catch ex As Exception
            ' On error the table is dropped, and DeleteCompositeAsFeed then returns True without
            ' deleting anything.
            moCompositeAsFeed = Nothing
            moException.HandleException(ex)
        Finally
            If bConnectionOpen Then
                cInit.Database.CloseConnection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This will calculate Feed amounts based on the % values of all feeds in all the composites found in the composite list
    ''' collection
    ''' </summary>
    ''' <param name="uMasterComposite"></param>
    ''' <remarks></remarks>
    Private Sub CalculateFeedAmountForEachFeed(ByRef uMasterComposite As MasterCompositesDetails)
        Dim iFeedCount As Integer = 0
        Try

            ' Both amounts come from the stored percentages: the DM amount is scaled with this
            ' composite's nBatchWeight, while the AsFed helper receives only the percentage. The
            ' parameter is ByRef, so the caller's copy receives the new amounts and can store them
            ' back.
            For iFeedCount = 0 To uMasterComposite.oCompFeedDetails.NoOfFeedsInComposites - 1
                uMasterComposite.oCompFeedDetails.FeedAmount_DM(iFeedCount) = GetActualAsDMFeedAmount(uMasterComposite.oCompFeedDetails.FeedPercentageValue_DM(iFeedCount), uMasterComposite.nBatchWeight)
                uMasterComposite.oCompFeedDetails.FeedAmount_AsFed(iFeedCount) = GetActualAsFedFeedAmount(uMasterComposite.oCompFeedDetails.FeedPercentageValue_AsFed(iFeedCount))
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

End Class
