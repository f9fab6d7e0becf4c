' Loads master composites and their ingredient feeds from library DataTables into this class's
' composite structures, then loads and adjusts the details of those feeds through a cFeed_Master.
' A first pass over moCompositeData groups adjacent rows into composites and fills the fields of
' each composite from its matching row in oCompositeAsFeed. A second pass adds each composite's
' feeds and gathers their feed tables into one table, tagged with the index of the composite that
' owns each feed. That table, reduced to distinct rows, drives GetFeedDetails on
' moFeedsInComposites. After that, each feed that is not a composite gets its mill, price, IDs,
' product type and chemical values from the passed tables, and it is saved only when
' mbSaveFeedsToMasterFeedbank is set.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class cComposite_Master
	Inherits LanriVex.cComposite

    '************************************************************************************************
    'Routine Name:  AssignDataToStructureFromLiabrary
    '
    'Description:   Get the composite data from the library tables and assign it to the structures.
    '************************************************************************************************
    Private Function AssignDataToStructureFromLiabrary(ByVal oChemicalDetails As DataTable, ByVal oChemicalDetails2 As DataTable, ByVal oDefaultValue As DataTable, ByVal oCompositeAsFeed As DataTable) As Boolean
        Const sPROCEDURE_NAME As String = "AssignDataToStructureFromLiabrary"
        ' Stays False unless the final save branch runs and SaveFeedDetails returns True, so an
        ' empty load or a run without saving also returns False; the Catch forces it back to
        ' False.
        Dim bResult As Boolean = False
        ' In the first pass this is the next free slot in mColMasterComposites; in the second pass
        ' it is reused as the loop variable over every composite.
        Dim lCompositeIndex As Integer = 0
        ' Feed slot within the current composite during the second pass; afterwards it is reused
        ' as the feed index passed to and written through oTempFeeds.
        Dim lCompFeedCounter As Integer = 0
        Dim sCompName As String = ""
        Dim sCompSourceID As String = ""
        Dim sPreviousCompName As String = ""
        Dim sCompSource As String = ""
        Dim sPreviousSource As String = ""
        Dim sPreviousSourceID As String = ""

        Dim oCompositesInLibrary As DataTable = Nothing
        Dim oCurrentComposite As New MasterCompositesDetails
        Dim oExisting_CompositeData() As DataRow = Nothing
        Dim oExisting_CompositeData_FromCompositeTable() As DataRow = Nothing
        Dim sSQL As String = ""
        Dim oCompositesData As System.Data.DataTable = Nothing
        Dim oExisting_CompositeData_Row As System.Data.DataRow = Nothing
        Dim oComposite As cFeed_Master = Nothing
        Dim oFeedTable As DataTable = Nothing
        Dim otempTable As DataTable = Nothing

        Const sSource_AsComposite As String = "Composite"

        Try

            'Get the default Product_Type...if not present.
            If msDefaultProductType = "" Then
                ' Filled once here so composites and feeds without a product type can fall back to
                ' msDefaultProductType further down.
                GetDefaultProductType()
            End If

            If Not (moCompositeData Is Nothing) Then
                If moCompositeData.Rows.Count > 0 Then
                    For Each oCompositeRow As DataRow In moCompositeData.Rows
                        ' Prefixing with "" turns a DBNull field into an empty string, so null
                        ' names, sources and IDs compare as blank instead of throwing.
                        sCompName = "" & oCompositeRow("CompositeName")
                        sCompSource = "" & oCompositeRow("Source")
                        sCompSourceID = "" & oCompositeRow(msField_SourceID)
                        ' Consecutive rows with the same name, source and source ID (trimmed,
                        ' case-insensitive) form one composite. sPreviousCompName, sPreviousSource and sPreviousSourceID hold the
                        ' previous row's name, source and source ID. Rows of one composite must
                        ' therefore be adjacent, or the composite is added again.
                        If (sPreviousCompName.Trim.ToUpper <> sCompName.Trim.ToUpper) Or (sCompSource.Trim.ToUpper <> sPreviousSource.Trim.ToUpper) Or (sPreviousSourceID.Trim.ToUpper <> sCompSourceID.Trim.ToUpper) Then
                            ' A new group starts its own feed numbering from slot zero.
                            lCompFeedCounter = 0
                            ' AddComposite creates the slot at lCompositeIndex; if it returns
                            ' False, nothing from this row is stored and the index does not
                            ' advance, so the row is stamped below with the previous composite's
                            ' index.
                            If AddComposite(lCompositeIndex, sCompName, sCompSourceID, sCompSource) Then
                                'This is the source table(DataTable) from where we are getting info for...
                                Me.CompositeName(lCompositeIndex) = "" & oCompositeRow("CompositeName")
                                Me.CompositeSourceID(lCompositeIndex) = "" & oCompositeRow(msField_SourceID)
                                Me.CompositeSource(lCompositeIndex) = "" & oCompositeRow("Source")

                                ' Without a mill ID field in the library, the composite's mill is
                                ' blank, and that blank is what the Mill_ID filter and the
                                ' CompMillID column use later.
                                If mbMillIDFieldIsPresentInLibrary Then
                                    Me.CompositeMillID(lCompositeIndex) = "" & oCompositeRow(msField_MillID)
                                Else
                                    Me.CompositeMillID(lCompositeIndex) = ""
                                End If

                                ' Finds the composite's own row in oCompositeAsFeed by name,
                                ' source and source ID; only the first match is used. With no
                                ' match, price, lab, IDs, product type and nutrient spec stay
                                ' unset, while the notes below are still copied.
                                sSQL = "FeedName=" & moGlobalGen.QuotedString(sCompName) & " AND Source=" & moGlobalGen.QuotedString(sCompSource) & " AND SourceID=" & moGlobalGen.QuotedString(sCompSourceID)
                                oExisting_CompositeData = oCompositeAsFeed.Select(sSQL)
                                If oExisting_CompositeData.Length > 0 Then
                                    ' The flag column named by msIWP decides whether WorkingPrice
                                    ' overrides the composite price; when the flag is false, only
                                    ' IsWorkingPriceSet is cleared and the price is left as it
                                    ' was.
                                    If moGlobalGen.cBool1("" & oExisting_CompositeData(0)(msIWP)) = True Then
                                        Me.CompositePrice(lCompositeIndex) = oExisting_CompositeData(0)("WorkingPrice")
                                        Me.IsWorkingPriceSet(lCompositeIndex) = True
                                    Else
                                        Me.IsWorkingPriceSet(lCompositeIndex) = False
                                    End If

                                    'Lab and Lab Sample ID now present in marker composite but Date of submission is not...
                                    If oCompositeAsFeed.Columns.Contains(msFeedLab) Then
                                        Me.CompositeLab(lCompositeIndex) = "" & oExisting_CompositeData(0)(msFeedLab)
                                        Me.CompositeLabSampleID(lCompositeIndex) = "" & oExisting_CompositeData(0)(msFeedLabSampleID)

                                        ' A null date, or one that cDate1 turns into the 1/1/0001
                                        ' minimum, is stored as 1/1/1900, so the structure never
                                        ' holds the minimum date. For example, a blank string that
                                        ' converts to 1/1/0001 becomes 1/1/1900.
                                        If IsDBNull(oExisting_CompositeData(0)(msSampleSubmissionDate)) Then
                                            Me.CompositeSubmissionDate(lCompositeIndex) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                        Else
                                            If (moGlobalGen.cDate1("" & oExisting_CompositeData(0)(msSampleSubmissionDate)).ToShortDateString = Date.Parse("1/1/0001")) Then
                                                Me.CompositeSubmissionDate(lCompositeIndex) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                            Else
                                                Me.CompositeSubmissionDate(lCompositeIndex) = moGlobalGen.cDate1("" & oExisting_CompositeData(0)(msSampleSubmissionDate))
                                            End If
                                        End If
                                    End If

                                    'Assign JALNENEX ID and NAME to a newly created composite...also assign...
                                    If oCompositeAsFeed.Columns.Contains(msJALNENEX_ID) Or oCompositeAsFeed.Columns.Contains(msJALNENEX_Name) Then
                                        Me.CompositeJALNENEXSourceID(lCompositeIndex) = "" & oExisting_CompositeData(0)(msJALNENEX_ID)
                                        Me.CompositeJALNENEXName(lCompositeIndex) = "" & oExisting_CompositeData(0)(msJALNENEX_Name)
                                        If IsDBNull(oExisting_CompositeData(0)(msJALNENEX_CreateDate)) Then
                                            Me.CompositeJALNENEXCreatedDate(lCompositeIndex) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                        Else
                                            If (moGlobalGen.cDate1("" & oExisting_CompositeData(0)(msJALNENEX_CreateDate)).ToShortDateString = Date.Parse("1/1/0001")) Then
                                                Me.CompositeJALNENEXCreatedDate(lCompositeIndex) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                            Else
                                                Me.CompositeJALNENEXCreatedDate(lCompositeIndex) = moGlobalGen.cDate1("" & oExisting_CompositeData(0)(msJALNENEX_CreateDate))
                                            End If
                                        End If
                                    Else
                                        ' "NONE" marks a composite with no such ID or name, with
                                        ' 1/1/1900 as its create date.
                                        Me.CompositeJALNENEXSourceID(lCompositeIndex) = "NONE"
                                        Me.CompositeJALNENEXName(lCompositeIndex) = "NONE"
                                        Me.CompositeJALNENEXCreatedDate(lCompositeIndex) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                    End If

                                    'Assign the last edited on date...
                                    Me.CompositeLastEditedOn(lCompositeIndex) = moGlobalGen.cDate1("" & oExisting_CompositeData(0)("LastUpdateDate"))

                                    'for TAG ID and ALTID's Columns
                                    If moCompositeData.Columns.Contains("TAG_ID") Then
                                        Me.CompositeTAG_ID(lCompositeIndex) = "" & oExisting_CompositeData(0)("TAG_ID")
                                        Me.CompositeALT_ID_1(lCompositeIndex) = "" & oExisting_CompositeData(0)("ALT_ID_1")
                                        Me.CompositeALT_ID_2(lCompositeIndex) = "" & oExisting_CompositeData(0)("ALT_ID_2")
                                        Me.CompositeALT_ID_3(lCompositeIndex) = "" & oExisting_CompositeData(0)("ALT_ID_3")
                                        Me.CompositeALT_ID_4(lCompositeIndex) = "" & oExisting_CompositeData(0)("ALT_ID_4")
                                    End If

                                    'Get the default Product_Type...if not present.
                                    If oCompositeAsFeed.Columns.Contains("Product_Type") Then
                                        'This condition is called when Composite as Feed (Feed detail Tab) update or insert...
                                        'Default PRODUCT_TYPE should come from this else if condition...
                                        If IsDBNull(oExisting_CompositeData(0)("Product_Type")) Then
                                            Me.CompositeProductType(lCompositeIndex) = msDefaultProductType
                                        Else
                                            Me.CompositeProductType(lCompositeIndex) = "" & oExisting_CompositeData(0)("Product_Type")
                                        End If
                                    Else
                                        '**************************************
                                        'This condition is called when DM (Marker Comp update or insert or optimize) and get composite call...
                                        Me.CompositeProductType(lCompositeIndex) = msDefaultProductType
                                        '**************************************
                                    End If

                                    'Set the composite default value to displaynutrientspec...
                                    cFeedbankSettings.GetDefaultSettings()
                                    'Default Display NutrientSpec is FEDNA for DM update or insert or get composite call....as no ROP OR CROP options are there
                                    Me.CompositeDisplayNutrientSpecs(lCompositeIndex) = cFeedbankSettings.DisplayNutrientSpec
                                End If

                                ' Notes come from the first library row of the group, whether or
                                ' not a matching row was found in oCompositeAsFeed.
                                Me.CompositeNotes(lCompositeIndex) = "" & oCompositeRow("Notes")

                                ' The composite is read before the index is incremented, so after
                                ' this step lCompositeIndex again points at the next free slot.
                                oCurrentComposite = mColMasterComposites(lCompositeIndex)
                                lCompositeIndex = lCompositeIndex + 1
                            End If
                        Else
                            ' A continuation row of the same group belongs to the composite added
                            ' last, which sits one slot below the next free index.
                            oCurrentComposite = mColMasterComposites(lCompositeIndex - 1)
                        End If
                        ' These carry the current row's key into the grouping test on the next
                        ' row.
                        sPreviousCompName = sCompName
                        sPreviousSource = sCompSource
                        sPreviousSourceID = sCompSourceID

                        ' We save the index for this feed in the ADO table...so that
                        ' if necessary we can work out which record this refers to in
                        ' the structure array (the recoerds may not be in the same sort order..
                        oCompositeRow(msField_CompositeIndex) = lCompositeIndex - 1
                    Next oCompositeRow
                    ' Commits the index stamps so they do not appear as pending row changes in
                    ' moCompositeData.
                    moCompositeData.AcceptChanges()

                    ' Now get all the feeds in all the composites, by looping round
                    ' each composite, getting the feeds in that composite, then
                    ' adding the feed ADO table to the overall table (oFeedTable) for
                    ' all composites....
                    For lCompositeIndex = 0 To mColMasterComposites.Count - 1
                        ' Raises a progress message made of a language string followed by the
                        ' composite's name.
                        RaiseEvent ShowMessage(GetLangString(67) & Me.CompositeName(lCompositeIndex))
                        oCurrentComposite = mColMasterComposites(lCompositeIndex)
                        ' A composite just loaded from the library starts as unedited.
                        oCurrentComposite.bIsCompositeEdited = False

                        lCompFeedCounter = 0
                        ' The filter also matches Mill_ID, so a composite's feed rows must carry
                        ' the same mill ID that the first pass stored for it; otherwise the
                        ' composite ends up with no feeds.
                        sSQL = "CompositeName =" & moGlobalGen.QuotedString(Me.CompositeName(lCompositeIndex)) & " AND Source=" & moGlobalGen.QuotedString(Me.CompositeSource(lCompositeIndex)) & " AND SourceID=" & moGlobalGen.QuotedString(Me.CompositeSourceID(lCompositeIndex)) & " AND Mill_ID=" & moGlobalGen.QuotedString(Me.CompositeMillID(lCompositeIndex))
                        oExisting_CompositeData = moCompositeData.Select(sSQL)
                        If Not (oExisting_CompositeData Is Nothing) Then
                            If oExisting_CompositeData.Length > 0 Then

                                For Each oRow As DataRow In oExisting_CompositeData
                                    ' lCompFeedCounter advances only when AddFeedInComposite
                                    ' succeeds, so the filled feed slots stay contiguous from
                                    ' zero.
                                    If Me.AddFeedInComposite(oCurrentComposite, "" & oRow(msField_FeedName), "" & oRow(msField_FeedMillID), "" & oRow(msField_FeedSourceID)) Then
                                        'Set the Last edited on date in the structure...
                                        oCurrentComposite.oCompFeedDetails.LastEditedOn(lCompFeedCounter) = moGlobalGen.cDate1("" & oRow("LastUpdateDate"))

                                        'Lab and Lab Sample ID now present in marker composite but Date of submission is not...
                                        If moCompositeData.Columns.Contains(msFeedLab) Then
                                            oCurrentComposite.oCompFeedDetails.FeedLab(lCompFeedCounter) = "" & oRow(msFeedLab)
                                            oCurrentComposite.oCompFeedDetails.FeedLabSampleID(lCompFeedCounter) = "" & oRow(msFeedLabSampleID)

                                            ' Same 1/1/1900 fallback as for the composite, except
                                            ' that the 1/1/0001 case here assigns the parsed date
                                            ' directly without passing it through cDate1.
                                            If IsDBNull(oRow(msSampleSubmissionDate)) Then
                                                oCurrentComposite.oCompFeedDetails.SampleSubmissionDate(lCompFeedCounter) = moGlobalGen.cDate1(Date.Parse("1/1/1900"))
                                            Else
                                                If (moGlobalGen.cDate1("" & oRow(msSampleSubmissionDate)).ToShortDateString = Date.Parse("1/1/0001")) Then
                                                    oCurrentComposite.oCompFeedDetails.SampleSubmissionDate(lCompFeedCounter) = Date.Parse("1/1/1900")
                                                Else
                                                    oCurrentComposite.oCompFeedDetails.SampleSubmissionDate(lCompFeedCounter) = moGlobalGen.cDate1("" & oRow(msSampleSubmissionDate))
                                                End If
                                            End If
                                        End If

                                        'for TAG ID and ALTID's Columns
                                        If moCompositeData.Columns.Contains("Product_Type") Then
                                            oCurrentComposite.oCompFeedDetails.TAG_ID(lCompFeedCounter) = "" & oRow("TAG_ID")
                                            oCurrentComposite.oCompFeedDetails.ALT_ID_1(lCompFeedCounter) = "" & oRow("ALT_ID_1")
                                            oCurrentComposite.oCompFeedDetails.ALT_ID_2(lCompFeedCounter) = "" & oRow("ALT_ID_2")
                                            oCurrentComposite.oCompFeedDetails.ALT_ID_3(lCompFeedCounter) = "" & oRow("ALT_ID_3")
                                            oCurrentComposite.oCompFeedDetails.ALT_ID_4(lCompFeedCounter) = "" & oRow("ALT_ID_4")
                                            oCurrentComposite.oCompFeedDetails.ProductType(lCompFeedCounter) = "" & oRow("Product_Type")
                                        Else
                                            'Get the default Product_Type...if not present.
                                            oCurrentComposite.oCompFeedDetails.ProductType(lCompFeedCounter) = msDefaultProductType
                                        End If

                                        'Assign JALNENEX ID and NAME to a newly created composite...also assign...
                                        If moCompositeData.Columns.Contains(msJALNENEX_ID) Then
                                            oCurrentComposite.oCompFeedDetails.AMTSID(lCompFeedCounter) = "" & oRow(msJALNENEX_ID)
                                            oCurrentComposite.oCompFeedDetails.JALNENEX_Name(lCompFeedCounter) = "" & oRow(msJALNENEX_Name)
                                            oCurrentComposite.oCompFeedDetails.JALNENEX_CreateDate(lCompFeedCounter) = moGlobalGen.cDate1("" & oRow(msJALNENEX_CreateDate))
                                        Else
                                            oCurrentComposite.oCompFeedDetails.AMTSID(lCompFeedCounter) = "NONE"
                                            oCurrentComposite.oCompFeedDetails.JALNENEX_Name(lCompFeedCounter) = "NONE"
                                            oCurrentComposite.oCompFeedDetails.JALNENEX_CreateDate(lCompFeedCounter) = Date.Parse("1/1/1900")
                                        End If

                                        ' DMper is the feed's dry-matter percentage in the
                                        ' composite, converted through CSng1.
                                        oCurrentComposite.oCompFeedDetails.FeedPercentageValue_DM(lCompFeedCounter) = moGlobalGen.CSng1(("" & oRow("DMper")))
                                        oCurrentComposite.oCompFeedDetails.FeedMillID(lCompFeedCounter) = "" & oRow(msField_FeedMillID)
                                        ' The flag is only ever set to True here; a false value
                                        ' leaves whatever AddFeedInComposite stored.
                                        If moGlobalGen.cBool1("" & oRow(msField_IsComposite)) = True Then
                                            oCurrentComposite.oCompFeedDetails.IsFeedAsComposite(lCompFeedCounter) = True
                                        End If
                                        oCurrentComposite.oCompFeedDetails.FeedSource(lCompFeedCounter) = "" & oRow("Source")
                                        lCompFeedCounter = lCompFeedCounter + 1
                                    Else
                                        ' When the feed cannot be added, the DM percentage and
                                        ' amount at this composite and feed slot are copied from
                                        ' this class's current values into the same slot, and the
                                        ' counter does not advance.
                                        oCurrentComposite.oCompFeedDetails.FeedPercentageValue_DM(lCompFeedCounter) = Me.FeedPercentageValue_DM(lCompositeIndex, lCompFeedCounter)
                                        oCurrentComposite.oCompFeedDetails.FeedAmount_DM(lCompFeedCounter) = Me.FeedAmount_DM(lCompositeIndex, lCompFeedCounter)
                                    End If
                                Next

                                ' Now merge the data in oCurrentComposite.oFeedDatatable into oFeedTable
                                ' But first we add the column msField_CompositeIndex..which records which composite this
                                ' feed belongs to (the array index in the array of composites)
                                otempTable = oCurrentComposite.oFeedDatatable
                                ' Adding a column by name alone creates a string column, so
                                ' composite 2 is stored as "2" and later turned back into a number
                                ' with CInt1.
                                otempTable.Columns.Add(msField_CompositeIndex)
                                For Each oFeedRow As DataRow In otempTable.Rows
                                    oFeedRow(msField_CompositeIndex) = lCompositeIndex
                                Next
                                ' The first composite's feed table becomes oFeedTable itself, and
                                ' the tables of later composites are merged into it.
                                If (oFeedTable Is Nothing) Then
                                    oFeedTable = otempTable
                                Else
                                    oFeedTable.Merge(otempTable)
                                End If

                            End If
                        End If
                        ' Stores oCurrentComposite back at its index, so the collection holds the
                        ' version whose edit flag and feed details were set above.
                        mColMasterComposites(lCompositeIndex) = oCurrentComposite
                    Next

                    '***********************************************************************
                    'Change cOMPOOSITE NO Feed and LOADING NO Feed issue.
                    '***********************************************************************
                    ' Now update the ADO table oFeedTable...so that the MillID is correct
                    ' in oFeedTable, so we can use THIS table as the list of feeds when
                    ' we call the GetFeedDetails routine below.
                    If Not (oFeedTable.Columns.Contains("CompMillID")) Then
                        oFeedTable.Columns.Add("CompMillID")
                    End If
                    For Each oFeedRow As DataRow In oFeedTable.Rows
                        ' Each feed row gets the mill ID of the composite that uses it, looked up
                        ' through the stamped composite index.
                        oFeedRow("CompMillID") = Me.CompositeMillID(moGlobalGen.CInt1("" & oFeedRow(msField_CompositeIndex)))
                    Next
                    oFeedTable.AcceptChanges()
                    '***********************************************************************

                    ' Now that we have the full list of feeds used in ALL composites (held in
                    ' oFeedTable in moCompositeData) we need to get the feed detials from
                    ' the feed library for each of these...we get all the feed and Chemical
                    ' details in one hit using the cFeed_Master class, than the
                    ' "AssignChemicalComponents" function of cFeed (NOT cFeed_Master!).

                    '''''''''Get feeds from either feedlib or masterfeedbank based on user access rights 5-July-11 - Start''''''''''''''''''''
                    moFeedsInComposites = New cFeed_Master
                    ' Feed details are first loaded from the master feedbank; the source is
                    ' switched further down when chemical rows are found.
                    moFeedsInComposites.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                    Dim sTempMillID As String = ""
                    Dim oFullFeedData As System.Data.DataTable = Nothing
                    Dim sColumnNames() As String = Nothing
                    ' With or without a mill ID field, the composite index is kept as a column, so a
                    ' feed used in two composites stays as two rows after the distinct step. Example:
                    ' feed A in composites 0 and 1 gives two rows.
                    If mbMillIDFieldIsPresentInLibrary = True Then
                        ' In both layouts the feed name sits at position 0 and the source ID at
                        ' position 2; the IsFeedExits and AddFeed calls below read those positions
                        ' by number.
                        ReDim sColumnNames(4)
                        sColumnNames(0) = msField_CompName
                        sColumnNames(1) = "Source"
                        sColumnNames(2) = msField_SourceID
                        sColumnNames(3) = msField_MillID
                        sColumnNames(4) = msField_CompositeIndex
                    Else
                        ReDim sColumnNames(3)
                        sColumnNames(0) = msField_CompName
                        sColumnNames(1) = msField_MillID
                        sColumnNames(2) = msField_SourceID
                        sColumnNames(3) = msField_CompositeIndex
                    End If
                    ' ToTable with True keeps only distinct rows over these columns, so repeated
                    ' rows of the same feed in one composite collapse to one, while the same feed
                    ' in two composites stays as two rows.
                    oFeedTable = oFeedTable.DefaultView.ToTable(True, sColumnNames)
                    ' A copy is used so that overwriting mill IDs below changes only the rows
                    ' handed to the feed loader, not oFeedTable.
                    oFullFeedData = oFeedTable.Copy()

                    ' The default mill and product type are refreshed before the feed details are
                    ' loaded and before msDefaultProductType is used as a fallback below.
                    GetDefaultMill()
                    GetDefaultProductType()
                    If mbMillIDFieldIsPresentInLibrary = True Then
                    Else
                        For Each oRow As DataRow In oFullFeedData.Rows
                            ' Without a library mill ID field, each feed is requested under the
                            ' mill ID of the composite that owns it.
                            oRow(msField_MillID) = Me.CompositeMillID(moGlobalGen.CInt1("" & oRow(msField_CompositeIndex)))
                        Next
                    End If
                    ' This distinct, mill-adjusted table is the list of feeds that GetFeedDetails
                    ' loads.
                    moFeedsInComposites.FeedsDataToGetFeeds = oFullFeedData

                    ' The following routine then goes off and gets all the feed detials from
                    ' there corresponding feed libraries....
                    moFeedsInComposites.GetFeedDetails()

                    Dim oTempFeeds As cFeed_Master
                    ' oTempFeeds is a second reference to moFeedsInComposites, not a separate
                    ' object, so a setting made through either name applies to both.
                    oTempFeeds = moFeedsInComposites
                    Dim sCompMillID1 As String = ""
                    For Each oCompRow As DataRow In oFeedTable.Rows
                        ' The mill ID of the owning composite, used to overwrite the feed's mill
                        ' below.
                        sCompMillID1 = Me.CompositeMillID(moGlobalGen.CInt1("" & oCompRow(msField_CompositeIndex)))
                        oExisting_CompositeData_Row = Nothing
                        ' Builds one filter from oFeedTable's name, mill and source ID and reuses
                        ' it against moCompositeData, oChemicalDetails, oChemicalDetails2 and
                        ' oDefaultValue, so all four tables must use the FeedName, FeedMill_ID and
                        ' FeedSourceID column names.
                        sSQL = "FeedName =" & moGlobalGen.QuotedString(oCompRow(msField_CompName)) & " AND FeedMill_ID=" & moGlobalGen.QuotedString(oCompRow(msField_MillID)) & " AND FeedSourceID=" & moGlobalGen.QuotedString(oCompRow(msField_SourceID))
                        oExisting_CompositeData = moCompositeData.Select(sSQL)

                        If oExisting_CompositeData.Length > 0 Then
                            ' Feeds whose type is "Composite" are passed over here, so only plain
                            ' feeds receive the settings below.
                            If oExisting_CompositeData(0)("FeedType") <> "Composite" Then

                                ' Reuses a feed already held in oTempFeeds, otherwise adds it; the
                                ' writes that follow go to whatever slot lCompFeedCounter holds
                                ' once these calls return.
                                If oTempFeeds.IsFeedExits(oCompRow(0), oCompRow(msField_MillID), oCompRow(2), lCompFeedCounter) Then
                                Else
                                    If oTempFeeds.AddFeed(lCompFeedCounter, oCompRow(0), oCompRow(2), oCompRow(msField_MillID)) Then
                                    Else
                                    End If
                                End If
                                oTempFeeds.IsFeedEdited(lCompFeedCounter) = True
                                ' The feed's mill ID is replaced with the mill ID of the composite
                                ' that uses it.
                                oTempFeeds.FeedMillID(lCompFeedCounter) = sCompMillID1
                                oTempFeeds.FeedType(lCompFeedCounter) = "" & oExisting_CompositeData(0)("FeedType")
                                'workingprice
                                If moGlobalGen.CSng1("" & oExisting_CompositeData(0)("WorkingPrice")) > 0 Then
                                    oTempFeeds.FeedPrice(lCompFeedCounter) = moGlobalGen.CSng1("" & oExisting_CompositeData(0)("WorkingPrice"))
                                End If

                                cFeedbankSettings.GetDefaultSettings()
                                ' The mapping is inverted: a true LockedFor_Editing setting leaves
                                ' the feed unlocked, and a false one locks it.
                                If cFeedbankSettings.LockedFor_Editing = True Then
                                    oTempFeeds.IsFeedLockedForEditing(lCompFeedCounter) = False
                                Else
                                    oTempFeeds.IsFeedLockedForEditing(lCompFeedCounter) = True
                                End If

                                'for TAG ID and ALTID's Columns
                                If moCompositeData.Columns.Contains("TAG_ID") Then
                                    oTempFeeds.TAG_ID(lCompFeedCounter) = "" & oExisting_CompositeData(0)("TAG_ID")
                                    oTempFeeds.ALT_ID_1(lCompFeedCounter) = "" & oExisting_CompositeData(0)("ALT_ID_1")
                                    oTempFeeds.ALT_ID_2(lCompFeedCounter) = "" & oExisting_CompositeData(0)("ALT_ID_2")
                                    oTempFeeds.ALT_ID_3(lCompFeedCounter) = "" & oExisting_CompositeData(0)("ALT_ID_3")
                                    oTempFeeds.ALT_ID_4(lCompFeedCounter) = "" & oExisting_CompositeData(0)("ALT_ID_4")
                                End If

                                If moCompositeData.Columns.Contains("Product_Type") Then
                                    oTempFeeds.ProductType(lCompFeedCounter) = "" & oExisting_CompositeData(0)("Product_Type")
                                Else
                                    'Get the default Product_Type...if not present.
                                    oTempFeeds.ProductType(lCompFeedCounter) = msDefaultProductType
                                End If

                                'Assign JALNENEX ID and NAME to a newly created composite...also assign...
                                If moCompositeData.Columns.Contains(msJALNENEX_ID) Then
                                    oTempFeeds.AMTSID(lCompFeedCounter) = "" & oExisting_CompositeData(0)(msJALNENEX_ID)
                                    oTempFeeds.JALNENEX_Name(lCompFeedCounter) = "" & oExisting_CompositeData(0)(msJALNENEX_Name)
                                    oTempFeeds.JALNENEX_CreateDate(lCompFeedCounter) = moGlobalGen.cDate1("" & oExisting_CompositeData(0)(msJALNENEX_CreateDate))
                                Else
                                    oTempFeeds.AMTSID(lCompFeedCounter) = "NONE"
                                    oTempFeeds.JALNENEX_Name(lCompFeedCounter) = "NONE"
                                    oTempFeeds.JALNENEX_CreateDate(lCompFeedCounter) = Date.Parse("1/1/1900")
                                End If

                                '''''COMPOSITE_AS_FEED'''''''
                                oExisting_CompositeData = oChemicalDetails.Select(sSQL)
                                If oExisting_CompositeData.Length > 0 Then
                                    'ChemicalDetails Columns are same as FeedDetails columns so we are using Feed_Master class object to assign Chemical Component.
                                    '''''''''Get feeds from either feedlib or masterfeedbank based on user access rights 5-July-11 - Start''''''''''''''''''''
                                    moFeedsInComposites.SourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary
                                    ' oChemicalDetails2 is optional; when it is Nothing or has no
                                    ' match, AssignChemicalComponents receives Nothing for the
                                    ' second row.
                                    If Not (oChemicalDetails2 Is Nothing) Then
                                        oExisting_CompositeData_FromCompositeTable = oChemicalDetails2.Select(sSQL)
                                        If oExisting_CompositeData_FromCompositeTable.Length > 0 Then
                                            oExisting_CompositeData_Row = oExisting_CompositeData_FromCompositeTable(0)
                                        End If
                                    End If
                                    oTempFeeds.AssignChemicalComponents(oExisting_CompositeData(0), oExisting_CompositeData_Row, lCompFeedCounter)
                                    ' Requires a matching row in oDefaultValue whenever
                                    ' oChemicalDetails matched; with none, indexing (0) throws and
                                    ' the whole load ends in the Catch.
                                    oExisting_CompositeData = oDefaultValue.Select(sSQL)
                                    oTempFeeds.AssignChemicalComponents_Optimizers(oExisting_CompositeData(0), lCompFeedCounter)
                                    ' The lipid conversion below runs only when mnFBVersion is
                                    ' below 16.
                                    If mnFBVersion < 16 Then
                                        ' A zero in TFA_EE, DHA or EE gives a DHA of 0 and avoids
                                        ' dividing by zero. Otherwise DHA is divided by (TFA_EE /
                                        ' 100 × EE) and multiplied by 100; for example DHA 2,
                                        ' TFA_EE 50 and EE 8 give 2 / 4 × 100 = 50.
                                        If ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_TFA_EE = 0) Or (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DHA = 0) Or (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EE = 0)) Then
                                            oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DHA = 0
                                        Else
                                            oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DHA = ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DHA / ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_TFA_EE / 100) * oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EE)) * 100)
                                        End If

                                        ' EPA is converted the same way: with EPA 1, TFA_EE 50 and
                                        ' EE 8, the result is 1 / 4 × 100 = 25, and a zero in any
                                        ' of the three gives 0.
                                        If ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_TFA_EE = 0) Or (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EPA = 0) Or (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EE = 0)) Then
                                            oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EPA = 0
                                        Else
                                            oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EPA = ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EPA / ((oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_TFA_EE / 100) * oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EE) * 100))
                                        End If

                                        ' The C18_4, DHA, EPA and DPA IDs all take the value of
                                        ' IDFA_OtherLipid_ID.
                                        oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_C18_4_ID = oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_OtherLipid_ID
                                        oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_DHA_ID = oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_OtherLipid_ID
                                        oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_EPA_ID = oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_OtherLipid_ID
                                        oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_DPA_ID = oTempFeeds.FeedChemicalComponent(lCompFeedCounter).IDFA_OtherLipid_ID
                                        ' Other lipid is what remains of 100 after the listed
                                        ' fatty acids, using the DHA and EPA values just
                                        ' converted; for example, a sum of 90 leaves 10.
                                        oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_Other_Lipid = _
                                                    100 - (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C12_0 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C14_0 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C16_0 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C16_1 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_0 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_1_Trans _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_1_Cis _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_2 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_3 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_C18_4 _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DHA _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_EPA _
                                                        + oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_DPA)
                                        ' A sum above 100, such as 104, would give -4, so negative
                                        ' results are clamped to 0.
                                        If (oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_Other_Lipid < 0) Then
                                            oTempFeeds.FeedChemicalComponent(lCompFeedCounter).FAT_Other_Lipid = 0
                                        End If
                                    End If
                                End If
                                '''''COMPOSITE_AS_FEED'''''''
                            End If
                        End If
                    Next

                    ' Saving is the only path that can make the result True; SaveFeedAsComposite
                    ' is cleared first, so the feeds are saved as plain feeds.
                    If mbSaveFeedsToMasterFeedbank = True Then
                        oTempFeeds.SaveFeedAsComposite = False
                        bResult = oTempFeeds.SaveFeedDetails()
                    End If

                    ' Clears only the local reference; moFeedsInComposites still holds the loaded
                    ' and adjusted feeds for the rest of the class.
                    oTempFeeds = Nothing
                Else
                    ' No composites currently loaded....
                End If
            Else
                ' No composites currently loaded...
            End If
        Catch ex As Exception
            ' Any failure, including a missing column or an empty Select result read at (0), ends
            ' here with a language-string error message and a False result.
            msErrorMessage = GetLangString(68)
            bResult = False
            moException.HandleException(ex)
        Finally
            ' These assignments release the method's references; setting the ByVal parameters to
            ' Nothing does not affect the callers' tables.
            oChemicalDetails = Nothing
            oChemicalDetails2 = Nothing
            oCompositesInLibrary = Nothing
            oCompositeAsFeed = Nothing
            oExisting_CompositeData_Row = Nothing
            oExisting_CompositeData_FromCompositeTable = Nothing
            oDefaultValue = Nothing
            otempTable = Nothing
            oCompositesData = Nothing
            oComposite = Nothing
            oFeedTable = Nothing
            oExisting_CompositeData = Nothing
            oCurrentComposite = Nothing

            ' Assigned in Finally so the same value is returned whether the Try completed or the
            ' Catch ran.
            AssignDataToStructureFromLiabrary = bResult
        End Try
    End Function

End Class
