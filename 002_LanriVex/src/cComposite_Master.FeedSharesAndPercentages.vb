' Derives composite-level values from the feeds a composite is made of. Feed shares come from each
' feed's DM or as-fed amount divided by the batch total, and the as-fed shares then weight feed
' prices into one composite price. Two loaders match each composite feed to the master feed bank
' by name, mill ID and source ID and copy over its chemical components, price, type, dates and
' IDs; one of them runs only when the composite's feed table has pending changes. The remaining
' routines fold the feeds' chemical components into the composite's DM component set as weighted
' averages, with crude protein, soluble protein or NDF mass as the weight, so they need the
' components and DM shares filled in first. Both the CP and SP routines write Protine_NH3, so the
' one run last decides it.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports PriroZo

Partial Public Class cComposite_Master
    Inherits cComposite

    ''' <summary>
    ''' Turns feed amounts into percentage shares of the composite batch, only for the basis chosen
    ''' by muDoCalculationFor, so the shares on the other basis keep whatever they held. Example:
    ''' as-fed amounts 30 and 70 give a total of 100 and shares of 30 and 70 percent. A zero total
    ''' leaves every share untouched instead of dividing by zero. The argument is ByRef, so the
    ''' caller's variable receives the new shares.
    ''' </summary>
    Private Sub CalculateFeedPercentForEachFeed(ByRef uMasterComposite As MasterCompositesDetails)
        Dim iFeedCount As Integer = 0
        Dim nFeedTotalWeightDM As Single = 0 'nCompositeBatchWeight_DM
        Dim nFeedTotalWeightASFED As Single = 0 ' nCompositeBatchWeight_ASFED

        Try
            With uMasterComposite
                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1 'for loop end points
                    ' Both totals are summed whatever the basis; the second loop needs the
                    ' complete total before any share can be worked out, which is why two passes
                    ' are used.
                    nFeedTotalWeightDM = nFeedTotalWeightDM + .oCompFeedDetails.FeedAmount_DM(iFeedCount) ' Get Composite (DATABASE) weight by feed
                    nFeedTotalWeightASFED = nFeedTotalWeightASFED + .oCompFeedDetails.FeedAmount_AsFed(iFeedCount)
                Next

                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    '------ AsFed
                    If muDoCalculationFor = CalculationAsPer.AsFed Then
                        If nFeedTotalWeightASFED <> 0 Then
                            .oCompFeedDetails.FeedPercentageValue_AsFed(iFeedCount) = (.oCompFeedDetails.FeedAmount_AsFed(iFeedCount) / nFeedTotalWeightASFED) * 100
                        End If
                    End If
                    If muDoCalculationFor = CalculationAsPer.AsDM Then    '--- DM 
                        If nFeedTotalWeightDM <> 0 Then
                            .oCompFeedDetails.FeedPercentageValue_DM(iFeedCount) = (.oCompFeedDetails.FeedAmount_DM(iFeedCount) / nFeedTotalWeightDM) * 100 ' calculate by feed total Composite weight of only  Database Amount DM
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            ' Errors go to the shared handler, and any shares written before the failure stay as
            ' they are.
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The price is the sum of each feed price times its as-fed share over 100. For example, prices
    ''' 200 and 100 with shares of 30 and 70 percent give 60 + 70 = 130. It reads
    ''' FeedPercentageValue_AsFed, so those shares must be computed first, and it never looks at the
    ''' DM shares.
    ''' </summary>
    Private Sub CalculateCompositePriceForEachComposite(ByRef uMasterComposite As MasterCompositesDetails)
        '------------------------------------------------------------
        '----- Routine to Calculate price of composites only from Database Value..
        '----- first loop gather the feed details from data base by amount DM value...(we need no matter which nCompposite value we take until its from DATABASE)
        '----- second for update FEED price by calculated value of amount FED/AS DM (We can not update before calculate the price at Runtime) 
        '------------------------------------------------------------
        Dim nPriceCalculateByFED As Single


        Dim nFeedTotalWeightDM As Single = 0 'nCompositeBatchWeight_DM

        Try
            With uMasterComposite

                For iFeedCount As Integer = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    ' nPriceCalculateByFED starts at zero, the default for Single, so one call
                    ' gives the plain sum, and a composite with no feeds gets a price of 0.
                    nPriceCalculateByFED = nPriceCalculateByFED + _
                        (.oCompFeedDetails.FeedPrice(iFeedCount) * _
                        (.oCompFeedDetails.FeedPercentageValue_AsFed(iFeedCount) / 100))
                Next

                ' The same as-fed weighted figure is stored as both the DM and the as-fed
                ' composite price.
                .nCompositePrice_AsDM = nPriceCalculateByFED
                .nCompositePrice_AsFED = nPriceCalculateByFED

            End With

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills composite feeds with data from the master feed bank. For each master feed, the first
    ''' composite feed whose name, mill ID and source ID match receives its chemical components,
    ''' price, type, dates, lab data and IDs. A composite with no feed table is left alone and still
    ''' reports True, and False comes back only when an exception is caught. Unlike
    ''' GetFeedsDataForComposite, it runs whether or not the feed table has pending changes.
    ''' </summary>
    Private Function GetFeedsDataForCompositeForCalculation(ByVal iCompIndex As Integer, Optional ByVal oMasterFeeds As cFeed_Master = Nothing) As Boolean
        ' populate the composite feeds Chemical components to all the feds in the composite
        ' ' just to use the data.

        Dim bGetFeedDataForComposite As Boolean = False
        Dim iCount As Integer = 0

        Try
            With mColMasterComposites(iCompIndex)
                If .oFeedDatatable IsNot Nothing Then
                    ' When the caller passes no master feed object, one is built and loaded from
                    ' the master feed bank using this composite's own feed table. A supplied
                    ' object is used as it is, without reloading.
                    If oMasterFeeds Is Nothing Then
                        oMasterFeeds = New cFeed_Master()
                        oMasterFeeds.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                        oMasterFeeds.FeedsDataToGetFeeds = .oFeedDatatable
                        oMasterFeeds.GetFeedDetails()
                    Else
                    End If

                    If oMasterFeeds IsNot Nothing Then
                        ' The outer pass walks the master feeds and the inner pass walks the
                        ' composite feeds, so the work grows with the product of the two counts.
                        For iCount = 0 To oMasterFeeds.NoOfFeedsInMasterFeedBank()
                            With mColMasterComposites(iCompIndex)
                                With .oCompFeedDetails

                                    For iFdCount As Integer = 0 To .NoOfFeedsInComposites()


                                        ' Matching ignores case and surrounding spaces on all
                                        ' three keys, so "Corn " and "CORN" from the same mill and
                                        ' source count as the same feed.
                                        If .FeedName(iFdCount).Trim().ToUpper = oMasterFeeds.FeedName(iCount).Trim().ToUpper And _
                                                .FeedMillID(iFdCount).Trim().ToUpper = oMasterFeeds.FeedMillID(iCount).Trim().ToUpper And _
                                                .FeedSourceID(iFdCount).Trim().ToUpper = oMasterFeeds.FeedSourceID(iCount).Trim().ToUpper Then
                                            .FeedChemicalComponent(iFdCount) = oMasterFeeds.FeedChemicalComponent(iCount)
                                            .FeedPrice(iFdCount) = oMasterFeeds.FeedPrice(iCount)
                                            .FeedType(iFdCount) = oMasterFeeds.FeedType(iCount)

                                            ' LastEditedOn is copied only when it is neither
                                            ' DBNull nor the "#12:00:00 AM#" placeholder;
                                            ' otherwise today's date is stored.
                                            If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                .LastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                            Else
                                                .LastEditedOn(iFdCount) = Now().Date
                                            End If

                                            ' PriceLastEditedOn falls back in three steps: its own
                                            ' value when set and not 1/1/1900, else LastEditedOn
                                            ' when that is set, else today's date.
                                            If Not IsDBNull(oMasterFeeds.PriceLastEditedOn(iCount)) And oMasterFeeds.PriceLastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                If oMasterFeeds.PriceLastEditedOn(iCount) <> #1/1/1900# Then
                                                    .PriceLastEditedOn(iFdCount) = oMasterFeeds.PriceLastEditedOn(iCount)
                                                Else
                                                    If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                        .PriceLastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                                    Else
                                                        .PriceLastEditedOn(iFdCount) = Now().Date
                                                    End If
                                                End If
                                            Else
                                                If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                    .PriceLastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                                Else
                                                    .PriceLastEditedOn(iFdCount) = Now().Date
                                                End If
                                            End If
                                            '---- End Change

                                            .FeedLab(iFdCount) = oMasterFeeds.FeedLab(iCount)
                                            .FeedLabSampleID(iFdCount) = oMasterFeeds.FeedLabSampleID(iCount)
                                            ' A missing sample date becomes 1/1/1900 as a short
                                            ' date string, not today's date as the edit dates do.
                                            If Not IsDBNull(oMasterFeeds.SampleSubmissionDate(iCount)) And oMasterFeeds.SampleSubmissionDate(iCount) <> "#12:00:00 AM#" Then
                                                .SampleSubmissionDate(iFdCount) = oMasterFeeds.SampleSubmissionDate(iCount)
                                            Else
                                                .SampleSubmissionDate(iFdCount) = Date.Parse("1/1/1900").Date.ToShortDateString
                                            End If


                                            .TAG_ID(iFdCount) = oMasterFeeds.TAG_ID(iCount)
                                            .ALT_ID_1(iFdCount) = oMasterFeeds.ALT_ID_1(iCount)
                                            .ALT_ID_2(iFdCount) = oMasterFeeds.ALT_ID_2(iCount)
                                            .ALT_ID_3(iFdCount) = oMasterFeeds.ALT_ID_3(iCount)
                                            .ALT_ID_4(iFdCount) = oMasterFeeds.ALT_ID_4(iCount)
                                            .AMTSID(iFdCount) = oMasterFeeds.AMTSID(iCount)
                                            .JALNENEX_Name(iFdCount) = oMasterFeeds.JALNENEX_Name(iCount)
                                            ' The create date uses the same 1/1/1900 fallback as
                                            ' the sample date.
                                            If Not IsDBNull(oMasterFeeds.JALNENEX_CreateDate(iCount)) And oMasterFeeds.JALNENEX_CreateDate(iCount) <> "#12:00:00 AM#" Then
                                                .JALNENEX_CreateDate(iFdCount) = oMasterFeeds.JALNENEX_CreateDate(iCount)
                                            Else
                                                .JALNENEX_CreateDate(iFdCount) = Date.Parse("1/1/1900").Date.ToShortDateString
                                            End If

                                            ' Exit For stops at the first matching composite feed,
                                            ' so a later duplicate of the same feed in the
                                            ' composite is not filled from this master entry.
                                            Exit For
                                            '---End Change
                                        End If

                                    Next

                                End With

                                ' AcceptChanges runs after each master feed and marks every row of
                                ' the feed table as unchanged, so GetChanges returns Nothing until
                                ' the table is edited again.
                                .oFeedDatatable.AcceptChanges()
                            End With
                        Next


                    End If '--- End of Is Nothing

                Else

                End If
            End With
            ' True is set only after the whole block completes, which includes the case with no
            ' feed table.
            bGetFeedDataForComposite = True
        Catch ex As System.Exception

            bGetFeedDataForComposite = False
            msErrorMessage = ""
            moException.HandleException(ex) '--- calling global error handler
        Finally
            ' oMasterFeeds is a ByVal parameter, so clearing it drops only this method's reference
            ' and leaves the caller's variable as it was.
            oMasterFeeds = Nothing
            ' The result is assigned in Finally, so both the success path and the caught-exception
            ' path return through the function name.
            GetFeedsDataForCompositeForCalculation = bGetFeedDataForComposite
        End Try

    End Function

    ''' <summary>
    ''' This is the same loader as GetFeedsDataForCompositeForCalculation, with one extra gate: it
    ''' does nothing unless the feed table has pending changes. Because the matching pass calls
    ''' AcceptChanges, a second call with no edits in between does no work and still returns True.
    ''' </summary>
    Private Function GetFeedsDataForComposite(ByVal iCompIndex As Integer, Optional ByVal oMasterFeeds As cFeed_Master = Nothing) As Boolean
        ' populate the composite feeds Chemical components to all the feds in the composite
        ' ' just to use the data.

        Dim bGetFeedDataForComposite As Boolean = False
        Dim iCount As Integer = 0

        Try
            With mColMasterComposites(iCompIndex)
                If .oFeedDatatable IsNot Nothing Then
                    ' DataTable.GetChanges returns Nothing when no rows were added, modified or
                    ' deleted since the last AcceptChanges, and in that case the reload is skipped
                    ' entirely.
                    If .oFeedDatatable.GetChanges() IsNot Nothing Then
                        If oMasterFeeds Is Nothing Then
                            oMasterFeeds = New cFeed_Master()
                            oMasterFeeds.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                            oMasterFeeds.FeedsDataToGetFeeds = .oFeedDatatable
                            oMasterFeeds.GetFeedDetails()
                        Else
                        End If

                        If oMasterFeeds IsNot Nothing Then
                            For iCount = 0 To oMasterFeeds.NoOfFeedsInMasterFeedBank()
                                With mColMasterComposites(iCompIndex)
                                    With .oCompFeedDetails

                                        For iFdCount As Integer = 0 To .NoOfFeedsInComposites()


                                            If .FeedName(iFdCount).Trim().ToUpper = oMasterFeeds.FeedName(iCount).Trim().ToUpper And _
                                                    .FeedMillID(iFdCount).Trim().ToUpper = oMasterFeeds.FeedMillID(iCount).Trim().ToUpper And _
                                                    .FeedSourceID(iFdCount).Trim().ToUpper = oMasterFeeds.FeedSourceID(iCount).Trim().ToUpper Then
                                                .FeedChemicalComponent(iFdCount) = oMasterFeeds.FeedChemicalComponent(iCount)
                                                .FeedPrice(iFdCount) = oMasterFeeds.FeedPrice(iCount)
                                                .FeedType(iFdCount) = oMasterFeeds.FeedType(iCount)


                                                If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                    .LastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                                Else
                                                    .LastEditedOn(iFdCount) = Now().Date
                                                End If

                                                ' The price date uses the same three-step fallback
                                                ' as the calculation loader: its own value, then
                                                ' LastEditedOn, then today.
                                                If Not IsDBNull(oMasterFeeds.PriceLastEditedOn(iCount)) And oMasterFeeds.PriceLastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                    If oMasterFeeds.PriceLastEditedOn(iCount) <> #1/1/1900# Then
                                                        .PriceLastEditedOn(iFdCount) = oMasterFeeds.PriceLastEditedOn(iCount)
                                                    Else
                                                        If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                            .PriceLastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                                        Else
                                                            .PriceLastEditedOn(iFdCount) = Now().Date
                                                        End If
                                                    End If
                                                Else
                                                    If Not IsDBNull(oMasterFeeds.LastEditedOn(iCount)) And oMasterFeeds.LastEditedOn(iCount) <> "#12:00:00 AM#" Then
                                                        .PriceLastEditedOn(iFdCount) = oMasterFeeds.LastEditedOn(iCount)
                                                    Else
                                                        .PriceLastEditedOn(iFdCount) = Now().Date
                                                    End If
                                                End If
                                                '--- End change 

                                                .FeedLab(iFdCount) = oMasterFeeds.FeedLab(iCount)
                                                .FeedLabSampleID(iFdCount) = oMasterFeeds.FeedLabSampleID(iCount)
                                                If Not IsDBNull(oMasterFeeds.SampleSubmissionDate(iCount)) And oMasterFeeds.SampleSubmissionDate(iCount) <> "#12:00:00 AM#" Then
                                                    .SampleSubmissionDate(iFdCount) = oMasterFeeds.SampleSubmissionDate(iCount)
                                                Else
                                                    .SampleSubmissionDate(iFdCount) = Date.Parse("1/1/1900").Date.ToShortDateString
                                                End If
                                                .TAG_ID(iFdCount) = oMasterFeeds.TAG_ID(iCount)
                                                .ALT_ID_1(iFdCount) = oMasterFeeds.ALT_ID_1(iCount)
                                                .ALT_ID_2(iFdCount) = oMasterFeeds.ALT_ID_2(iCount)
                                                .ALT_ID_3(iFdCount) = oMasterFeeds.ALT_ID_3(iCount)
                                                .ALT_ID_4(iFdCount) = oMasterFeeds.ALT_ID_4(iCount)
                                                .AMTSID(iFdCount) = oMasterFeeds.AMTSID(iCount)
                                                .JALNENEX_Name(iFdCount) = oMasterFeeds.JALNENEX_Name(iCount)
                                                If Not IsDBNull(oMasterFeeds.JALNENEX_CreateDate(iCount)) And oMasterFeeds.JALNENEX_CreateDate(iCount) <> "#12:00:00 AM#" Then
                                                    .JALNENEX_CreateDate(iFdCount) = oMasterFeeds.JALNENEX_CreateDate(iCount)
                                                Else
                                                    .JALNENEX_CreateDate(iFdCount) = Date.Parse("1/1/1900").Date.ToShortDateString
                                                End If
                                                ' Only the first matching composite feed is filled
                                                ' for each master feed.
                                                Exit For
                                                '---End Change
                                            End If

                                        Next

                                    End With

                                    ' Clearing the pending changes here is what makes the
                                    ' GetChanges gate skip later calls until the table is edited
                                    ' again.
                                    .oFeedDatatable.AcceptChanges()
                                End With
                            Next

                        End If '--- End of Is Nothing

                    End If
                Else
                End If
            End With
            bGetFeedDataForComposite = True
        Catch ex As System.Exception

            bGetFeedDataForComposite = False
            ' The message is cleared, and the exception detail goes only to the shared handler.
            msErrorMessage = ""
            moException.HandleException(ex) '--- calling global error handler
        Finally
            oMasterFeeds = Nothing
            GetFeedsDataForComposite = bGetFeedDataForComposite
        End Try

    End Function

    ''' <summary>
    ''' Sets the composite's General_DM, in both the DM and the as-fed component sets, to its batch
    ''' weight as a percentage of mnTotalBatchWeight_FED. For example, a batch weight of 250 out of
    ''' a total of 1000 gives 25.
    ''' </summary>
    Private Sub CalculateDMValueForComposite(ByVal iCompIndex As Integer)

        Dim iFeedCount As Integer = 0
        Dim nDMValue As Single = 0
        Try
            ' When ValidateCompositeIndex returns False, the method exits before any value is
            ' written.
            If ValidateCompositeIndex(iCompIndex) = False Then
                Exit Sub
            End If
            With mColMasterComposites(iCompIndex)
                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    nDMValue = nDMValue + _
                        (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).General_DM / 100) * .oCompFeedDetails.FeedAmount_DM(iFeedCount)
                Next

            End With


            ' A zero batch weight leaves the previous General_DM values in place. The division is
            ' floating point, so a zero mnTotalBatchWeight_FED yields Infinity, not an exception.
            If mColMasterComposites(iCompIndex).nBatchWeight <> 0 Then
                CompositeChemicalComponent_DM(iCompIndex).General_DM = (mColMasterComposites(iCompIndex).nBatchWeight / mnTotalBatchWeight_FED) * 100
                CompositeChemicalComponent_FED(iCompIndex).General_DM = (mColMasterComposites(iCompIndex).nBatchWeight / mnTotalBatchWeight_FED) * 100
            End If

        Catch ex As Exception
            ' On an error, both General_DM values are reset to 0.
            CompositeChemicalComponent_DM(iCompIndex).General_DM = 0
            CompositeChemicalComponent_FED(iCompIndex).General_DM = 0
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds crude-protein-weighted averages of the feeds' SP, ADIP, NDICP and NH3 percentages and
    ''' stores them on the DM component set only. Each feed's CP mass is its as-fed amount times DM%
    ''' times CP%. For example, feed A at 100 as-fed, 50% DM and 20% CP gives 10, and feed B at 50,
    ''' 90% DM and 40% CP gives 18. With SP of 30% and 10%, the composite SP is (3 + 1.8) / (28 /
    ''' 100) = 17.14%.
    ''' </summary>
    Private Sub CalculateValueForCompositeForCpPercentage(ByVal iCompIndex As Integer)

        Dim iFeedCount As Integer = 0
        Dim TempValue_AsFed As Single = 0
        Dim nCharComp_Value As Single = 0
        Dim nTotal_FeedWeightCP As Single = 0
        Dim nSP_Value As Single = 0
        Dim nADIP_Value As Single = 0
        Dim nNDICP_Value As Single = 0
        Dim nNH3_Value As Single = 0

        Try

            If ValidateCompositeIndex(iCompIndex) = False Then
                Exit Sub
            End If

            With mColMasterComposites(iCompIndex)
                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    ' The as-fed amount, not the DM amount, is scaled by the feed's DM percent to
                    ' give its dry mass.
                    TempValue_AsFed = (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).General_DM / 100) * .oCompFeedDetails.FeedAmount_AsFed(iFeedCount)
                    nCharComp_Value = TempValue_AsFed * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_CP / 100) 'Get Charcomp Value 
                    nTotal_FeedWeightCP = nTotal_FeedWeightCP + nCharComp_Value 'Multiple FeedWeights 
                    nSP_Value = nSP_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_SP / 100))
                    nADIP_Value = nADIP_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_ADIP / 100))
                    nNDICP_Value = nNDICP_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_NDIPCP / 100))
                    nNH3_Value = nNH3_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_NH3 / 100))
                Next

                '------------calculate component by feed total weight ------------------
                If nTotal_FeedWeightCP <> 0 Then
                    ' With no protein mass at all, the four fields keep their previous values.
                    ' Dividing by the total over 100 turns each weighted sum back into a
                    ' percentage of the composite's crude protein.
                    nSP_Value = nSP_Value / (nTotal_FeedWeightCP / 100)
                    CompositeChemicalComponent_DM(iCompIndex).Protine_SP = nSP_Value
                    nADIP_Value = nADIP_Value / (nTotal_FeedWeightCP / 100)
                    CompositeChemicalComponent_DM(iCompIndex).Protine_ADIP = nADIP_Value
                    nNDICP_Value = nNDICP_Value / (nTotal_FeedWeightCP / 100)
                    CompositeChemicalComponent_DM(iCompIndex).Protine_NDIPCP = nNDICP_Value
                    nNH3_Value = nNH3_Value / (nTotal_FeedWeightCP / 100)
                    CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 = nNH3_Value
                End If
            End With

        Catch ex As Exception
            ' The handler resets General_DM, not the protein fields, so any protein fields written
            ' before the failure remain.
            CompositeChemicalComponent_DM(iCompIndex).General_DM = 0
            CompositeChemicalComponent_FED(iCompIndex).General_DM = 0
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Computes NH3 as a percentage of soluble protein. The first loop sums, per feed, DM share x
    ''' SP% x CP% x NH3%, the second sums the same without NH3, and the ratio times 100 goes into
    ''' Protine_NH3. For example, shares 60 and 40, SP 30 and 50, CP 20 and 10, and NH3 10 and 20
    ''' give 0.36 + 0.4 = 0.76 over 3.6 + 2 = 5.6, which is 13.57. It reads FeedPercentageValue_DM,
    ''' so that must be filled beforehand.
    ''' </summary>
    Private Sub CalculateValueForCompositeForSpPercentage(ByVal iCompIndex As Integer)

        Dim iFeedCount As Integer = 0
        Dim Temp_SpVal As Single = 0
        Dim TempVal As Single = 0
        Dim TotalNH3Value As Single = 0
        Dim sumNh3 As Single = 0

        Try
            If ValidateCompositeIndex(iCompIndex) = False Then
                Exit Sub
            End If

            With mColMasterComposites(iCompIndex)

                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    Temp_SpVal = .oCompFeedDetails.FeedPercentageValue_DM(iFeedCount)
                    TempVal = Temp_SpVal * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_SP / 100) * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_CP / 100) * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_NH3 / 100)
                    sumNh3 += TempVal
                    TotalNH3Value += TempVal
                Next

                ' Protine_NH3 holds only the numerator for now. If the denominator turns out to be
                ' zero, the method exits with this raw sum still stored.
                CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 = TotalNH3Value
                ' The accumulators are zeroed so the second loop can reuse them for the
                ' denominator.
                sumNh3 = 0
                TempVal = 0
                TotalNH3Value = 0

                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    Temp_SpVal = .oCompFeedDetails.FeedPercentageValue_DM(iFeedCount)
                    TempVal = Temp_SpVal * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_SP / 100) * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).Protine_CP / 100)
                    sumNh3 += TempVal
                    TotalNH3Value += TempVal
                Next

                If TotalNH3Value = 0 Then Exit Sub
                ' Both sums are rounded to three decimals before dividing, so a numerator below
                ' 0.0005 becomes 0 and gives a result of 0. CSng is needed because Math.Round
                ' returns Double.
                CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 = CSng(Math.Round(CompositeChemicalComponent_DM(iCompIndex).Protine_NH3, 3) / Math.Round(TotalNH3Value, 3))
                CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 = CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 * 100

            End With

        Catch ex As Exception
            CompositeChemicalComponent_DM(iCompIndex).General_DM = 0
            CompositeChemicalComponent_FED(iCompIndex).General_DM = 0
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds NDF-weighted averages of peNDF and lignin and stores them on the DM component set.
    ''' Each feed's NDF mass is its as-fed amount x DM% x NDF%. For example, 100 as-fed at 40% DM
    ''' and 50% NDF gives 20, and 200 at 90% and 10% gives 18. With peNDF of 80% and 20%, the
    ''' composite peNDF is (16 + 3.6) / (38 / 100) = 51.58%.
    ''' </summary>
    Private Sub CalculateValueForCompositeForNDFPercentage(ByVal iCompIndex As Integer)

        Dim iFeedCount As Integer = 0
        Dim TempValue_DM As Single = 0
        Dim nCharComp_Value As Single = 0
        Dim Total_FeedWeightCHO As Single = 0
        Dim neNDF_Value As Single = 0
        Dim nLignin_Value As Single = 0

        Try
            If ValidateCompositeIndex(iCompIndex) = False Then
                Exit Sub
            End If

            With mColMasterComposites(iCompIndex)
                For iFeedCount = 0 To .oCompFeedDetails.NoOfFeedsInComposites - 1
                    TempValue_DM = (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).General_DM / 100) * .oCompFeedDetails.FeedAmount_AsFed(iFeedCount)
                    nCharComp_Value = TempValue_DM * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).CHO_NDF / 100)
                    Total_FeedWeightCHO = Total_FeedWeightCHO + nCharComp_Value
                    neNDF_Value = neNDF_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).CHO_peNDF / 100))
                    nLignin_Value = nLignin_Value + (nCharComp_Value * (.oCompFeedDetails.FeedChemicalComponent(iFeedCount).CHO_Lignin_DM / 100))
                Next

                ' A zero NDF total, such as no feeds or no NDF in any feed, leaves both fields
                ' unchanged.
                If Total_FeedWeightCHO <> 0 Then
                    neNDF_Value = neNDF_Value / (Total_FeedWeightCHO / 100)
                    CompositeChemicalComponent_DM(iCompIndex).CHO_peNDF = neNDF_Value
                    nLignin_Value = nLignin_Value / (Total_FeedWeightCHO / 100)
                    CompositeChemicalComponent_DM(iCompIndex).CHO_Lignin_DM = nLignin_Value
                End If
            End With

        Catch ex As Exception
            ' As in the other component routines, an error resets General_DM on both sets, not the
            ' fields this routine writes.
            CompositeChemicalComponent_DM(iCompIndex).General_DM = 0
            CompositeChemicalComponent_FED(iCompIndex).General_DM = 0
            moException.HandleException(ex)
        End Try
    End Sub


End Class
