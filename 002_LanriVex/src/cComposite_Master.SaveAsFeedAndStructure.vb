' Loads composites and their ingredient feeds from the composite data table into the in-memory
' collection of composite details. It also writes a single composite into the master feed bank as
' a feed record. AssignDataToStructure walks the table three times: to create one composite per
' name, mill and source key, to attach ingredient feeds with IDs taken from the master feed bank,
' and to copy each composite's own feed-bank record (price, lock, dates, lab and alternate IDs)
' back onto the composite. It then runs the AsFed and AsDM conversions, the chemical component
' calculation and the price calculation. SaveCompositeAsFeed1 works the other way, pushing one
' composite's price and chemical components out as a feed of type "Composite".
Imports System.Collections.ObjectModel
Imports PriroZo.cGlobalGen
Partial Public Class cComposite_Master
    Inherits LanriVex.cComposite




#Region "Field Name"

#End Region


#Region "Other properties"

#End Region


    ''' <summary>
    ''' Saves composite iCompIndex to the master feed bank as a feed. It first loads any matching
    ''' bank record for the composite's name, a newly generated source ID and its mill ID, and then
    ''' lets AddFeed decide whether an entry is filled in and saved. Returns the result of
    ''' SaveFeedDetails; returns True without saving when AddFeed returns False; returns False and
    ''' sets msErrorMessage on any exception.
    ''' </summary>
    Private Function SaveCompositeAsFeed1(ByVal iCompIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim oMasterFeeds As LanriVex.cFeed_Master = Nothing
        Dim tblTemp As DataTable = Nothing
        Dim index As Integer = 0
        Dim sFeed_JalnenexSource As String = ""
        Dim dtFeeds As DataTable = Nothing
        Dim dr As DataRow = Nothing

        Try
            tblTemp = New DataTable()
            ' The source ID is "C" followed by a two-digit month, a two-digit day and the last two
            ' digits of the year. For example, month 3 and day 7 give "C0307" followed by the year
            ' digits, so composites saved on the same day share a source ID.
            sFeed_JalnenexSource = "C" & Format(Now.Month, "#00") & Format(Now.Day, "#00") & Now.Year.ToString.Substring(2, 2)
            oMasterFeeds = New cFeed_Master()
            dtFeeds = oMasterFeeds.GetCloneTableForFeedsDeleted 'Datatable to save to great the structure of feed with which any  feeds information will be saved into master feed base.
            ' The feed master must know that it reads from the master feed bank before
            ' GetFeedDetails is called, because that call uses this source together with
            ' FeedsDataToGetFeeds.
            oMasterFeeds.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
            dr = dtFeeds.NewRow

            ' Columns 0, 1 and 2 of the cloned table are filled by position with name, source ID
            ' and mill ID, so this order must match the clone's column layout.
            With dr
                .Item(0) = CompositeName(iCompIndex)
                .Item(1) = sFeed_JalnenexSource
                .Item(2) = CompositeMillID(iCompIndex)
            End With

            dtFeeds.Rows.Add(dr)
            oMasterFeeds.FeedsDataToGetFeeds = dtFeeds
            ' Loads the bank's existing details for the single key row, so that AddFeed and the
            ' later property writes work against the current feed-bank contents.
            oMasterFeeds.GetFeedDetails()
            ' The properties below are written at the index that AddFeed is called with. When
            ' AddFeed returns False, the else branch skips the save entirely and still reports
            ' success.
            If oMasterFeeds.AddFeed(index, CompositeName(iCompIndex), sFeed_JalnenexSource, CompositeMillID(iCompIndex)) = True Then
                oMasterFeeds.FeedName(index) = CompositeName(iCompIndex)
                oMasterFeeds.FeedSourceID(index) = sFeed_JalnenexSource
                oMasterFeeds.FeedMillID(index) = CompositeMillID(iCompIndex)
                ' Price and chemical components are taken in their dry-matter (DM) form from the
                ' composite details collection at the same index.
                oMasterFeeds.FeedPrice(index) = mColMasterComposites.Item(iCompIndex).nCompositePrice_AsDM  'Set Composite Price Here
                oMasterFeeds.FeedPassword(index) = "" 'Set composite password
                oMasterFeeds.FeedType(index) = "Composite" ' Sets Feed Type to Composite.
                oMasterFeeds.LastEditedBy(index) = cInit.CurrentLoggedInUser  ' Last Edited By User
                oMasterFeeds.LastEditedOn(index) = Today 'Last Edited on Date
                oMasterFeeds.IsFeedEdited(index) = True
                oMasterFeeds.FeedChemicalComponent(index) = CompositeChemicalComponent_DM(iCompIndex)
                ' The working-price flag is only ever set to True here; when the composite has no
                ' working price, the feed keeps whatever value the feed master already holds.
                If Me.IsWorkingPriceSet(iCompIndex) = True Then
                    oMasterFeeds.IsWorkingPriceofFeed(index) = True
                End If
                ' The method's result comes from this save once every field above has been set.
                bReturn = oMasterFeeds.SaveFeedDetails
            Else
                bReturn = True
            End If
        Catch ex As Exception
            bReturn = False
            ' Language string 66 supplies the user-facing error text; the exception itself goes to
            ' the shared exception handler.
            msErrorMessage = mGlobal.GetLangString(66)
            moException.HandleException(ex)
        Finally
            oMasterFeeds = Nothing
            tblTemp = Nothing
        End Try

        Return bReturn
    End Function
    Private Function CheckCompositeFeedInFeeds(ByRef oMasterFeeds As LanriVex.cFeed_Master) As Boolean
        Try

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Builds the composite collection from moCompositeData and returns the result of
    ''' CalculateChemicalComponents, or False on any exception. bSkipUnitConversion is passed on to
    ''' the feed master that loads the ingredient feeds. The conversions and calculations at the end
    ''' run even when the data table is Nothing or empty.
    ''' </summary>
    Private Function AssignDataToStructure(Optional ByVal bSkipUnitConversion As Boolean = False) As Boolean
        Dim bReturn As Boolean = False
        Dim nCompositeIndex As Integer = 0
        Dim nFeedIndex As Integer = 0

        Dim sCurrentCompositeName As String = ""
        Dim sCurrentMillID As String = ""
        Dim sCurrentSourceID As String = ""


        Dim sPreviousCompName As String = ""
        Dim sPreviousSourceID As String = ""
        Dim sPreviousMillID As String = ""

        Dim tblComositeNames As DataTable = Nothing

        Dim oCompositeDetails As MasterCompositesDetails = Nothing

        Dim drFoundRows() As DataRow
        Dim sFindExp As String = ""

        Dim dtCompositeAsFeed As DataTable = Nothing
        Dim drCompositeAsFeed As DataRow = Nothing

        Dim oMasterFeeds As LanriVex.cFeed_Master = Nothing
        Dim nMasterFeedCount As Integer = 0

        Try
            If Not moCompositeData Is Nothing Then
                If moCompositeData.Rows.Count > 0 Then
                    ' A new composite starts only when the name, mill ID or source ID differs from
                    ' the previous row, so rows of one composite must be adjacent. For example,
                    ' rows A, A, B give two composites, but A, B, A asks AddComposite for A a
                    ' second time.
                    For Each dr As DataRow In moCompositeData.Rows
                        sCurrentCompositeName = "" & dr.Item(msField_CompName)
                        sCurrentMillID = "" & dr.Item(msField_MillID)
                        sCurrentSourceID = "" & dr.Item(msField_SourceID)

                        ' The key comparison ignores case and surrounding spaces, so " Mix1" and
                        ' "MIX1" with the same mill and source count as one composite.
                        If sPreviousCompName.Trim.ToUpper <> sCurrentCompositeName.Trim.ToUpper Or _
                        sPreviousMillID.Trim.ToUpper <> sCurrentMillID.Trim.ToUpper Or _
                        sPreviousSourceID.Trim.ToUpper <> sCurrentSourceID.Trim.ToUpper Then
                            ' The feed position resets for each new composite key.
                            nFeedIndex = 0
                            ' nCompositeIndex advances only when AddComposite succeeds, so a
                            ' refused key does not leave a gap in the collection.
                            If AddComposite(nCompositeIndex, sCurrentCompositeName, sCurrentSourceID, sCurrentMillID) = True Then
                                Me.CompositeName(nCompositeIndex) = "" & dr.Item(msField_CompName)
                                Me.CompositeSourceID(nCompositeIndex) = "" & dr.Item(msField_SourceID)
                                Me.CompositeMillID(nCompositeIndex) = "" & dr.Item(msField_MillID)
                                Me.CompositeNotes(nCompositeIndex) = "" & dr.Item("Notes")
                                oCompositeDetails = mColMasterComposites.Item(nCompositeIndex)
                                nCompositeIndex += 1
                            End If
                        Else
                            ' Rows that continue the same key reuse the composite just added,
                            ' which sits at nCompositeIndex - 1 because the counter was already
                            ' advanced.
                            oCompositeDetails = mColMasterComposites.Item(nCompositeIndex - 1)
                        End If
                        sPreviousCompName = sCurrentCompositeName
                        sPreviousMillID = sCurrentMillID
                        sPreviousSourceID = sCurrentSourceID
                        ' The stored value is the counter after any increment, so it is one more
                        ' than the collection position. For rows A, A, B, the A rows get 1 and the
                        ' B row gets 2.
                        dr.Item(msField_CompositeIndex) = nCompositeIndex
                    Next

                    ' Commits the CompositeIndex writes so the table carries no pending row
                    ' changes into the selects below.
                    moCompositeData.AcceptChanges()
                    ''Save composite as feed
                    Me.GetCompositeAsFeedDetails()

                    ''Here is new code so do not remove
                    tblComositeNames = moCompositeData.DefaultView.ToTable(True, New String() {msField_FeedName, msField_FeedSourceID, msField_FeedMillID})
                    If Not tblComositeNames Is Nothing Then
                        ' DefaultView.ToTable returns the columns in the order they were requested
                        ' (feed name, source, mill). Renaming them by position gives the feed
                        ' master a lookup table with the composite key column names.
                        tblComositeNames.Columns.Item(0).ColumnName = Me.msField_CompName
                        tblComositeNames.Columns.Item(1).ColumnName = Me.msField_SourceID
                        tblComositeNames.Columns.Item(2).ColumnName = Me.msField_MillID

                        ' One feed master loads bank details for every distinct ingredient feed in
                        ' a single GetFeedDetails call. Its arrays are then searched for each
                        ' composite's feeds in the loop below.
                        oMasterFeeds = New cFeed_Master
                        With oMasterFeeds
                            .SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                            .FeedsDataToGetFeeds = tblComositeNames
                            ' Progress messages from the feed master are relayed through
                            ' ShowMessageForFeeds as this class's ShowMessage event.
                            AddHandler .DisplayMessage, AddressOf ShowMessageForFeeds
                            .SkipUnitConversion = bSkipUnitConversion
                            .GetFeedDetails()
                        End With
                    End If

                    ' Second pass over the collection, one composite at a time, using the key
                    ' values stored by the first pass.
                    For nCompositeIndex = 0 To mColMasterComposites.Count - 1
                        RaiseEvent ShowMessage(mGlobal.GetLangString(67) & Me.CompositeName(nCompositeIndex))
                        oCompositeDetails = mColMasterComposites.Item(nCompositeIndex)
                        ' Loading marks the composite as unedited, so only later user changes set
                        ' the flag.
                        oCompositeDetails.bIsCompositeEdited = False
                        nFeedIndex = 0
                        ' The filter matches name, mill ID and source ID with values quoted
                        ' through QuotedString. The DataTable Select then returns every ingredient
                        ' row of this composite.
                        sFindExp = msField_CompName & "=" & moGlobalGen.QuotedString(Me.CompositeName(nCompositeIndex), False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(CompositeMillID(nCompositeIndex), False) & " AND " & _
                        msField_SourceID & "=" & moGlobalGen.QuotedString(CompositeSourceID(nCompositeIndex), False)
                        drFoundRows = moCompositeData.Select(sFindExp)
                        If Not drFoundRows Is Nothing Then
                            If drFoundRows.Length > 0 Then
                                For Each dr As DataRow In drFoundRows
                                    ' When AddFeedInComposite accepts the feed, its details are
                                    ' filled from the row and from the master bank, and nFeedIndex
                                    ' advances to the next slot.
                                    If AddFeedInComposite(oCompositeDetails, "" & dr.Item(msField_FeedName), "" & dr.Item(msField_FeedMillID), "" & dr.Item(msField_FeedSourceID)) Then
                                        ' Row values pass through the CSng1, cBool1 and cDate1
                                        ' helpers after being prefixed with "" so that DBNull
                                        ' becomes a string first.
                                        oCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(nFeedIndex) = moGlobalGen.CSng1("" & dr.Item(msField_DMPercentage))
                                        ' The lab fields are copied only when the data table has a
                                        ' lab column; otherwise they keep their defaults.
                                        If moCompositeData.Columns.Contains(Me.msFeedLab) = True Then
                                            oCompositeDetails.oCompFeedDetails.FeedLab(nFeedIndex) = "" & dr.Item(Me.msFeedLab)
                                            oCompositeDetails.oCompFeedDetails.FeedLabSampleID(nFeedIndex) = "" & dr.Item(Me.msFeedLabSampleID)
                                            oCompositeDetails.oCompFeedDetails.SampleSubmissionDate(nFeedIndex) = moGlobalGen.cDate1("" & dr.Item(Me.msSampleSubmissionDate))
                                        End If
                                        If moGlobalGen.cBool1("" & dr.Item(msField_IsComposite)) = True Then
                                            oCompositeDetails.oCompFeedDetails.IsFeedAsComposite(nFeedIndex) = True
                                        Else
                                            oCompositeDetails.oCompFeedDetails.IsFeedAsComposite(nFeedIndex) = False
                                        End If


                                        ' Linear scan over the loaded bank feeds using an
                                        ' inclusive upper bound of NoOfFeedsInMasterFeedBank. The
                                        ' match is exact and case-sensitive on name, mill ID and
                                        ' source ID.
                                        For nMasterFeedCount = 0 To oMasterFeeds.NoOfFeedsInMasterFeedBank
                                            If oMasterFeeds.FeedName(nMasterFeedCount) = "" & dr.Item(msField_FeedName) And _
                                            oMasterFeeds.FeedMillID(nMasterFeedCount) = "" & dr.Item(msField_FeedMillID) And _
                                            oMasterFeeds.FeedSourceID(nMasterFeedCount) = "" & dr.Item(msField_FeedSourceID) Then
                                                oCompositeDetails.oCompFeedDetails.TAG_ID(nFeedIndex) = oMasterFeeds.TAG_ID(nMasterFeedCount)
                                                oCompositeDetails.oCompFeedDetails.ALT_ID_1(nFeedIndex) = oMasterFeeds.ALT_ID_1(nMasterFeedCount)
                                                oCompositeDetails.oCompFeedDetails.ALT_ID_2(nFeedIndex) = oMasterFeeds.ALT_ID_2(nMasterFeedCount)
                                                oCompositeDetails.oCompFeedDetails.ALT_ID_3(nFeedIndex) = oMasterFeeds.ALT_ID_3(nMasterFeedCount)
                                                oCompositeDetails.oCompFeedDetails.ALT_ID_4(nFeedIndex) = oMasterFeeds.ALT_ID_4(nMasterFeedCount)

                                                ' IWP, density and display-formula values come from
                                                ' the composite row, but they are set only when a
                                                ' bank match is found in this scan.
                                                oCompositeDetails.oCompFeedDetails.IWPCompositeFeed(nFeedIndex) = moGlobalGen.cBool1("" & dr.Item(msIWP))
                                                oCompositeDetails.oCompFeedDetails.Density(nFeedIndex) = moGlobalGen.CSng1("" & dr.Item(msDensity))
                                                oCompositeDetails.oCompFeedDetails.Display_Formula(nFeedIndex) = moGlobalGen.cBool1("" & dr.Item(msDisplay_Formula))

                                            End If
                                        Next
                                        ' The slot advances only on this branch, so a rejected
                                        ' feed does not consume a position.
                                        nFeedIndex = nFeedIndex + 1
                                    Else
                                        ' When AddFeedInComposite refuses the feed, the slot at
                                        ' the current nFeedIndex is refreshed with this class's
                                        ' existing DM percentage and amount for the same composite
                                        ' and position.
                                        oCompositeDetails.oCompFeedDetails.FeedPercentageValue_DM(nFeedIndex) = Me.FeedPercentageValue_DM(nCompositeIndex, nFeedIndex)
                                        oCompositeDetails.oCompFeedDetails.FeedAmount_DM(nFeedIndex) = Me.FeedAmount_DM(nCompositeIndex, nFeedIndex)

                                        ' The bank IDs are copied from the position that
                                        ' IsFeedExits leaves in nMasterFeedCount. The row's IWP,
                                        ' density and display-formula values are written whether
                                        ' or not the feed is found.
                                        If oMasterFeeds.IsFeedExits("" & dr.Item(msField_FeedName), "" & dr.Item(msField_FeedMillID), "" & dr.Item(msField_FeedSourceID), nMasterFeedCount) Then
                                        oCompositeDetails.oCompFeedDetails.TAG_ID(nFeedIndex) = oMasterFeeds.TAG_ID(nMasterFeedCount)
                                        oCompositeDetails.oCompFeedDetails.ALT_ID_1(nFeedIndex) = oMasterFeeds.ALT_ID_1(nMasterFeedCount)
                                        oCompositeDetails.oCompFeedDetails.ALT_ID_2(nFeedIndex) = oMasterFeeds.ALT_ID_2(nMasterFeedCount)
                                        oCompositeDetails.oCompFeedDetails.ALT_ID_3(nFeedIndex) = oMasterFeeds.ALT_ID_3(nMasterFeedCount)
                                        oCompositeDetails.oCompFeedDetails.ALT_ID_4(nFeedIndex) = oMasterFeeds.ALT_ID_4(nMasterFeedCount)
                                        End If

                                        oCompositeDetails.oCompFeedDetails.IWPCompositeFeed(nFeedIndex) = moGlobalGen.cBool1("" & dr.Item(msIWP))
                                        oCompositeDetails.oCompFeedDetails.Density(nFeedIndex) = moGlobalGen.CSng1("" & dr.Item(msDensity))
                                        oCompositeDetails.oCompFeedDetails.Display_Formula(nFeedIndex) = moGlobalGen.cBool1("" & dr.Item(msDisplay_Formula))

                                    End If
                                    ' These identifiers are written after the branch at whatever
                                    ' nFeedIndex holds at that moment.
                                    oCompositeDetails.oCompFeedDetails.AMTSID(nFeedIndex) = "" & dr.Item(msJALNENEX_ID)
                                    oCompositeDetails.oCompFeedDetails.JALNENEX_Name(nFeedIndex) = "" & dr.Item(msJALNENEX_Name)
                                    oCompositeDetails.oCompFeedDetails.JALNENEX_CreateDate(nFeedIndex) = moGlobalGen.cDate1("" & dr.Item(msJALNENEX_CreateDate))
                                Next

                            End If
                        End If

                        ''Set Composite as feed details.
                        drFoundRows = moCompositeAsFeed.Select(sFindExp)
                        ' moCompositeAsFeed links a composite key to its own feed-bank record.
                        ' Only the first matching row is used, and each composite contributes at
                        ' most one lookup row.
                        If Not drFoundRows Is Nothing Then
                            If drFoundRows.Length > 0 Then
                                If dtCompositeAsFeed Is Nothing Then
                                    ' The lookup table is created lazily from moFeedTable's
                                    ' layout, so it stays Nothing when no composite has a linked
                                    ' feed record.
                                    dtCompositeAsFeed = moFeedTable.Clone
                                End If
                                drCompositeAsFeed = dtCompositeAsFeed.NewRow
                                ' The linked feed's name, mill and source are stored under the
                                ' composite key column names, the same naming that the feed master
                                ' lookup used earlier.
                                drCompositeAsFeed.Item(Me.msField_CompName) = "" & drFoundRows(0).Item(Me.msField_FeedName)
                                drCompositeAsFeed.Item(Me.msField_MillID) = "" & drFoundRows(0).Item(Me.msField_FeedMillID)
                                drCompositeAsFeed.Item(Me.msField_SourceID) = "" & drFoundRows(0).Item(Me.msField_FeedSourceID)
                                dtCompositeAsFeed.Rows.Add(drCompositeAsFeed)
                            Else
                            End If
                        End If
                        ' Writes the details object back into the collection before
                        ' GetFeedsDataForComposite reads that composite using the shared
                        ' ingredient feed master.
                        mColMasterComposites.Item(nCompositeIndex) = oCompositeDetails
                        Me.GetFeedsDataForComposite(nCompositeIndex, oMasterFeeds)
                    Next

                    ' Third pass, taken only when at least one composite has a linked feed record;
                    ' it loads all of those records with one feed master call.
                    If Not dtCompositeAsFeed Is Nothing Then
                        If dtCompositeAsFeed.Rows.Count > 0 Then
                            Dim oFeedBank As LanriVex.cFeed_Master
                            oFeedBank = New cFeed_Master()

                            With oFeedBank
                                .SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                                .FeedsDataToGetFeeds = dtCompositeAsFeed

                                ' When the load fails, no composite receives feed-record details,
                                ' but the method still continues to the conversions.
                                If .GetFeedDetails() = True Then
                                    For nCompositeIndex = 0 To mColMasterComposites.Count - 1
                                        oCompositeDetails = mColMasterComposites.Item(nCompositeIndex)
                                        sFindExp = msField_CompName & "=" & moGlobalGen.QuotedString(CompositeName(nCompositeIndex), False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(CompositeMillID(nCompositeIndex), False) & " AND " & _
                                        msField_SourceID & "=" & moGlobalGen.QuotedString(CompositeSourceID(nCompositeIndex), False)
                                        drFoundRows = moCompositeAsFeed.Select(sFindExp)
                                        If Not drFoundRows Is Nothing Then
                                            If drFoundRows.Length > 0 Then
                                                ' IsFeedExits locates the linked feed, and the
                                                ' position it leaves in nFeedIndex indexes every
                                                ' property read below.
                                                If .IsFeedExits("" & drFoundRows(0).Item(Me.msField_FeedName), "" & drFoundRows(0).Item(Me.msField_FeedMillID), "" & drFoundRows(0).Item(Me.msField_FeedSourceID), nFeedIndex) Then
                                                    ' Working price, password, price and lock state are
                                                    ' taken from the composite's feed record.
                                                    Me.IsWorkingPriceSet(nCompositeIndex) = .IsWorkingPriceofFeed(nFeedIndex)
                                                    Me.CompositePasswordLable(nCompositeIndex) = .FeedPassword(nFeedIndex)
                                                    Me.CompositePrice(nCompositeIndex) = .FeedPrice(nFeedIndex)
                                                    Me.IsCompositeLocked(nCompositeIndex) = .IsFeedLockedForEditing(nFeedIndex)
                                                    oCompositeDetails.dtCompositeStoredDate = .UpdatedDate(nFeedIndex)
                                                    ' An unset last-edited date (DBNull or the
                                                    ' midnight-only default) falls back to today's date.
                                                    If Not IsDBNull(.LastEditedOn(nFeedIndex)) And .LastEditedOn(nFeedIndex) <> CDate("#12:00:00 AM#") Then
                                                        Me.CompositeLastEditedOn(nCompositeIndex) = .LastEditedOn(nFeedIndex)
                                                    Else
                                                        Me.CompositeLastEditedOn(nCompositeIndex) = Now.Date
                                                    End If

                                                    ' The price date is chosen in order: its own value
                                                    ' when set and not 1/1/1900, otherwise the
                                                    ' last-edited date when set, otherwise today.
                                                    If Not IsDBNull(.PriceLastEditedOn(nFeedIndex)) And .PriceLastEditedOn(nFeedIndex) <> CDate("#12:00:00 AM#") Then
                                                        If .PriceLastEditedOn(nFeedIndex) <> #1/1/1900# Then
                                                            Me.CompositePriceLastEditedOn(nCompositeIndex) = .PriceLastEditedOn(nFeedIndex)
                                                        Else
                                                            If Not IsDBNull(.LastEditedOn(nFeedIndex)) And .LastEditedOn(nFeedIndex) <> CDate("#12:00:00 AM#") Then
                                                                Me.CompositePriceLastEditedOn(nCompositeIndex) = .LastEditedOn(nFeedIndex)
                                                            Else
                                                                Me.CompositePriceLastEditedOn(nCompositeIndex) = Now.Date
                                                            End If
                                                        End If
                                                    Else
                                                        If Not IsDBNull(.LastEditedOn(nFeedIndex)) And .LastEditedOn(nFeedIndex) <> CDate("#12:00:00 AM#") Then
                                                            Me.CompositePriceLastEditedOn(nCompositeIndex) = .LastEditedOn(nFeedIndex)
                                                        Else
                                                            Me.CompositePriceLastEditedOn(nCompositeIndex) = Now.Date
                                                        End If
                                                    End If
                                                    Me.CompositeLab(nCompositeIndex) = .FeedLab(nFeedIndex)
                                                    Me.CompositeLabSampleID(nCompositeIndex) = .FeedLabSampleID(nFeedIndex)
                                                    ' Submission date uses 1/1/1900 as the "none" value
                                                    ' when the source is DBNull, the midnight-only
                                                    ' default or already 1/1/1900.
                                                    If Not IsDBNull(.SampleSubmissionDate(nFeedIndex)) And .SampleSubmissionDate(nFeedIndex) <> CDate("#12:00:00 AM#") And .SampleSubmissionDate(nFeedIndex) <> #1/1/1900# Then
                                                        Me.CompositeSubmissionDate(nCompositeIndex) = .SampleSubmissionDate(nFeedIndex)
                                                    Else
                                                        ' The 1/1/1900 value is parsed, cut to its date
                                                        ' part, formatted as a short date string and
                                                        ' converted back, giving that day at midnight.
                                                        Me.CompositeSubmissionDate(nCompositeIndex) = CDate(Date.Parse("1/1/1900").Date.ToShortDateString)
                                                    End If

                                                    oCompositeDetails.sLab = .FeedLab(nFeedIndex)
                                                    oCompositeDetails.sLabSampleID = .FeedLabSampleID(nFeedIndex)
                                                    If (Not IsDBNull(.SampleSubmissionDate(nFeedIndex))) And .SampleSubmissionDate(nFeedIndex) <> CDate("#12:00:00 AM#") And .SampleSubmissionDate(nFeedIndex) <> #1/1/1900# Then
                                                        oCompositeDetails.dtSubmissionDate = .SampleSubmissionDate(nFeedIndex)
                                                    Else
                                                        oCompositeDetails.dtSubmissionDate = CDate(Date.Parse("1/1/1900").Date.ToShortDateString)
                                                    End If
                                                    Me.CompositeProductType(nCompositeIndex) = .ProductType(nFeedIndex)

                                                    Me.CompositeALT_ID_1(nCompositeIndex) = .ALT_ID_1(nFeedIndex)
                                                    Me.CompositeALT_ID_2(nCompositeIndex) = .ALT_ID_2(nFeedIndex)
                                                    Me.CompositeALT_ID_3(nCompositeIndex) = .ALT_ID_3(nFeedIndex)
                                                    Me.CompositeALT_ID_4(nCompositeIndex) = .ALT_ID_4(nFeedIndex)
                                                    Me.CompositeTAG_ID(nCompositeIndex) = .TAG_ID(nFeedIndex)

                                                    ' The same feed-record values are stored both
                                                    ' through this class's properties and on the details
                                                    ' object below, so both views stay consistent.
                                                    Me.CompositeDisplayNutrientSpecs(nCompositeIndex) = .DisplayNutrientsSpecs(nFeedIndex)
                                                    Me.CompositeJALNENEXSourceID(nCompositeIndex) = .AMTSID(nFeedIndex)
                                                    Me.CompositeJALNENEXName(nCompositeIndex) = .JALNENEX_Name(nFeedIndex)
                                                    If Not IsDBNull(.JALNENEX_CreateDate(nFeedIndex)) And .JALNENEX_CreateDate(nFeedIndex) <> CDate("#12:00:00 AM#") And .JALNENEX_CreateDate(nFeedIndex) <> #1/1/1900# Then
                                                        Me.CompositeJALNENEXCreatedDate(nCompositeIndex) = .JALNENEX_CreateDate(nFeedIndex)
                                                    Else
                                                        Me.CompositeJALNENEXCreatedDate(nCompositeIndex) = CDate(Date.Parse("1/1/1900").Date.ToShortDateString)
                                                    End If
                                                    oCompositeDetails.bDisplayCompositeNutrientSpec = .DisplayNutrientsSpecs(nFeedIndex)
                                                    oCompositeDetails.sProduct_Type = .ProductType(nFeedIndex)
                                                    oCompositeDetails.sALT_ID_1 = .ALT_ID_1(nFeedIndex)
                                                    oCompositeDetails.sALT_ID_2 = .ALT_ID_2(nFeedIndex)
                                                    oCompositeDetails.sALT_ID_3 = .ALT_ID_3(nFeedIndex)
                                                    oCompositeDetails.sALT_ID_4 = .ALT_ID_4(nFeedIndex)
                                                    oCompositeDetails.sTAG_ID = .TAG_ID(nFeedIndex)
                                                    ' The updated details object replaces the collection
                                                    ' entry for this composite.
                                                    mColMasterComposites.Item(nCompositeIndex) = oCompositeDetails

                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End With
                        End If
                    End If
                Else
                End If
            Else
            End If
            ' muDoCalculationFor is set before each DoConversion call, and AsFed is converted
            ' before AsDM.
            muDoCalculationFor = CalculationAsPer.AsFed
            DoConversion(CalculationAsPer.AsFed)
            muDoCalculationFor = CalculationAsPer.AsDM
            DoConversion(CalculationAsPer.AsDM)

            ' The chemical component result becomes the method's return value; the price
            ' calculation that follows does not affect it.
            bReturn = Me.CalculateChemicalComponents()
            Me.CalculateCompositePrice()
            ' An empty message clears the progress text that was shown for each composite.
            RaiseEvent ShowMessage("")
        Catch Ex As Exception
            ' On failure, language string 68 becomes the error text and the method returns False.
            msErrorMessage = mGlobal.GetLangString(68)
            bReturn = False
            moException.HandleException(Ex)
        Finally
            ' Only the loop's details reference is released here; the feed master objects are left
            ' to go out of scope.
            oCompositeDetails = Nothing

        End Try

        Return bReturn

    End Function


    ''' <summary>
    ''' Relays the feed master's DisplayMessage text unchanged as this class's ShowMessage event, so
    ''' progress from GetFeedDetails reaches the same listeners.
    ''' </summary>
    Private Sub ShowMessageForFeeds(ByVal sString As String)
        RaiseEvent ShowMessage(sString)
    End Sub

End Class
