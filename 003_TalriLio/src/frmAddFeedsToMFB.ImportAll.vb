' Imports every feed from a feed library file into the master feed bank, rewriting the full
' details of feeds that already match and adding the ones that do not. The click handler loads
' both banks first, because each library entry is matched against the master's FeedsDataTable by
' name, source ID and mill ID. It checks each entry's mill against the mill table and its nutrient
' values, then copies the entry into a master slot. Composite feeds are not copied in the loop;
' they are gathered into two DataTables and saved by SaveComposites only after SaveFeedDetails has
' stored the plain feeds. The handler leaves its results in the form-level fields
' moFeedsFromLibrary, moFeedFromMaster, moDT_CompositeToImport and moDT_CompositeToExport.
Imports ZenroMex.cUtils
Imports PriroZo
Imports PriroZo.cGlobalGen
Imports PriroZo.cDateTime
Imports LanriVex
Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass. Any exception goes to moException.HandleException, so
    ''' feeds already written into moFeedFromMaster are not saved when the loop fails part-way.
    ''' </summary>
    Private Sub btnImportAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportAll.Click
        'ABOUT:   This button does a replace
        'N.B. That this code replaces all the details for each feed. It is NOT UPDTADING the feeds.
        Const sSOURCE As String = "btnImportAll_Click"
        Dim lNoOfFeedsInMaster As Integer = 0
        Dim lIndexNo As Integer = 0
        ' Master slot that receives the current library entry. It is set either from the matched
        ' row's index column or by AddFeed.
        Dim lIndexNoToModify As Integer = 0
        ' Set only when at least one plain feed passes CheckComponentValues, and SaveFeedDetails
        ' runs only if it is set.
        Dim bOKActiveStatus As Boolean = False
        ' Ends up True when any feed or composite is accepted. It then gates the save and the
        ' composite step.
        Dim bOKStatus As Boolean = False
        Dim lCount As Integer = 0
        Dim lNoOfFeedsFromLibrary As Integer = 0
        Dim bReplaceExistingFeeds As Boolean = False
        Dim bValidFeedNameAndSource As Boolean = False
        Dim oFeed As cFeed_Master
        Dim oMill As cMill
        Dim oDT_FeedSource As DataTable
        Dim oDT_CompositeFeed As DataTable
        Dim oCompositeMaster As cComposite_Master
        Dim oCloneCompositeMaster As cComposite_Master
        Dim oDR_MillsToSelect As DataRow()
        Dim oDR_FeedsToSelect() As DataRow = Nothing
        Dim oDT_MillTable As DataTable
        Dim oDR_AddedComposites As DataRow
        Dim sSQL As String = ""
        ' True means the current plain feed may be written into slot lIndexNoToModify. It is reset
        ' before each lookup.
        Dim bCompositegeneralVerified As Boolean = False

        oDT_FeedSource = Nothing
        oDT_CompositeFeed = Nothing
        oCompositeMaster = Nothing
        oCloneCompositeMaster = Nothing
        lNoOfFeedsInMaster = 0
        oFeed = Nothing
        oDT_MillTable = Nothing
        oDR_AddedComposites = Nothing
        bValidFeedNameAndSource = False
        oMill = Nothing
        oDR_MillsToSelect = Nothing

        Try
            ' Clears rows left by an earlier import so that old composites are not saved again.
            If moDT_CompositeToImport IsNot Nothing Then
                moDT_CompositeToImport.Rows.Clear()
            End If
            If moDT_CompositeToExport IsNot Nothing Then
                moDT_CompositeToExport.Rows.Clear()
            End If
            '---------------------------------------------
            '1. Get the number of feeds to import from library
            moFeedsFromLibrary = New cFeed_Master
            ' The library bank is only configured here; its data is loaded later by
            ' GetFeedDetails.
            moFeedsFromLibrary.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromFeedLibrary
            moFeedsFromLibrary.JALNENEXLibraryPath = lblSelectFeeLibrary.Text
            'check if master feed bank is empty 
            moFeedFromMaster = New cFeed_Master
            moFeedFromMaster.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedBank
            ' The master must be loaded before the loop, because the matching filter runs against
            ' its FeedsDataTable.
            moFeedFromMaster.GetFeedDetails()
            ' If the bank already has feeds, the user decides whether matches are overwritten.
            ' Answering No still lets new feeds be added; only existing matches are left alone.
            If moFeedFromMaster.NoOfFeedsInMasterFeedBank > 0 Then
                Dim answer As DialogResult
                answer = MessageBox.Show(mGlobal.GetLangString(584) & vbCrLf & vbCrLf & mGlobal.GetLangString(585) & vbCrLf & vbCrLf & mGlobal.GetLangString(586), mGlobal.gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = DialogResult.Yes Then
                    bReplaceExistingFeeds = True
                End If
            Else
                ' With an empty bank nothing can match, so replacement is allowed without asking.
                bReplaceExistingFeeds = True
                bCompositegeneralVerified = True
            End If

            If moFeedsFromLibrary.GetFeedDetails = True Then
                lNoOfFeedsFromLibrary = moFeedsFromLibrary.NoOfFeedsInMasterFeedBank
                ' NoOfFeedsInMasterFeedBank is used as the last index, not as a count. A value of
                ' 4 makes the loop below run for indices 0 to 4, and the status shows a total of
                ' 5.
                If lNoOfFeedsFromLibrary >= 0 Then
                    With moFeedsFromLibrary
                        For lIndexNo = 0 To lNoOfFeedsFromLibrary
                            ' And binds tighter than Or, so this reads (not composite And
                            ' General_DM <> 0) Or composite. A plain feed with zero dry matter is
                            ' logged as not found, and a composite always passes. Because And does
                            ' not short-circuit, General_DM is read for composites too.
                            If (.FeedType(lIndexNo) <> "Composite") And .FeedChemicalComponent(lIndexNo).General_DM <> 0 Or Not .FeedType(lIndexNo) <> "Composite" Then
                                ' The status line shows the zero-based index over the total count,
                                ' then the feed name.
                                lblStatus.Text = mGlobal.GetLangString(573) & lIndexNo & Space(1) & mGlobal.GetLangString(574) & Space(1) & lNoOfFeedsFromLibrary + 1 & ") " & moFeedsFromLibrary.FeedName(lIndexNo)
                                oStatusStrip.Refresh()
                                'Validate the Mill
                                If oMill Is Nothing Then
                                    oMill = New cMill
                                End If
                                If oMill IsNot Nothing Then
                                    ' The mill table is loaded at most once per click. If GetMills
                                    ' fails, it stays Nothing and is tried again for the next
                                    ' entry.
                                    If oDT_MillTable Is Nothing Then
                                        If oMill.GetMills(True) = True Then
                                            oDT_MillTable = oMill.MillData
                                        End If
                                    End If

                                    If oDT_MillTable IsNot Nothing Then

                                        ' The mill is valid only if the library's mill ID occurs
                                        ' in the mill table. Otherwise plain feeds fall back to
                                        ' msDefaultMill and composites are logged and skipped.
                                        oDR_MillsToSelect = oDT_MillTable.Select("Mill_ID=" & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedMillID(lIndexNo), False))
                                        If oDR_MillsToSelect.Length > 0 Then
                                            bValidFeedNameAndSource = True
                                        Else
                                            bValidFeedNameAndSource = False
                                        End If
                                    Else
                                        bValidFeedNameAndSource = False
                                    End If

                                End If

                                ' Plain feeds are copied into the master here. Composites go to
                                ' the Else branch and are only queued.
                                If moFeedsFromLibrary.FeedType(lIndexNo) <> "Composite" Then
                                    If CheckComponentValues(moFeedsFromLibrary.FeedChemicalComponent(lIndexNo)) Then
                                        bOKActiveStatus = True
                                        bOKStatus = True

                                        If bValidFeedNameAndSource = True Then
                                            ' The match key is name, source ID and mill. The mill
                                            ' is the library's own when it is valid and
                                            ' msDefaultMill otherwise, so it is the same value
                                            ' that is later stored in FeedMillID.
                                            sSQL = "Name=" & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedName(lIndexNo), False) & " AND " & "SourceID" & " = " & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedSourceID(lIndexNo), False) & " AND " & "Mill_ID" & " = " & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedMillID(lIndexNo), False)
                                        Else
                                            sSQL = "Name=" & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedName(lIndexNo), False) & " AND " & "SourceID" & " = " & moGlobalGen.QuotedString(moFeedsFromLibrary.FeedSourceID(lIndexNo), False) & " AND " & "Mill_ID" & " = " & moGlobalGen.QuotedString(msDefaultMill, False)
                                        End If

                                        bCompositegeneralVerified = False
                                        ' Only the first matching row is used, even if there are
                                        ' duplicates.
                                        oDR_FeedsToSelect = moFeedFromMaster.FeedsDataTable.Select(sSQL)
                                        If oDR_FeedsToSelect.Length > 0 Then
                                            lIndexNoToModify = oDR_FeedsToSelect(0).Item(msCol_FeedIndex)
                                            ' An existing match is only rewritten once this flag
                                            ' is set. The flag is cleared before each feed's
                                            ' lookup.
                                            If bReplaceExistingFeeds Then bCompositegeneralVerified = True
                                        Else
                                            If bValidFeedNameAndSource = True Then
                                                ' A new feed is written only if AddFeed reports
                                                ' success. If it fails, the flag stays False and the
                                                ' slot from the previous feed is not touched.
                                                If moFeedFromMaster.AddFeed(lIndexNoToModify, moFeedsFromLibrary.FeedName(lIndexNo), moFeedsFromLibrary.FeedSourceID(lIndexNo), moFeedsFromLibrary.FeedMillID(lIndexNo)) = True Then
                                                    bCompositegeneralVerified = True
                                                End If

                                            Else
                                                If moFeedFromMaster.AddFeed(lIndexNoToModify, moFeedsFromLibrary.FeedName(lIndexNo), moFeedsFromLibrary.FeedSourceID(lIndexNo), msDefaultMill) = True Then
                                                    bCompositegeneralVerified = True
                                                End If

                                            End If

                                        End If


                                        ' Everything below overwrites every field of the slot from
                                        ' the library entry, which is the replace behaviour the
                                        ' header comment describes.
                                        If bCompositegeneralVerified = True Then
                                            moFeedFromMaster.IsFeedEdited(lIndexNoToModify) = True
                                            moFeedFromMaster.FeedName(lIndexNoToModify) = moFeedsFromLibrary.FeedName(lIndexNo)
                                            If bValidFeedNameAndSource Then
                                                moFeedFromMaster.FeedMillID(lIndexNoToModify) = moFeedsFromLibrary.FeedMillID(lIndexNo)
                                            Else
                                                moFeedFromMaster.FeedMillID(lIndexNoToModify) = msDefaultMill
                                            End If

                                            moFeedFromMaster.FeedSourceID(lIndexNoToModify) = moFeedsFromLibrary.FeedSourceID(lIndexNo)

                                            ' The master keeps prices in English units. Under the
                                            ' English setting the price is copied as it is;
                                            ' otherwise it is converted with the library's price
                                            ' conversion.
                                            If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                                                moFeedFromMaster.FeedPrice(lIndexNoToModify) = moFeedsFromLibrary.FeedPrice(lIndexNo)
                                                moFeedFromMaster.PriceLastEditedOn(lIndexNoToModify) = Now.Date
                                            Else
                                                moFeedFromMaster.FeedPrice(lIndexNoToModify) = moFeedsFromLibrary.ConvertValueToEnglishUnit(moFeedsFromLibrary.FeedPrice(lIndexNo), LanriVex.mGlobal.ConverionFor.ForPrice)
                                                moFeedFromMaster.PriceLastEditedOn(lIndexNoToModify) = Now.Date
                                            End If

                                            moFeedFromMaster.LastEditedOn(lIndexNoToModify) = Now.Date
                                            moFeedFromMaster.FeedType(lIndexNoToModify) = moFeedsFromLibrary.FeedType(lIndexNo)
                                            '----------------------------------------
                                            'Get the default feedbank settings
                                            If cFeedbankSettings.IsDefaultFeedbankSettingsFetched = False Then
                                                cFeedbankSettings.GetDefaultSettings()
                                            End If

                                            ' When the default LockedFor_Editing setting is True,
                                            ' the imported feed is stored unlocked with a
                                            ' single-space password. Otherwise it is stored locked
                                            ' and its password is left as it was.
                                            If cFeedbankSettings.LockedFor_Editing = True Then
                                                moFeedFromMaster.IsFeedLockedForEditing(lIndexNoToModify) = False
                                                moFeedFromMaster.FeedPassword(lIndexNoToModify) = Chr(32)
                                            Else
                                                moFeedFromMaster.IsFeedLockedForEditing(lIndexNoToModify) = True
                                            End If

                                            moFeedFromMaster.IsFeedPurchased(lIndexNoToModify) = moFeedsFromLibrary.IsFeedPurchased(lIndexNo)

                                            ' A blank or whitespace-only note is stored as one
                                            ' space instead of an empty string.
                                            If moFeedsFromLibrary.FeedNote(lIndexNo).Trim = "" Then
                                                moFeedFromMaster.FeedNote(lIndexNoToModify) = Space(1)
                                            Else
                                                moFeedFromMaster.FeedNote(lIndexNoToModify) = moFeedsFromLibrary.FeedNote(lIndexNo)
                                            End If

                                            moFeedFromMaster.FeedLab(lIndexNoToModify) = moFeedsFromLibrary.FeedLab(lIndexNo)
                                            moFeedFromMaster.FeedLabSampleID(lIndexNoToModify) = moFeedsFromLibrary.FeedLabSampleID(lIndexNo)
                                            ' The submission date is compared as text against
                                            ' three placeholder forms: midnight with no date, the
                                            ' zero OLE date and the zero DateTime. Any of these is
                                            ' replaced by the fixed fallback date below.
                                            If CStr(moFeedsFromLibrary.SampleSubmissionDate(lIndexNo)) <> "12:00:00 AM" And _
                                                CStr(moFeedsFromLibrary.SampleSubmissionDate(lIndexNo)) <> "12/30/1899" And _
                                                CStr(moFeedsFromLibrary.SampleSubmissionDate(lIndexNo)) <> "01/01/0001" Then
                                                moFeedFromMaster.SampleSubmissionDate(lIndexNoToModify) = moFeedsFromLibrary.SampleSubmissionDate(lIndexNo)
                                            Else

                                                moFeedFromMaster.SampleSubmissionDate(lIndexNoToModify) = CDate(Date.Parse("1/1/1900").Date.ToShortDateString())
                                            End If
                                            moFeedFromMaster.TAG_ID(lIndexNoToModify) = moFeedsFromLibrary.TAG_ID(lIndexNo)
                                            moFeedFromMaster.ALT_ID_1(lIndexNoToModify) = moFeedsFromLibrary.ALT_ID_1(lIndexNo)
                                            moFeedFromMaster.ALT_ID_2(lIndexNoToModify) = moFeedsFromLibrary.ALT_ID_2(lIndexNo)
                                            moFeedFromMaster.ALT_ID_3(lIndexNoToModify) = moFeedsFromLibrary.ALT_ID_3(lIndexNo)
                                            moFeedFromMaster.ALT_ID_4(lIndexNoToModify) = moFeedsFromLibrary.ALT_ID_4(lIndexNo)
                                            moFeedFromMaster.AMTSID(lIndexNoToModify) = moFeedsFromLibrary.AMTSID(lIndexNo)
                                            moFeedFromMaster.JALNENEX_Name(lIndexNoToModify) = moFeedsFromLibrary.JALNENEX_Name(lIndexNo)
                                            moFeedFromMaster.JALNENEX_CreateDate(lIndexNoToModify) = moFeedsFromLibrary.JALNENEX_CreateDate(lIndexNo)
                                            moFeedFromMaster.ProductType(lIndexNoToModify) = moFeedsFromLibrary.ProductType(lIndexNo)
                                            ' The chemical component values are assigned last,
                                            ' after all identifying fields have been copied.
                                            moFeedFromMaster.FeedChemicalComponent(lIndexNoToModify) = moFeedsFromLibrary.FeedChemicalComponent(lIndexNo)
                                            bOKStatus = True
                                        End If
                                    Else
                                        ' A plain feed that fails CheckComponentValues is logged
                                        ' and left out of the bank. bOKStatus is not changed.
                                        WriteFeedWithIncorrectNutrientValues(moFeedsFromLibrary.FeedName(lIndexNo), moFeedsFromLibrary.FeedSourceID(lIndexNo))
                                    End If
                                Else
                                    ' Composites are only collected here. Their master entries are
                                    ' created later by SaveComposites, after the plain feeds have
                                    ' been saved.
                                    If bValidFeedNameAndSource = True Then
                                        bOKStatus = True
                                        oDR_AddedComposites = Nothing
                                        If oDT_CompositeFeed Is Nothing Then
                                            oCompositeMaster = New cComposite_Master
                                            oDT_CompositeFeed = oCompositeMaster.GetCloneTableForComposite
                                            ' The clone table from cComposite_Master is extended
                                            ' with a Source column and an Int32 RowIndex column.
                                            ' oDT_FeedSource copies this schema through Clone, so
                                            ' both tables have the same columns.
                                            oDT_CompositeFeed.Columns.Add("Source")
                                            oDT_CompositeFeed.Columns.Add("RowIndex", Type.GetType("System.Int32"))
                                        End If
                                        If oDT_FeedSource Is Nothing Then
                                            oDT_FeedSource = oDT_CompositeFeed.Clone
                                        End If
                                        If oDT_CompositeFeed IsNot Nothing Then
                                            ' The same values go into both tables. Item(4) gets
                                            ' the table's row count before the add, so the first
                                            ' composite gets 0, the second 1, and so on.
                                            oDR_AddedComposites = oDT_CompositeFeed.NewRow
                                            oDR_AddedComposites.Item(0) = moFeedsFromLibrary.FeedName(lIndexNo)
                                            oDR_AddedComposites.Item(2) = moFeedsFromLibrary.FeedSourceID(lIndexNo)
                                            oDR_AddedComposites.Item(1) = moFeedsFromLibrary.FeedMillID(lIndexNo)
                                            oDR_AddedComposites.Item(3) = moFeedsFromLibrary.FeedSource(lIndexNo)
                                            oDR_AddedComposites.Item(4) = oDT_CompositeFeed.Rows.Count
                                            oDT_CompositeFeed.Rows.Add(oDR_AddedComposites)
                                        End If
                                        If oDT_FeedSource IsNot Nothing Then
                                            oDR_AddedComposites = oDT_FeedSource.NewRow
                                            oDR_AddedComposites.Item(0) = moFeedsFromLibrary.FeedName(lIndexNo)
                                            oDR_AddedComposites.Item(2) = moFeedsFromLibrary.FeedSourceID(lIndexNo)
                                            oDR_AddedComposites.Item(1) = moFeedsFromLibrary.FeedMillID(lIndexNo)
                                            oDR_AddedComposites.Item(3) = moFeedsFromLibrary.FeedSource(lIndexNo)
                                            oDR_AddedComposites.Item(4) = oDT_FeedSource.Rows.Count
                                            oDT_FeedSource.Rows.Add(oDR_AddedComposites)
                                        End If
                                    Else
                                        ' A composite with an unknown mill is logged. The status
                                        ' shows the finished message only if something has already
                                        ' been accepted; otherwise it is cleared.
                                        If bOKStatus = True Then
                                            lblStatus.Text = mGlobal.GetLangString(576)
                                        Else
                                            lblStatus.Text = ""
                                        End If
                                        WriteNotFoundMillEntriesToLog(moFeedsFromLibrary.FeedName(lIndexNo), moFeedsFromLibrary.FeedSourceID(lIndexNo))
                                    End If

                                End If
                            Else
                                WriteNotFoundEntriesToLog(moFeedsFromLibrary.FeedName(lIndexNo), moFeedsFromLibrary.FeedSourceID(lIndexNo))
                            End If
                        Next
                    End With

                    ' If every accepted entry was a composite, bOKActiveStatus is still False and
                    ' SaveFeedDetails is skipped, but bOKStatus stays True so the composites are
                    ' still saved.
                    If bOKStatus = True Then
                        If bOKActiveStatus = True Then
                            bOKStatus = moFeedFromMaster.SaveFeedDetails
                            If bOKStatus = True Then
                                bOKStatus = True
                            Else
                                bOKStatus = False
                            End If
                        End If
                    End If
                    ' mbImportAllClicked stays True only while the composite tables are being set
                    ' up and saved, and it is set back to False in both branches.
                    If bOKStatus Then
                        mbImportAllClicked = True
                        ' Both tables are created together on the first accepted composite, so
                        ' they are either both present or both Nothing.
                        If oDT_CompositeFeed IsNot Nothing And oDT_FeedSource IsNot Nothing Then

                            moDT_CompositeToImport = oDT_CompositeFeed
                            moDT_CompositeToExport = oDT_FeedSource
                            ' IsCompSaved is added only to the export table. Every row starts as
                            ' "N", meaning not yet saved.
                            moDT_CompositeToExport.Columns.Add("IsCompSaved")
                            For Each dr As DataRow In moDT_CompositeToExport.Rows
                                dr.Item("IsCompSaved") = "N"
                            Next
                            ' The plain feeds are already saved by this point. The result of
                            ' SaveComposites is stored in bOKStatus, but the button is disabled
                            ' and the finished message shown either way.
                            bOKStatus = SaveComposites(oDT_CompositeFeed, oDT_FeedSource, False)
                            btnImportAll.Enabled = False
                            lblStatus.Text = mGlobal.GetLangString(576)
                            mbImportAllClicked = False

                        Else
                            btnImportAll.Enabled = False
                            lblStatus.Text = mGlobal.GetLangString(576)
                            mbImportAllClicked = False
                        End If


                    Else
                        ' When nothing was accepted or SaveFeedDetails failed, only the master's
                        ' error message is shown, and nothing is shown if that message is blank.
                        If Not moFeedFromMaster.ErrorMessage.Trim = "" Then
                            MessageBox.Show(moFeedFromMaster.ErrorMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                Else
                    ' Reached when the library reports a negative feed count.
                    lblStatus.Text = mGlobal.GetLangString(835)

                End If
                '--------------------
            Else
                ' The library could not be loaded, so nothing is imported and the master bank is
                ' left as loaded.
                MessageBox.Show(moFeedsFromLibrary.ErrorMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' The log viewer is enabled whenever mbWriteLog is set, whether the import succeeded
            ' or not.
            If mbWriteLog = True Then
                btnViewLog.Enabled = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The mill object is released on every path, including after an exception.
            oMill = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sets the status text and then calls DoEvents, so the label repaints and pending window
    ''' messages are handled while long work is still running on the UI thread.
    ''' </summary>
    Private Sub DisplayStatus(ByVal sMessage As String)
        lblStatus.Text = sMessage

        System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
