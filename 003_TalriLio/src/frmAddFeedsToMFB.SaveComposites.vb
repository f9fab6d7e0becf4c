' Copies composite feeds from a chosen feed library into the master feedbank, and calls itself for
' composites nested inside a composite. A reader object (oComposites) is given the first table and
' the library path shown on the form; rows flagged T or X are logged, and their export-table row
' indexes go on a skip list. A second cComposite_Master (oNewComposite) is loaded from the second
' table and gets a field-by-field copy of each library composite that the second table asks for.
' The shared state is moDT_CompositeToExport, whose IsCompSaved column is set to Y after each copy
' so that nested and repeated calls skip what is already done. The return value is the result of
' the last save step reached, or False if none ran or an exception was handled.
Option Strict Off
Option Explicit On

Imports LanriVex

Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Save all the composite feeds.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveComposites(ByVal oCompositeDataToGet As DataTable, ByVal oCompositeToImportFBM As DataTable, Optional ByVal bInsideComp As Boolean = False) As Boolean
        ' Read after GetCompositesFromFeedLibrary, where it gates the logging loop. It is also set
        ' True when an import row finds no matching library composite, and if it is True at the
        ' end the View Log button is enabled.
        Dim bIsCompExits As Boolean
        Dim oComposites As LanriVex.cComposite_Master = Nothing
        Dim oNewComposite As LanriVex.cComposite_Master = Nothing
        Dim nComp As Integer = 0
        Dim nFeedIndex As Integer = 0
        Dim sFilterExpression As String
        Dim oFindRows() As DataRow = Nothing
        Dim bDupCompExits As Boolean = False
        Dim bSaveComposite As Boolean = True
        ' Holds a mill ID, despite the prefix. It comes from the matching export row, or from the
        ' import row when no export row matches, and inside the feed loop it is replaced by the
        ' new composite's own mill ID.
        Dim nComID As String = ""
        Dim bIsDupComp As Boolean = False
        ' Counts the row indexes on the skip list, and is also the position of the list's closing
        ' -1 slot.
        Dim nNewCompositeIdx As Integer = 0
        ' After a scan of the skip list, True means the export row's RowIndex was not found there.
        Dim bIsRowIndexExits As Boolean = True
        Dim sAMTSID As String = ""
        Dim sJALNENEXName As String = ""
        Dim dJALNENEXCreatedDate As Date
        Dim nCompIdxToSave As Integer
        Dim nFeedIdx As Integer
        Dim nMasterFeedIdx As Integer = 0
        Dim nCompositeIdx As Integer = 0
        Dim nCompositeIdxToSave As Integer = 0
        Dim bIsCompExistsToSave As Boolean = False
        Dim nDupCompIdx As Integer = 0
        ' True when the import row's name and source ID match a composite that oComposites read
        ' from the library; only then is a copy built and saved.
        Dim bIsDuplicateExitComp As Boolean = False
        Dim nStartIndex As Integer
        ' Skip list of export-table RowIndex values. It stays Nothing until a T or X row is met,
        ' and it is local, so each nested call starts with an empty list.
        Dim nSavedRowIndex() As Integer

        Try
            If Not oCompositeDataToGet Is Nothing Then
                If oCompositeDataToGet.Rows.Count > 0 Then

                    ' The nested-call gate: before doing any work, a recursive call checks whether
                    ' its one composite is already saved.
                    If bInsideComp = True Then
                        If Not moDT_CompositeToImport Is Nothing Then
                            ' Only the first row is read, so a nested call needs at least one row
                            ' in oCompositeToImportFBM; the recursive call below passes exactly
                            ' one.
                            sFilterExpression = " Name=" & moGlobalGen.QuotedString(oCompositeToImportFBM.Rows(0).Item("Name"), False) & " AND Source=" & moGlobalGen.QuotedString(oCompositeToImportFBM.Rows(0).Item("Source"), False) _
                            & " AND SourceID = " & moGlobalGen.QuotedString(oCompositeToImportFBM.Rows(0).Item(msCol_SourceID), False) _
                            & " AND Mill_ID=" & moGlobalGen.QuotedString(oCompositeToImportFBM.Rows(0).Item("Mill_ID"), False)
                            oFindRows = moDT_CompositeToExport.Select(sFilterExpression)
                            If Not oFindRows Is Nothing Then
                                ' No export row for this composite yet, so it is saved.
                                If oFindRows.Length = 0 Then
                                    bSaveComposite = True
                                Else
                                    ' Saved only while the flag is N; any other value, such as Y,
                                    ' skips the whole call, which then returns False.
                                    If oFindRows(0).Item("IsCompSaved") = "N" Then
                                        bSaveComposite = True
                                    Else
                                        bSaveComposite = False
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' A top-level call always goes on to save.
                        bSaveComposite = True
                    End If

                    If bSaveComposite Then
                        oComposites = New LanriVex.cComposite_Master
                        ' Status messages raised by the reader are shown through DisplayStatus
                        ' while the library is read.
                        AddHandler oComposites.ShowMessage, AddressOf DisplayStatus
                        oComposites.SaveFeedsToMasterFeedbank = False
                        oComposites.JALNENEXLibraryPath = Me.lblSelectFeeLibrary.Text
                        oComposites.CompositeDataToGetComposites = oCompositeDataToGet
                        oComposites.IncludeCompositeWithinComposites = True
                        ' The flag is read right after this call, so the loop that logs and lists
                        ' wrong composites runs only when it is True here.
                        oComposites.GetCompositesFromFeedLibrary(bIsCompExits)

                        'import all composites that are not in MFB in MFB.
                        If bIsCompExits Then
                            For Each drCompositeToGetAddToFBM As DataRow In oCompositeDataToGet.Rows
                                'check If duplicate Composite found in Composite library,
                                'don't import the composites in MFB and mark database row to skip the composite while saving it into MFb.
                                If drCompositeToGetAddToFBM.Item("WrongComposite") = "T" Or drCompositeToGetAddToFBM.Item("WrongComposite") = "X" Then
                                    ' Mill_ID is left out, so every export row with the same name,
                                    ' source and source ID goes on the skip list, whatever its
                                    ' mill.
                                    sFilterExpression = " Name=" & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item("Name"), False) & " AND Source=" & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item("Source"), False) _
                                         & " AND SourceID = " & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item(msCol_SourceID), False)
                                    oFindRows = moDT_CompositeToExport.Select(sFilterExpression)
                                    If oFindRows.Length > 0 Then
                                        For nCompositeIdx = 0 To oFindRows.Length - 1
                                            bIsCompExistsToSave = False

                                            ' Scans the list so that one export row matched by
                                            ' several flagged rows is listed only once.
                                            If Not nSavedRowIndex Is Nothing Then
                                                For nCompositeIdxToSave = 0 To nSavedRowIndex.Length - 1
                                                    If nSavedRowIndex(nCompositeIdxToSave) = oFindRows(nCompositeIdx).Item("RowIndex") Then
                                                        bIsCompExistsToSave = True
                                                    End If
                                                Next
                                            End If

                                            If bIsCompExistsToSave = False Then
                                                ' Grows the array by one and keeps -1 in the last
                                                ' slot. The first add gives [r1, -1] with the index
                                                ' at 1; the second gives [r1, r2, -1] with the index
                                                ' at 2.
                                                ReDim Preserve nSavedRowIndex(nNewCompositeIdx + 1)
                                                nSavedRowIndex(nNewCompositeIdx) = oFindRows(nCompositeIdx).Item("RowIndex")
                                                nNewCompositeIdx = nNewCompositeIdx + 1
                                                nSavedRowIndex(nNewCompositeIdx) = -1
                                            End If

                                        Next
                                    End If
                                    If drCompositeToGetAddToFBM.Item("WrongComposite") = "T" Then
                                        WriteNotFoundCompositesToLog(drCompositeToGetAddToFBM.Item("Name"), drCompositeToGetAddToFBM.Item(msCol_SourceID))
                                    ElseIf drCompositeToGetAddToFBM.Item("WrongComposite") = "X" Then
                                        WriteDupliacteCompositesToLog(drCompositeToGetAddToFBM.Item("Name"), drCompositeToGetAddToFBM.Item(msCol_SourceID))
                                    End If
                                End If
                            Next
                        End If

                        'Create new copy of Composites to import in MFB.
                        oNewComposite = New LanriVex.cComposite_Master
                        ' This second object receives the copies. It is loaded from the import
                        ' table before any composite is added to it.
                        AddHandler oNewComposite.ShowMessage, AddressOf DisplayStatus
                        oNewComposite.CompositeDataToGetComposites = oCompositeToImportFBM
                        oNewComposite.GetComposites(False)
                        With oComposites
                            ' nComp is still 0 here, so the status line names the first composite
                            ' the reader holds, once, before the loop.
                            lblStatus.Text = GetLangString(546) & " " & .CompositeName(nComp) '"Importing Composite No " & nComp

                            ' Each import row is either skipped or copied from its library
                            ' composite and saved.
                            For Each drCompositeToGetAddToFBM As DataRow In oCompositeToImportFBM.Rows

                                ' Saved rows match too, so a composite already saved by an
                                ' earlier or nested call is found marked Y and skipped below.
                                sFilterExpression = " Name=" & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item("Name"), False) & " AND Source=" & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item("Source"), False) _
                                & " AND SourceID = " & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item(msCol_SourceID), False) _
                                & " AND Mill_ID=" & moGlobalGen.QuotedString("" & drCompositeToGetAddToFBM.Item("Mill_ID"), False)
                                oFindRows = moDT_CompositeToExport.Select(sFilterExpression)

                                'Repeated composite from imported listview were giving duplicate entry to masterdatabase.
                                'Error caused as the code was counting the repeated composites against same row index of imported listview.

                                If oFindRows.Length > 0 Then
                                    ' Already saved by an earlier or nested call, so it is not
                                    ' saved again.
                                    If oFindRows(0).Item("IsCompSaved") = "Y" Then
                                        bIsDupComp = False
                                    Else
                                        If Not nSavedRowIndex Is Nothing Then
                                            If nSavedRowIndex.Length > 0 Then
                                                ' The loop is inclusive up to nNewCompositeIdx, so
                                                ' it also compares against the closing -1 slot. A
                                                ' match means the row was flagged T or X and must
                                                ' not be saved.
                                                For nStartIndex = 0 To nNewCompositeIdx
                                                    If oFindRows(0).Item("RowIndex") = nSavedRowIndex(nStartIndex) Then
                                                        bIsDupComp = False
                                                        bIsRowIndexExits = False
                                                        Exit For
                                                    End If
                                                    bIsRowIndexExits = True
                                                Next

                                                ' The index is not on the skip list, so the row is
                                                ' saved under the export row's mill ID.
                                                If bIsRowIndexExits = True Then
                                                    bIsDupComp = True
                                                    nComID = oFindRows(0).Item("Mill_ID")
                                                End If

                                            Else
                                                bIsDupComp = True
                                                nComID = oFindRows(0).Item("Mill_ID")
                                            End If
                                        Else
                                            ' No row was flagged, so nothing is skipped.
                                            bIsDupComp = True
                                            nComID = oFindRows(0).Item("Mill_ID")
                                        End If
                                    End If
                                Else
                                    ' No export row matches, so the mill ID comes from the
                                    ' import row itself and the row is still saved.
                                    nComID = "" & drCompositeToGetAddToFBM.Item("Mill_ID")
                                    bIsDupComp = True
                                End If

                                ' bIsDupComp True means this import row is to be copied and saved.
                                ' It is False when its export row is already saved or its row index
                                ' is on the skip list.
                                If bIsDupComp = True Then
                                    'change to deal with the possibility of the same function being called multiple times and calling for the addition of the same duplicate composite
                                    bIsDuplicateExitComp = False
                                    ' Library composites are matched on name and source ID only,
                                    ' and the first match wins; the mill ID of the copy comes from
                                    ' nComID instead.
                                    For nComp = 0 To .NoOfCompositesInMasterFeedbank - 1
                                        If .CompositeName(nComp) = drCompositeToGetAddToFBM.Item("Name") And .CompositeSourceID(nComp) = drCompositeToGetAddToFBM.Item(msCol_SourceID) Then
                                            nDupCompIdx = nComp
                                            bIsDuplicateExitComp = True
                                            Exit For
                                        End If
                                    Next
                                    If bIsDuplicateExitComp = True Then
                                        nComp = nDupCompIdx
                                        ' The copy takes the library name and source ID, but the
                                        ' mill ID chosen above. It is then stamped with the
                                        ' current user and marked as edited so that it is written.
                                        oNewComposite.AddComposite(nCompIdxToSave, .CompositeName(nComp), nComID, .CompositeSourceID(nComp))
                                        oNewComposite.CompositePrice(nCompIdxToSave) = .CompositePrice(nComp)
                                        oNewComposite.CompositeLastEditedBy(nCompIdxToSave) = cInit.CurrentLoggedInUser
                                        oNewComposite.IsCompositeEdited(nCompIdxToSave) = True
                                        ' Copied inverted: the master and a library feedbank keep this
                                        ' flag in opposite senses (cFeed_Master reads the Unlockable
                                        ' column into it as it is, cComposite_UserFeedbank writes its
                                        ' inverse), and cFeed_UserFeedbank inverts the copy the other way.
                                        oNewComposite.IsCompositeLocked(nCompIdxToSave) = Not .IsCompositeLocked(nComp)
                                        oNewComposite.IsWorkingPriceSet(nCompIdxToSave) = .IsWorkingPriceSet(nComp)

                                        oNewComposite.CompositeNotes(nCompIdxToSave) = .CompositeNotes(nComp)
                                        oNewComposite.CompositeSource(nCompIdxToSave) = .CompositeSource(nComp)
                                        ' The feedbank version decides which fields are copied.
                                        ' Below 12 the lab fields are blanked and the submission
                                        ' date is not set; below 13 the tag and alt IDs are
                                        ' blanked.
                                        If mnFeedbankVersion >= 12 Then
                                            oNewComposite.CompositeLab(nCompIdxToSave) = .CompositeLab(nComp)
                                            oNewComposite.CompositeLabSampleID(nCompIdxToSave) = .CompositeLabSampleID(nComp)
                                            oNewComposite.CompositeSubmissionDate(nCompIdxToSave) = .CompositeSubmissionDate(nComp)
                                        Else
                                            oNewComposite.CompositeLab(nCompIdxToSave) = ""
                                            oNewComposite.CompositeLabSampleID(nCompIdxToSave) = ""
                                        End If

                                        If mnFeedbankVersion >= 13 Then
                                            oNewComposite.CompositeTAG_ID(nCompIdxToSave) = .CompositeTAG_ID(nComp)
                                            oNewComposite.CompositeALT_ID_1(nCompIdxToSave) = .CompositeALT_ID_1(nComp)
                                            oNewComposite.CompositeALT_ID_2(nCompIdxToSave) = .CompositeALT_ID_2(nComp)
                                            oNewComposite.CompositeALT_ID_3(nCompIdxToSave) = .CompositeALT_ID_3(nComp)
                                            oNewComposite.CompositeALT_ID_4(nCompIdxToSave) = .CompositeALT_ID_4(nComp)
                                            ' A nested composite takes its product type from the
                                            ' row built by its parent call, not from the library
                                            ' composite.
                                            If bInsideComp = False Then
                                                oNewComposite.CompositeProductType(nCompIdxToSave) = .CompositeProductType(nComp)
                                            Else
                                                oNewComposite.CompositeProductType(nCompIdxToSave) = oCompositeToImportFBM.Rows(0).Item(msProduct_Type)
                                            End If
                                            oNewComposite.CompositeDisplayNutrientSpecs(nCompIdxToSave) = cFeedbankSettings.DisplayNutrientSpec
                                        Else
                                            oNewComposite.CompositeTAG_ID(nCompIdxToSave) = ""
                                            oNewComposite.CompositeALT_ID_1(nCompIdxToSave) = ""
                                            oNewComposite.CompositeALT_ID_2(nCompIdxToSave) = ""
                                            oNewComposite.CompositeALT_ID_3(nCompIdxToSave) = ""
                                            oNewComposite.CompositeALT_ID_4(nCompIdxToSave) = ""
                                        End If

                                        oNewComposite.CompositeJALNENEXSourceID(nCompIdxToSave) = .CompositeJALNENEXSourceID(nComp)
                                        oNewComposite.CompositeJALNENEXName(nCompIdxToSave) = .CompositeJALNENEXName(nComp)
                                        ' Both branches apply the same rule: below version 13 the
                                        ' created date is set to 1 Jan 1900, and otherwise it is
                                        ' copied.
                                        If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                                            If mnFeedbankVersion < 13 Then
                                                oNewComposite.CompositeJALNENEXCreatedDate(nCompIdxToSave) = Date.Parse("1/1/1900")
                                            Else
                                                oNewComposite.CompositeJALNENEXCreatedDate(nCompIdxToSave) = .CompositeJALNENEXCreatedDate(nComp)
                                            End If
                                        Else
                                            'checking the version before saving Composite_JALNENEX_CreatedDate
                                            If mnFeedbankVersion < 13 Then
                                                oNewComposite.CompositeJALNENEXCreatedDate(nCompIdxToSave) = Date.Parse("1/1/1900")
                                            Else
                                                oNewComposite.CompositeJALNENEXCreatedDate(nCompIdxToSave) = .CompositeJALNENEXCreatedDate(nComp)
                                            End If
                                        End If

                                        ' Each feed of the library composite is added to the copy,
                                        ' with its JALNENEX values, under the new composite's mill
                                        ' ID.
                                        For nFeedIdx = 0 To .NoOfFeedsInComposites(nComp) - 1
                                            'convert Amt_name and create date of mix-in-mix feed from library if mix-in-mix feed exists in mfb.
                                            nComID = oNewComposite.CompositeMillID(nCompIdxToSave)

                                            ' nComID now holds the copy's mill ID, so both the
                                            ' master lookup and the added feed use it rather than
                                            ' the feed's library mill ID. Values already in the
                                            ' master take priority over the library's.
                                            If moFeedFromMaster.IsFeedExits(.FeedDetails(nComp).FeedName(nFeedIdx), nComID, .FeedDetails(nComp).FeedSourceID(nFeedIdx), nMasterFeedIdx) Then
                                                If nMasterFeedIdx > -1 Then
                                                    sAMTSID = moFeedFromMaster.AMTSID(nMasterFeedIdx)
                                                    sJALNENEXName = moFeedFromMaster.JALNENEX_Name(nMasterFeedIdx)
                                                    dJALNENEXCreatedDate = moFeedFromMaster.JALNENEX_CreateDate(nMasterFeedIdx)
                                                End If
                                            Else
                                                ' Not in the master, so the library feed's own
                                                ' values are used, with the same version-13 date
                                                ' rule as the composite.
                                                sAMTSID = .FeedDetails(nComp).AMTSID(nFeedIdx)
                                                sJALNENEXName = .FeedDetails(nComp).JALNENEX_Name(nFeedIdx)
                                                If mnFeedbankVersion < 13 Then
                                                    dJALNENEXCreatedDate = Date.Parse("1/1/1900")
                                                Else
                                                    dJALNENEXCreatedDate = .FeedDetails(nComp).JALNENEX_CreateDate(nFeedIdx)
                                                End If
                                            End If

                                            oNewComposite.AddFeedInComposite(nCompIdxToSave, nFeedIndex, .FeedDetails(nComp).FeedName(nFeedIdx), nComID, .FeedDetails(nComp).FeedSourceID(nFeedIdx))

                                            oNewComposite.FeedPercentageValue_DM(nCompIdxToSave, nFeedIndex) = .FeedPercentageValue_DM(nComp, nFeedIdx)
                                            oNewComposite.FeedDetails(nCompIdxToSave).IsFeedAsComposite(nFeedIndex) = .FeedDetails(nComp).IsFeedAsComposite(nFeedIdx)
                                            oNewComposite.FeedDetails(nCompIdxToSave).FeedLab(nFeedIndex) = .FeedDetails(nComp).FeedLab(nFeedIdx)
                                            oNewComposite.FeedDetails(nCompIdxToSave).FeedLabSampleID(nFeedIndex) = .FeedDetails(nComp).FeedLabSampleID(nFeedIdx)
                                            oNewComposite.FeedDetails(nCompIdxToSave).SampleSubmissionDate(nFeedIndex) = .FeedDetails(nComp).SampleSubmissionDate(nFeedIdx)
                                            ' Tag, alt IDs and product type are copied from
                                            ' version 13 on; density, display formula and the IWP
                                            ' flag from version 16 on.
                                            If mnFeedbankVersion >= 13 Then
                                                oNewComposite.FeedDetails(nCompIdxToSave).TAG_ID(nFeedIndex) = .FeedDetails(nComp).TAG_ID(nFeedIdx)
                                                oNewComposite.FeedDetails(nCompIdxToSave).ALT_ID_1(nFeedIndex) = .FeedDetails(nComp).ALT_ID_1(nFeedIdx)
                                                oNewComposite.FeedDetails(nCompIdxToSave).ALT_ID_2(nFeedIndex) = .FeedDetails(nComp).ALT_ID_2(nFeedIdx)
                                                oNewComposite.FeedDetails(nCompIdxToSave).ALT_ID_3(nFeedIndex) = .FeedDetails(nComp).ALT_ID_3(nFeedIdx)
                                                oNewComposite.FeedDetails(nCompIdxToSave).ALT_ID_4(nFeedIndex) = .FeedDetails(nComp).ALT_ID_4(nFeedIdx)
                                                oNewComposite.FeedDetails(nCompIdxToSave).ProductType(nFeedIndex) = .FeedDetails(nComp).ProductType(nFeedIdx)
                                                If mnFeedbankVersion >= 16 Then
                                                    oNewComposite.FeedDetails(nCompIdxToSave).Density(nFeedIndex) = .FeedDetails(nComp).Density(nFeedIdx)
                                                    oNewComposite.FeedDetails(nCompIdxToSave).Display_Formula(nFeedIndex) = .FeedDetails(nComp).Display_Formula(nFeedIdx)
                                                    oNewComposite.FeedDetails(nCompIdxToSave).IWPCompositeFeed(nFeedIndex) = .FeedDetails(nComp).IWPCompositeFeed(nFeedIdx)
                                                End If
                                            End If
                                            'copy JALNENEX Values if mix-in-Mix feed exists.
                                            oNewComposite.FeedDetails(nCompIdxToSave).AMTSID(nFeedIndex) = sAMTSID
                                            oNewComposite.FeedDetails(nCompIdxToSave).JALNENEX_Name(nFeedIndex) = sJALNENEXName
                                            oNewComposite.FeedDetails(nCompIdxToSave).JALNENEX_CreateDate(nFeedIndex) = dJALNENEXCreatedDate

                                            ' The feed is itself a composite. It is saved through
                                            ' a recursive call before the parent composite is
                                            ' saved below, so nested composites are written before
                                            ' the composite that contains them.
                                            If .FeedDetails(nComp).IsFeedAsComposite(nFeedIdx) Then
                                                'save the Composite feed if Mix-in-mix formula found.
                                                Dim dtMixInMix As DataTable
                                                Dim dtMixInMixMFBTableStruct As DataTable
                                                ' The clone keeps the first table's columns, and
                                                ' values are written by position: 0 is the name, 1
                                                ' the mill ID, 2 the source ID. The nested call
                                                ' reads these columns by name, so the table's
                                                ' columns must be in that order.
                                                dtMixInMix = oCompositeDataToGet.Clone()
                                                Dim drMixInMIx As DataRow = dtMixInMix.NewRow()
                                                drMixInMIx.Item(0) = .FeedDetails(nComp).FeedName(nFeedIdx)
                                                drMixInMIx.Item(2) = .FeedDetails(nComp).FeedSourceID(nFeedIdx)
                                                drMixInMIx.Item(1) = .FeedDetails(nComp).FeedMillID(nFeedIdx)
                                                ' Both branches set Source the same way, whatever
                                                ' the column count.
                                                If dtMixInMix.Columns.Count > 4 Then
                                                    drMixInMIx.Item("Source") = .FeedDetails(nComp).FeedSource(nFeedIdx)
                                                Else
                                                    drMixInMIx.Item("Source") = .FeedDetails(nComp).FeedSource(nFeedIdx)
                                                End If
                                                ' The twelve detail columns are added only when the
                                                ' clone lacks the lab column; in that case this row
                                                ' is also filled with the feed's lab, ID, JALNENEX
                                                ' and product-type values.
                                                If Not dtMixInMix.Columns.Contains(msLab) Then
                                                    dtMixInMix.Columns.Add(msLab)
                                                    dtMixInMix.Columns.Add(msLabSampleID)
                                                    dtMixInMix.Columns.Add(msSampleSubmissionDate)
                                                    dtMixInMix.Columns.Add(msTAGID)
                                                    dtMixInMix.Columns.Add(msALT_ID_1)
                                                    dtMixInMix.Columns.Add(msALT_ID_2)
                                                    dtMixInMix.Columns.Add(msALT_ID_3)
                                                    dtMixInMix.Columns.Add(msALT_ID_4)
                                                    dtMixInMix.Columns.Add(msJALNENEX_ID)
                                                    dtMixInMix.Columns.Add(msJALNENEX_Name)
                                                    dtMixInMix.Columns.Add(msJALNENEX_CreateDate)
                                                    dtMixInMix.Columns.Add(msProduct_Type)
                                                    drMixInMIx.Item(msLab) = .FeedDetails(nComp).FeedLab(nFeedIdx)
                                                    drMixInMIx.Item(msLabSampleID) = .FeedDetails(nComp).FeedLabSampleID(nFeedIdx)
                                                    drMixInMIx.Item(msSampleSubmissionDate) = .FeedDetails(nComp).SampleSubmissionDate(nFeedIdx)
                                                    drMixInMIx.Item(msTAGID) = .FeedDetails(nComp).TAG_ID(nFeedIdx)
                                                    drMixInMIx.Item(msALT_ID_1) = .FeedDetails(nComp).ALT_ID_1(nFeedIdx)
                                                    drMixInMIx.Item(msALT_ID_2) = .FeedDetails(nComp).ALT_ID_2(nFeedIdx)
                                                    drMixInMIx.Item(msALT_ID_3) = .FeedDetails(nComp).ALT_ID_3(nFeedIdx)
                                                    drMixInMIx.Item(msALT_ID_4) = .FeedDetails(nComp).ALT_ID_4(nFeedIdx)
                                                    drMixInMIx.Item(msJALNENEX_ID) = .FeedDetails(nComp).AMTSID(nFeedIdx)
                                                    drMixInMIx.Item(msJALNENEX_Name) = .FeedDetails(nComp).JALNENEX_Name(nFeedIdx)
                                                    drMixInMIx.Item(msJALNENEX_CreateDate) = .FeedDetails(nComp).JALNENEX_CreateDate(nFeedIdx)
                                                    drMixInMIx.Item(msProduct_Type) = .FeedDetails(nComp).ProductType(nFeedIdx)

                                                End If
                                                dtMixInMix.Rows.Add(drMixInMIx)

                                                'For Dumping MixInMix data to buffer table
                                                dtMixInMixMFBTableStruct = dtMixInMix.Clone()
                                                ' The clone is taken after the columns were added,
                                                ' so the lab-column test below always holds and
                                                ' every detail field is filled.
                                                Dim drMixInMixMFBTable As DataRow = dtMixInMixMFBTableStruct.NewRow
                                                drMixInMixMFBTable.Item(0) = .FeedDetails(nComp).FeedName(nFeedIdx)
                                                drMixInMixMFBTable.Item(2) = .FeedDetails(nComp).FeedSourceID(nFeedIdx)
                                                ' Unlike the row above, column 1 holds the parent
                                                ' copy's mill ID. The nested gate check and the
                                                ' nested save both use that mill ID.
                                                drMixInMixMFBTable.Item(1) = nComID
                                                If dtMixInMix.Columns.Count > 4 Then
                                                    drMixInMixMFBTable.Item("Source") = .FeedDetails(nComp).FeedSource(nFeedIdx)
                                                Else
                                                    drMixInMixMFBTable.Item("Source") = .FeedDetails(nComp).FeedSource(nFeedIdx)
                                                End If
                                                If dtMixInMixMFBTableStruct.Columns.Contains(msLab) Then
                                                    drMixInMixMFBTable.Item(msLab) = .FeedDetails(nComp).FeedLab(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msLabSampleID) = .FeedDetails(nComp).FeedLabSampleID(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msSampleSubmissionDate) = .FeedDetails(nComp).SampleSubmissionDate(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msTAGID) = .FeedDetails(nComp).TAG_ID(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msALT_ID_1) = .FeedDetails(nComp).ALT_ID_1(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msALT_ID_2) = .FeedDetails(nComp).ALT_ID_2(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msALT_ID_3) = .FeedDetails(nComp).ALT_ID_3(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msALT_ID_4) = .FeedDetails(nComp).ALT_ID_4(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msJALNENEX_ID) = .FeedDetails(nComp).AMTSID(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msJALNENEX_Name) = .FeedDetails(nComp).JALNENEX_Name(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msJALNENEX_CreateDate) = .FeedDetails(nComp).JALNENEX_CreateDate(nFeedIdx)
                                                    drMixInMixMFBTable.Item(msProduct_Type) = .FeedDetails(nComp).ProductType(nFeedIdx)
                                                End If
                                                dtMixInMixMFBTableStruct.Rows.Add(drMixInMixMFBTable)
                                                ' Set here and copied into ImportMixInMix before the
                                                ' save. No line shown here sets it back, so later
                                                ' composites in the same run also see it as True.
                                                mbMixInMix = True
                                                ' The result is ignored. The nested call has its own
                                                ' skip list but shares the export table, so it marks
                                                ' its composite Y and later calls skip it.
                                                SaveComposites(dtMixInMix, dtMixInMixMFBTableStruct, True)

                                            End If

                                        Next
                                        ' The library feeds are passed in with the copy's slot
                                        ' before its totals and source are set and the copy is
                                        ' saved.
                                        bDupCompExits = SaveFeedsInComposite(oComposites.FeedsInCompositeFromLibrary, nCompIdxToSave, oNewComposite)
                                        oNewComposite.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight 'per composite is done on screen and is saved without saving the right pane
                                        oNewComposite.ImportMixInMix = mbMixInMix
                                        oNewComposite.SourceOFComposite = LanriVex.mGlobal.SourceForFeed.FromFeedLibrary
                                        oNewComposite.JALNENEXLibraryPath = Me.lblSelectFeeLibrary.Text
                                        ' Only a successful composite save goes on to update the
                                        ' master feed list.
                                        bDupCompExits = oNewComposite.SaveComposites
                                        If bDupCompExits Then
                                            ' If the composite also appears as a feed in the
                                            ' master list, its edited flag is cleared before the
                                            ' feed details are saved.
                                            If moFeedFromMaster.IsFeedExits(oNewComposite.CompositeName(nCompIdxToSave), oNewComposite.CompositeMillID(nCompIdxToSave), oNewComposite.CompositeSourceID(nCompIdxToSave), nMasterFeedIdx) Then
                                                moFeedFromMaster.IsFeedEdited(nMasterFeedIdx) = False
                                            End If
                                            ' From here, the function's result reflects the
                                            ' feed-details save.
                                            bDupCompExits = moFeedFromMaster.SaveFeedDetails
                                        End If
                                    End If
                                    ' No library composite matched this import row, so the flag is
                                    ' raised and the View Log button is enabled at the end.
                                    If bIsDuplicateExitComp = False Then
                                        bIsCompExits = True
                                    Else
                                        ' The row is marked saved whether or not the save above
                                        ' succeeded. The filter omits Source, and only the first
                                        ' matching export row is marked.
                                        sFilterExpression = " Name=" & moGlobalGen.QuotedString(oNewComposite.CompositeName(nCompIdxToSave), False) _
                                            & " AND SourceID = " & moGlobalGen.QuotedString(oNewComposite.CompositeSourceID(nCompIdxToSave), False) _
                                            & " AND Mill_ID=" & moGlobalGen.QuotedString(oNewComposite.CompositeMillID(nCompIdxToSave), False)
                                        oFindRows = moDT_CompositeToExport.Select(sFilterExpression)
                                        If Not oFindRows Is Nothing Then
                                            If oFindRows.Length > 0 Then
                                                oFindRows(0).Item("IsCompSaved") = "Y"
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        End With
                    End If
                End If
            End If
            ' Set either by the library read or by an import row that had no library match.
            If bIsCompExits Then
                btnViewLog.Enabled = True
            End If
        Catch ex As Exception
            ' Any exception is passed to the shared handler and not rethrown; the return value is
            ' then whatever the last completed save left.
            moException.HandleException(ex)
        Finally
            oNewComposite = Nothing
            ' Returns the last save result reached, and False when no save ran.
            SaveComposites = bDupCompExits
        End Try


    End Function

End Class
