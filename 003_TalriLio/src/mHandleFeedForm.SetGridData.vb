' Loads a feed master's feed table into the dgvFeeds grid, one grid row per feed, and then fills
' each row's chemical-component cells. SetDataToGrid clears the grid, binds or hides columns
' depending on mbForUserFeedbankScrren, and walks the table copying values into the grid row with
' the same index. Along the way it swaps in check-box cells through ReplaceCell, resets the feed's
' group-edited flags and calls FillChemicalComponent, which runs the per-group fillers in a fixed
' chain. The functions wrapped in Try report errors through moException.HandleException and return
' a failure value instead of throwing, and they share module state such as dgvFeeds, moFeeds and
' moFeedPasswordLabels.
Imports LanriVex

Partial Module mHandleFeedForm

#Region "Load_form"

    ''' <summary>
    ''' Puts oCell in place of the row's cell in column sColumn. Mono's grid inserts a cell set
    ''' through the row's Cells indexer before the old one, which is then taken out.
    ''' </summary>
    Private Sub ReplaceCell(ByVal oRow As DataGridViewRow, ByVal sColumn As String, ByVal oCell As DataGridViewCell)
        ' The position is looked up by column name, so the method works whatever order the columns
        ' are in. A name that is not among the grid's columns makes this line fail.
        Dim iIndex As Integer = oRow.DataGridView.Columns(sColumn).Index
        oRow.Cells(iIndex) = oCell
        ' If the grid inserted the new cell instead of replacing the old one, the row now holds
        ' one cell too many, and the old cell sits just after it. For example, with 30 columns and
        ' iIndex 5 the row briefly has 31 cells, with the old cell at 6, which is removed to get
        ' back to 30. If the cell was replaced in place, the counts match and nothing is removed.
        If oRow.Cells.Count > oRow.DataGridView.ColumnCount Then oRow.Cells.RemoveAt(iIndex + 1)
    End Sub

    ''' <summary>
    ''' set the data to the grid of the screen
    ''' </summary>
    ''' <param name="lblStatus">the status label to set info</param>
    Friend Function SetDataToGrid(ByVal oFeedDetails As LanriVex.cFeed_Master, ByRef lblStatus As ToolStripLabel, ByRef oStatusStrip As StatusStrip) As Boolean
        ' This stays False unless the whole load below finishes without an exception.
        Dim bValue As Boolean = False 'set the default return value to failure
        Dim iGrid_RowIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim bsNSM_InProc As New BindingSource

        Try
            ' Runs before the grid is cleared and before the password lookups and password column
            ' binding further down.
            FillFeedPassword()
            ClearFeedFromGrid(dgvFeeds, New EventArgs)
            ' The module field now refers to the same table that the loop below reads through
            ' oFeedDetails.FeedsDataTable, so the column reorder on the next line is seen by both.
            moFeeds = oFeedDetails.FeedsDataTable

            ' Moving the source ID column to ordinal 0 does not disturb the copying below, because
            ' every cell and field is read by column name rather than by position.
            moFeeds.Columns(msSourceID).SetOrdinal(0)

            ' NoOfFeedsInMasterFeedBank is used as the last feed index, so the grid needs one more
            ' row than its value: a value of 4 gives 5 rows, indexed 0 to 4. A negative value
            ' means there are no feeds, and the grid is simply cleared.
            If (oFeedDetails.NoOfFeedsInMasterFeedBank >= 0) Then
                dgvFeeds.RowCount = oFeedDetails.NoOfFeedsInMasterFeedBank + 1
                dgvFeeds.RowCount = 1

                ' On the master screen, the mill, feed type and password columns are treated as
                ' combo-box columns bound to lookup tables. A column of another type would make
                ' the cast fail and end the load through the Catch.
                If mbForUserFeedbankScrren = False Then
                    Dim dgvFeeds_MillID_Column As DataGridViewComboBoxColumn
                    dgvFeeds_MillID_Column = dgvFeeds.Columns(msMill_ID)
                    dgvFeeds_MillID_Column.ValueType = System.Type.GetType("System.String")
                    dgvFeeds_MillID_Column.DisplayMember = msMill_ID
                    dgvFeeds_MillID_Column.ValueMember = msMill_ID
                    dgvFeeds_MillID_Column.DataSource = moMillIDs

                    Dim dfgvFeeds_FeedType_Column As DataGridViewComboBoxColumn
                    dfgvFeeds_FeedType_Column = dgvFeeds.Columns(msFeedType)
                    dfgvFeeds_FeedType_Column.ValueType = System.Type.GetType("System.String")
                    dfgvFeeds_FeedType_Column.DisplayMember = msFeedType
                    dfgvFeeds_FeedType_Column.ValueMember = msFeedType
                    dfgvFeeds_FeedType_Column.DataSource = moFeedTypes

                    Dim dfgvFeeds_FeedPWD_Column As DataGridViewComboBoxColumn
                    dfgvFeeds_FeedPWD_Column = dgvFeeds.Columns(msFeedPWD)
                    dfgvFeeds_FeedPWD_Column.ValueType = System.Type.GetType("System.String")
                    dfgvFeeds_FeedPWD_Column.DisplayMember = msFeedPWD
                    ' The password column displays the label field but stores the "Password"
                    ' field. That is why the rows below put the raw password, not its label, into
                    ' this cell on the master screen.
                    dfgvFeeds_FeedPWD_Column.ValueMember = "Password"
                    dfgvFeeds_FeedPWD_Column.DataSource = moFeedPasswordLabels

                Else
                    ' On the user-feedbank screen, the lab, lab sample ID and submission date
                    ' columns are shown only when the user feedbank version is 12 or higher;
                    ' otherwise they are hidden.
                    If mbForUserFeedbankScrren = True And _
                        mnFeedbank_Version_UserFeedbank >= 12 Then
                        dgvFeeds.Columns(msFeedLab).Visible = True
                        dgvFeeds.Columns(msFeedLabSampleID).Visible = True
                        dgvFeeds.Columns(msSampleSubmissionDate).Visible = True
                    Else
                        dgvFeeds.Columns(msFeedLab).Visible = False
                        dgvFeeds.Columns(msFeedLabSampleID).Visible = False
                        dgvFeeds.Columns(msSampleSubmissionDate).Visible = False
                    End If

                End If

                iFeedIndex = 0
                ' This sets the final row count, one grid row per feed, before any values are
                ' written into the rows.
                dgvFeeds.RowCount = oFeedDetails.NoOfFeedsInMasterFeedBank + 1

                ' Processes pending window messages once, so the form can repaint before the long
                ' fill loop starts.
                Application.DoEvents()
                Dim Row As DataGridViewRow
                'grid row count = 1 (empty) +1..noof feed in FB
                For iGrid_RowIndex = 0 To oFeedDetails.NoOfFeedsInMasterFeedBank

                    ' Rows 0, 20, 40 and so on give the message loop a turn, so a large feed bank
                    ' does not freeze the window while it loads.
                    If iGrid_RowIndex Mod 20 = 0 Then
                        Application.DoEvents()
                    End If
                    ' Grid row and feed index move forward together, so grid row i always shows
                    ' table row i.
                    Row = dgvFeeds.Rows(iGrid_RowIndex)
                    With Row
                        .Cells(msFeedName).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedName)
                        ' The status strip is refreshed on every row, so the user sees which feed
                        ' is being loaded.
                        lblStatus.Text = GetLangString(99) & " " & .Cells(msFeedName).Value
                        oStatusStrip.Refresh()
                        .Cells(msFeedPrice).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedPrice)
                        .Cells(msEditedBy).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msEditedBy)
                        ' Date.Parse reads the text with the current culture. A value it cannot
                        ' read raises an exception, which ends the whole load through the Catch
                        ' below, with False returned.
                        .Cells(msLastUpdateDate).Value = Date.Parse(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msLastUpdateDate))
                        ' These two strings are treated as "no price date". In that case the price
                        ' date cell falls back to the feed's last update date.
                        If oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msPriceLastUpdateDate) <> "12:00:00 AM" And _
                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msPriceLastUpdateDate) <> "12/30/1899" Then

                            .Cells(msPriceLastUpdateDate).Value = Date.Parse(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msPriceLastUpdateDate))
                        Else
                            .Cells(msPriceLastUpdateDate).Value = Date.Parse(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msLastUpdateDate))
                        End If
                        .Cells(msSourceID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSourceID)

                        If mbForUserFeedbankScrren = False Then
                            ' If the stored password has no matching label, an empty string comes
                            ' back, and the cell gets a single space instead of a value that is
                            ' missing from the combo list.
                            If GetFeedPasswordLabel(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedPWD)) <> "" Then
                                .Cells(msFeedPWD).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedPWD)
                            Else
                                .Cells(msFeedPWD).Value = " "
                            End If

                            .Cells(msFeedType).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedType)
                            .Cells(msMill_ID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msMill_ID)
                        Else
                            ' This screen skips the combo binding, so the readable label text
                            ' itself is put into the cell.
                            .Cells(msFeedPWD).Value = GetFeedPasswordLabel(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedPWD))
                            .Cells(msFeedType).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedType)
                            .Cells(msMill_ID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msMill_ID)
                        End If

                        ' Non-composite feeds get a real Purchased check box and a read-only
                        ' placeholder in the nutrient-specs column. Composite feeds get the
                        ' reverse.
                        If oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedType) <> "Composite" Then
                            Dim cbxPurchased As DataGridViewCheckBoxCell = New DataGridViewCheckBoxCell
                            If Not (cbxPurchased Is Nothing) Then
                                ' Joining the field to an empty string turns it into text first
                                ' (DBNull becomes empty), and CBool then converts that text to a
                                ' Boolean.
                                cbxPurchased.Value = CBool("" & oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msPurchased))
                                cbxPurchased.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                ' Each column fixes a single cell type, so ReplaceCell is needed
                                ' to give this one row a check box while other rows keep the
                                ' placeholder text.
                                ReplaceCell(Row, msPurchased, cbxPurchased)
                            End If

                            .Cells(msDisplayNutrientSpecs).Value = msPurchasedNA
                            .Cells(msDisplayNutrientSpecs).ReadOnly = True
                        Else
                            ' Composite feeds cannot be marked as purchased, so this cell shows
                            ' the placeholder text and is locked.
                            .Cells(msPurchased).Value = msPurchasedNA
                            .Cells(msPurchased).ReadOnly = True

                            Dim cbxDisplayNutrientSpecs As DataGridViewCheckBoxCell = New DataGridViewCheckBoxCell
                            If Not (cbxDisplayNutrientSpecs Is Nothing) Then
                                cbxDisplayNutrientSpecs.Value = CBool("" & oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msDisplayNutrientSpecs))
                                cbxDisplayNutrientSpecs.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                ' The same per-row cell swap as for Purchased, this time applied
                                ' to the nutrient-specs column of composite feeds.
                                ReplaceCell(Row, msDisplayNutrientSpecs, cbxDisplayNutrientSpecs)
                            End If
                        End If


                        ' The lab fields are copied whether or not the columns were made visible
                        ' above.
                        .Cells(msFeedLab).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedLab)
                        .Cells(msFeedLabSampleID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedLabSampleID)
                        ' Any of these seven strings counts as "no sample date", and the cell then
                        ' shows a fixed default date. A real date is converted by CDate with the
                        ' current culture and shown in short date form.
                        If oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "12:00:00 AM" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "12/30/1899" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "01/01/0001" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "1/1/0001" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "0:00:00" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "00:00:00" And _
                                oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "1900.01.01." Then

                            .Cells(msSampleSubmissionDate).Value = CDate(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate)).ToShortDateString()
                        Else
                            .Cells(msSampleSubmissionDate).Value = CDate(Date.Parse("1/1/1900")).Date.ToShortDateString()
                        End If

                        If mbForUserFeedbankScrren = False Then
                            ' Both branches above always put a short date string into the cell, so
                            ' on the master screen this test passes for every row.
                            If ("" & .Cells(msSampleSubmissionDate).Value) <> "" Then
                                Dim cbxSampleSubmissionDate As DataGridViewButtonCell
                                ' The button cell in the plural "dates" column shows the same
                                ' date, using the same placeholder rules as the plain date column.
                                cbxSampleSubmissionDate = .Cells(msSampleSubmissionDates)
                                If Not (cbxSampleSubmissionDate Is Nothing) Then
                                    If oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "12:00:00 AM" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "12/30/1899" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "01/01/0001" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "1/1/0001" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "0:00:00" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "00:00:00" And _
                                            oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate) <> "1900.01.01." Then

                                        cbxSampleSubmissionDate.Value = CDate(Date.Parse(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msSampleSubmissionDate))).ToShortDateString()
                                    Else
                                        cbxSampleSubmissionDate.Value = CDate(Date.Parse("1/1/1900")).Date.ToShortDateString()
                                    End If
                                End If
                            End If
                        End If

                        .Cells(msTAG_ID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msTAG_ID)

                        .Cells(msALT_ID_1).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msALT_ID_1)
                        .Cells(msALT_ID_2).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msALT_ID_2)
                        .Cells(msALT_ID_3).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msALT_ID_3)
                        .Cells(msALT_ID_4).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msALT_ID_4)

                        .Cells(msJALNENEX_SourceID).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_SourceID)
                        .Cells(msJALNENEX_Name).Value = oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_Name)

                        ' The create date uses the same seven placeholder strings and the same
                        ' default date as the sample submission date.
                        If oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "12:00:00 AM" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "12/30/1899" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "01/01/0001" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "1/1/0001" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "0:00:00" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "00:00:00" And _
                                                               oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate) <> "1900.01.01." Then
                            .Cells(msJALNENEX_CreateDate).Value = CDate(oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msJALNENEX_CreateDate)).ToShortDateString()
                        Else
                            .Cells(msJALNENEX_CreateDate).Value = CDate(Date.Parse("1/1/1900")).Date.ToShortDateString()
                        End If

                        ' The grid keeps the opposite of the table's flag, so saving code has to
                        ' invert it again when writing the value back.
                        .Cells(msFeedUnlockable).Value = Not (oFeedDetails.FeedsDataTable.Rows(iFeedIndex)(msFeedUnlockable)) 'change the lock property for Switch : Confirm if Feed is Locked For Editing
                        'don't set this value, when saving the data set the value for the edited rows. If the changedcells = 0, then the row has not changed.
                        .Cells(msChangedRow).Value = "0"

                        ' Stores the table row index in the grid row, so a grid row can be traced
                        ' back to its source feed.
                        .Cells(msFeedIndex).Value = iFeedIndex
                        ' Asks the feed master whether this feed's price is its working price, and
                        ' stores the answer in the row.
                        .Cells(msFeedIWP).Value = oFeedDetails.IsWorkingPriceofFeed(iFeedIndex)

                        ' msFeedNoteDesc will now be the stripped note (i.e. there is a note) or be empty string (i.e. no note).
                        .Cells(msFeedNoteDesc).Value = oFeedDetails.FeedNote(iFeedIndex)
                        If mbForUserFeedbankScrren = False Then
                            ' Only feeds that have a note get the note button text, which is an
                            ' asterisk followed by a localized caption. Rows without a note leave
                            ' the button empty.
                            If ("" & .Cells(msFeedNoteDesc).Value) <> "" Then
                                Dim cFeedNoteBnt As DataGridViewButtonCell
                                cFeedNoteBnt = .Cells(msFeedNote)
                                If Not (cFeedNoteBnt Is Nothing) Then
                                    cFeedNoteBnt.Value = "*" & GetLangString(702)
                                End If
                            End If
                        End If

                        'Initialization of new cells added for added feeds
                        oFeedDetails.IsAAGroupEdited(iFeedIndex) = False
                        ' Clearing every group-edited flag marks freshly loaded feed data as
                        ' unedited, so only changes the user makes later count as edits.
                        oFeedDetails.IsAdditivesGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsBioAvailsGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsCHOGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsFATGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsGeneralGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsIDFAsGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsIDsGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsMineralGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsOptimizeGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsProtineGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsRatesGroupEdited(iFeedIndex) = False
                        oFeedDetails.IsVitaminesGroupEdited(iFeedIndex) = False

                        'End of Initialization
                        FillChemicalComponent(iFeedIndex, oFeedDetails.FeedChemicalComponent(iFeedIndex))

                        ' The next pass of the loop reads the next table row.
                        iFeedIndex = iFeedIndex + 1
                    End With
                Next iGrid_RowIndex
            Else
                dgvFeeds.Rows.Clear()
            End If

            ' Reached only after every feed row has been filled, or after the grid was cleared
            ' because there were no feeds.
            bValue = True
        Catch ex As Exception
            bValue = False
            ' The exception is reported here and not passed on, so callers learn of the failure
            ' only from the False result.
            moException.HandleException(ex)
        Finally
            ' Runs on both success and failure, so the last "loading" feed name never stays in the
            ' status bar.
            lblStatus.Text = ""
            oStatusStrip.Refresh()
            SetDataToGrid = bValue
        End Try
    End Function

    ''' <summary>
    ''' Returns the label for a password. A blank password gets the text from GetLangString(431),
    ''' and a password with no matching label, a missing label table or an error all give an empty
    ''' string.
    ''' </summary>
    Private Function GetFeedPasswordLabel(ByVal sPassword As String) As String
        Dim returnValue As String = "" 'set the default return value to failure
        Dim oRows As DataRow()
        oRows = Nothing
        Try
            ' Trim is called on the value passed in, so a Nothing password raises an exception,
            ' which the Catch below turns into an empty result.
            If sPassword.Trim <> "" Then
                'find the password label for the feed password
                If Not (moFeedPasswordLabels Is Nothing) Then
                    ' The password goes through moGlobalGen.QuotedString before it is placed into
                    ' the DataTable.Select filter expression.
                    oRows = moFeedPasswordLabels.Select("password=" & moGlobalGen.QuotedString(sPassword, False))
                    If Not (oRows Is Nothing) Then
                        If oRows.Length > 0 Then
                            ' If more than one label row matches, the first column of the first
                            ' match is used.
                            returnValue = "" & oRows(0).Item(0)
                        End If
                    End If
                Else
                End If
            Else
                returnValue = GetLangString(431)
            End If


        Catch ex As Exception
            returnValue = ""
            moException.HandleException(ex)
        Finally
            oRows = Nothing
            GetFeedPasswordLabel = returnValue
        End Try

    End Function


#Region "Chemical Component Values"

    ''' <summary>
    ''' The group fillers run in a fixed chain, and each one runs only if every earlier one returned
    ''' True. For example, if the CHO filler fails, the FAT through mycotoxin fillers are skipped
    ''' and False is returned. The row index passed in is the feed index, which equals the grid row
    ''' index in SetDataToGrid.
    ''' </summary>
    Private Function FillChemicalComponent(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim returnValue As Boolean = False 'set the default return value to failure
        Try

            returnValue = FillChemicalComponent_General(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_PRT(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_CHO(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_FAT(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_Rates(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_IDS(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_IDFAS(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_AA(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_Mineral(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_Vitamines(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_Additives(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_BioAvails(iGrdRowIndex, oFeedChemicalComp)
            If (returnValue = True) Then returnValue = FillChemicalComponent_Optimeze(iGrdRowIndex, oFeedChemicalComp)
            If returnValue = True Then returnValue = FillChemicalComponent_MyCotoxin(iGrdRowIndex, oFeedChemicalComp)

        Catch ex As Exception
            returnValue = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent = returnValue
        End Try

    End Function


    ''' <summary>
    ''' Copies the 24 general values from the chemical component object into the cells named by the
    ''' matching cConstantsChemcalComponents keys. Any failure is reported and returns False, which
    ''' stops the chain in FillChemicalComponent.
    ''' </summary>
    Private Function FillChemicalComponent_General(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim returnValue As Boolean = False 'set the default return value to failure
        Try
            ' The row is found by index in dgvFeeds, so the grid must already have at least
            ' iGrdRowIndex + 1 rows.
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.General_Conc).Value = oFeedChemicalComp.General_Conc
                .Cells(cConstantsChemcalComponents.General_Density).Value = oFeedChemicalComp.General_Density
                .Cells(cConstantsChemcalComponents.General_DM).Value = oFeedChemicalComp.General_DM
                .Cells(cConstantsChemcalComponents.General_Forage).Value = oFeedChemicalComp.General_Forage
                .Cells(cConstantsChemcalComponents.General_NEl_3X).Value = oFeedChemicalComp.General_NEl_3X
                .Cells(cConstantsChemcalComponents.General_Animal_Protein).Value = oFeedChemicalComp.General_Animal_Protein
                .Cells(cConstantsChemcalComponents.General_dStarch2).Value = oFeedChemicalComp.General_dStarch2
                .Cells(cConstantsChemcalComponents.General_dStarch7).Value = oFeedChemicalComp.General_dStarch7
                .Cells(cConstantsChemcalComponents.General_Gosypol).Value = oFeedChemicalComp.General_Gosypol
                .Cells(cConstantsChemcalComponents.General_Inputted_NEg).Value = oFeedChemicalComp.General_Inputted_NEg
                .Cells(cConstantsChemcalComponents.General_Inputted_NEm).Value = oFeedChemicalComp.General_Inputted_NEm
                .Cells(cConstantsChemcalComponents.General_Inputted_TDN).Value = oFeedChemicalComp.General_Inputted_TDN
                .Cells(cConstantsChemcalComponents.General_Salt).Value = oFeedChemicalComp.General_Salt
                .Cells(cConstantsChemcalComponents.General_TSI).Value = oFeedChemicalComp.General_TSI
                .Cells(cConstantsChemcalComponents.General_UNDF).Value = oFeedChemicalComp.General_UNDF
                .Cells(cConstantsChemcalComponents.General_Urea).Value = oFeedChemicalComp.General_Urea
                .Cells(cConstantsChemcalComponents.General_CP_NPN).Value = oFeedChemicalComp.General_CP_NPN
                .Cells(cConstantsChemcalComponents.General_Vegetable_Fat).Value = oFeedChemicalComp.General_Vegetable_Fat
                .Cells(cConstantsChemcalComponents.General_DNDF_X).Value = oFeedChemicalComp.General_DNDF_X
                .Cells(cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours).Value = oFeedChemicalComp.General_dNDF_In_Vitro_Hours
                .Cells(cConstantsChemcalComponents.General_Calibrate_Starch).Value = oFeedChemicalComp.General_Calibrate_Starch
                .Cells(cConstantsChemcalComponents.General_Calibrate_Fiber).Value = oFeedChemicalComp.General_Calibrate_Fiber
                .Cells(cConstantsChemcalComponents.General_GPN).Value = oFeedChemicalComp.General_GPN
                .Cells(cConstantsChemcalComponents.General_FPN).Value = oFeedChemicalComp.General_FPN
            End With
            returnValue = True
        Catch ex As Exception
            returnValue = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_General = returnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies the six protein values in the same way as the general filler, and on success lets the
    ''' chain go on to the CHO group.
    ''' </summary>
    Private Function FillChemicalComponent_PRT(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim returnValue As Boolean = False 'set the default return value to failure
        Try
            With dgvFeeds.Rows(iGrdRowIndex)

                .Cells(cConstantsChemcalComponents.Protine_ADIP).Value = oFeedChemicalComp.Protine_ADIP
                .Cells(cConstantsChemcalComponents.Protine_CP).Value = oFeedChemicalComp.Protine_CP
                .Cells(cConstantsChemcalComponents.Protine_NDIPCP).Value = oFeedChemicalComp.Protine_NDIPCP
                .Cells(cConstantsChemcalComponents.Protine_NH3).Value = oFeedChemicalComp.Protine_NH3
                .Cells(cConstantsChemcalComponents.Protine_SP).Value = oFeedChemicalComp.Protine_SP
                .Cells(cConstantsChemcalComponents.Protine_RUP).Value = oFeedChemicalComp.Protine_RUP

            End With
            returnValue = True
        Catch ex As Exception
            returnValue = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_PRT = returnValue
        End Try
    End Function

#End Region
#End Region

End Module
