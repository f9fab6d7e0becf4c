' Loads master feed bank data and manages related form state. GetMasterFeedsData turns the checked
' feed-type and mill items into single-column filter tables, configures a fresh moMasterFeeds with
' the search options and fetches the data. SetCounterStatus then reports the count held by
' moMasterFeeds. IsFeedPresent caches a full feed table from moMasterFeedToCheck in moFeedsData on
' first use and looks up one feed by name, source and mill. Errors go to moException, so
' InitializeCommonObjects has to run first, or the catch blocks themselves would fail on a null
' handler.
Imports System.Linq

Partial Public Class frmMasterFeedbank

    ''' <summary>
    ''' Cache filled by the first IsFeedPresent call and reused afterwards; it stays Nothing if that
    ''' fetch fails, so the next call tries again.
    ''' </summary>
    Private moFeedsData As DataTable

    ''' <summary>
    ''' Creates the exception handler and the general helper that the other routines here call into.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub
    ''' <summary>
    ''' Returns True and puts the msFeedIndex value of the first matching row into iFeedIndex; the
    ''' caller sees -1 when nothing matches or anything throws.
    ''' </summary>
    Private Function IsFeedPresent(ByVal sFeedName As String, ByVal sMillID As String, ByVal sSourceID As String, ByRef iFeedIndex As Integer) As Boolean

        Dim bFeedFound As Boolean = False
        Dim sFilter As String = ""
        Dim oFoundRows() As DataRow = Nothing

        Try

            iFeedIndex = -1

            ' If GetFeedDetails fails, moFeedsData is still Nothing and the Select below throws;
            ' the catch then returns False.
            If moFeedsData Is Nothing Then
                With moMasterFeedToCheck
                    .SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                    .IsChemicalComponentRequired = False
                    If .GetFeedDetails() = True Then
                        moFeedsData = .FeedsDataTable
                    End If
                End With
            End If

            ' All three values go through moGlobalGen.QuotedString, and a row must match name,
            ' source and mill together.
            sFilter = "Name=" & moGlobalGen.QuotedString(sFeedName, False) &
                      " AND SourceID = " & moGlobalGen.QuotedString(sSourceID, False) &
                      " AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)

            oFoundRows = moFeedsData.Select(sFilter)

            ' When several rows match, only the first one's index is used.
            If oFoundRows Is Nothing = False Then
                If oFoundRows.Length > 0 Then
                    iFeedIndex = CType(oFoundRows(0).Item(msFeedIndex), Integer)
                    bFeedFound = True
                End If
            End If

        Catch loEx As Exception
            bFeedFound = False
            moException.HandleException(loEx)
        Finally
            IsFeedPresent = bFeedFound
            oFoundRows = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Leaves the label untouched when no feed query has been run yet.
    ''' </summary>
    Private Sub SetCounterStatus()

        Try

            If moMasterFeeds IsNot Nothing Then
                ' The count is treated as a zero-based upper bound: a value of 4 shows "(5)",
                ' while a negative value shows message 71 instead.
                If moMasterFeeds.NoOfFeedsInMasterFeedBank >= 0 Then
                    lblStatus.Text = "    (" & (moMasterFeeds.NoOfFeedsInMasterFeedBank + 1) & ") " & GetLangString(72)
                Else
                    lblStatus.Text = "    " & GetLangString(71)
                End If
            End If

        Catch loEx As Exception
            moException.HandleException(loEx)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Replaces moMasterFeeds with a new instance on every call, so earlier results are dropped
    ''' even when the fetch fails; returns True only when GetFeedDetails succeeds.
    ''' </summary>
    Private Function GetMasterFeedsData() As Boolean

        Dim bSucceeded As Boolean = False
        Dim liCnt As Integer
        Dim oFeedsDataTable As DataTable = Nothing
        Dim oMillIDsDataTable As DataTable = Nothing
        Dim liColumnCount As Integer = 0
        Dim row As DataRow = Nothing

        Try

            ' These flags mark a fetch in progress and are cleared on both the normal and the
            ' exception path.
            mbDataGetting = True
            mbDataLoading = True

            oFeedsDataTable = New DataTable()
            oMillIDsDataTable = New DataTable()

            ' With nothing checked, an empty table with no columns is passed on as the filter.
            If chklistFeedtype.CheckedItems.Count > 0 Then

                oFeedsDataTable.Columns.Add(New DataColumn(msFeedType))

                For liColumnCount = 0 To chklistFeedtype.CheckedItems.Count - 1

                    ' Items equal to language strings 100 and 886 add no row at all.
                    If (chklistFeedtype.CheckedItems(liColumnCount) <> GetLangString(100) And chklistFeedtype.CheckedItems(liColumnCount) <> GetLangString(886)) Then
                        row = oFeedsDataTable.NewRow()

                        ' Translates the localized display text into a fixed type key. A checked
                        ' item that matches none of these branches is still added, with its type
                        ' column left empty.
                        If (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(813))) Then
                            row(msFeedType) = "COMPOSITE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(870))) Then
                            row(msFeedType) = "ADDITIVE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(871))) Then
                            row(msFeedType) = "AMINO ACID"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(872))) Then
                            row(msFeedType) = "ANIMAL PROTEIN"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(885))) Then
                            row(msFeedType) = "CALF LIQUID FEED"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(873))) Then
                            row(msFeedType) = "COMMERCIAL FAT"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(874))) Then
                            row(msFeedType) = "COMMERCIAL MIN/VIT"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(875))) Then
                            row(msFeedType) = "COMMERCIAL PROTEIN"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(876))) Then
                            row(msFeedType) = "ENERGY"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(104))) Then
                            row(msFeedType) = "FAT"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(877))) Then
                            row(msFeedType) = "GRAIN TYPE FORAGE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(878))) Then
                            row(msFeedType) = "HAY CROP FORAGE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(879))) Then
                            row(msFeedType) = "MIN/VIT"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(880))) Then
                            row(msFeedType) = "PLANT PROTEIN"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(881))) Then
                            row(msFeedType) = "TROPICAL ENERGY"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(882))) Then
                            row(msFeedType) = "TROPICAL GRAIN FORAGE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(883))) Then
                            row(msFeedType) = "TROPICAL HAY CROP FORAGE"

                        ElseIf (chklistFeedtype.CheckedItems(liColumnCount).ToString.Equals(GetLangString(884))) Then
                            row(msFeedType) = "TROPICAL PROTEIN"

                        End If
                        oFeedsDataTable.Rows.Add(row)

                    End If

                Next

            End If

            ' Mill IDs are taken directly from the display text of the checked items.
            If chklistMill.CheckedItems.Count > 0 Then

                oMillIDsDataTable.Columns.Add(New DataColumn(msMill_ID))

                For liColumnCount = 0 To chklistMill.CheckedItems.Count - 1

                    row = oMillIDsDataTable.NewRow()
                    row(msMill_ID) = chklistMill.CheckedItems(liColumnCount).ToString

                    oMillIDsDataTable.Rows.Add(row)

                Next
            End If

            moMasterFeeds = New LanriVex.cFeed_Master

            ' The search column is chosen by comparing the combo text with language strings 8 and
            ' 9; any other text means no column search.
            If cmbSearchIn.Text = GetLangString(8) Then
                moMasterFeeds.SearchInColumn = LanriVex.mGlobal.SearchInColumn.InFeedName
            ElseIf cmbSearchIn.Text = GetLangString(9) Then
                moMasterFeeds.SearchInColumn = LanriVex.mGlobal.SearchInColumn.InSourceID
            Else
                moMasterFeeds.SearchInColumn = LanriVex.mGlobal.SearchInColumn.None
            End If

            moMasterFeeds.FeedSearchString = txtSearchFor.Text
            moMasterFeeds.FeedTypesToGetFeed = oFeedsDataTable
            moMasterFeeds.MillIDsToGetFeed = oMillIDsDataTable
            moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank

            If moMasterFeeds.GetFeedDetails() = True Then
                bSucceeded = True
            End If

            mbDataGetting = False
            mbDataLoading = False

        Catch ex As Exception
            bSucceeded = False
            mbDataGetting = False
            mbDataLoading = False
            moException.HandleException(ex)
        Finally

            ' Set in Finally so the result is returned on both the success and the failure path.
            GetMasterFeedsData = bSucceeded

        End Try

    End Function
    ''' <summary>
    ''' Stops at the first grid row whose select cell reads True. EditedFormattedValue is used, so a
    ''' checkbox that is being edited but not yet committed still counts.
    ''' </summary>
    Private Function IsAnotherRowSelected() As Boolean

        Dim bAnotherRowSelected As Boolean = False
        Dim liCnt As Integer = 0

        Try

            For liCnt = 0 To grdMasterFeeds.RowCount - 1
                If grdMasterFeeds.Rows(liCnt).Cells(msSelect).EditedFormattedValue = True Then
                    bAnotherRowSelected = True
                    Exit For
                End If
            Next
        Catch loEx As Exception
            bAnotherRowSelected = False
            moException.HandleException(loEx)
        Finally
            IsAnotherRowSelected = bAnotherRowSelected
        End Try

    End Function
    ''' <summary>
    ''' When changes are pending, the user chooses Yes, No or Cancel. Cancel, or a failed save,
    ''' exits before the grid is cleared and the date buttons are hidden. No drops the changes, and
    ''' Yes saves them. In both of these cases the grid is then cleared and the save status reset.
    ''' Without changes, only the action buttons and Paste are disabled.
    ''' </summary>
    Private Sub SaveFeedsAfterChange()
        Dim eventArgs As EventArgs
        Dim loResult As DialogResult
        Try

            eventArgs = New EventArgs()

            If mbChangesMade Then

                loResult = DialogResult.OK

                If mbChangesMade Then

                    loResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel)

                    If loResult = DialogResult.Cancel Then
                        Exit Sub
                    ElseIf loResult = DialogResult.No Then
                        mbChangesMade = False
                    ElseIf loResult = DialogResult.Yes Then

                        If SaveFeeds() = False Then
                            Exit Sub
                        End If

                    End If

                    ' A new, empty EventArgs is passed because ClearFeedFromGrid has an
                    ' event-handler style signature.
                    Call mHandleFeedForm.ClearFeedFromGrid(grdMasterFeeds, eventArgs)
                    Call SetSaveStatus(False)

                End If

            Else
                SetButtonStatus(False)
                btnPaste.Enabled = False

            End If

            ' Reached only when the user did not cancel and no save failed.
            btnUpdateDates.Visible = False
            btnUpdateDates.Enabled = False


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Any failure here is swallowed on purpose, so a settings write can never interrupt the form.
    ''' </summary>
    Private Sub SaveFormSetting()
        Try

            If Me.WindowState = FormWindowState.Normal Then
                '   Don't save the height, width, or position if form is maximized or minimized
                SaveKeyToConfig("MainHeight", Me.Height)
                SaveKeyToConfig("MainWidth", Me.Width)
                SaveKeyToConfig("MainTop", Me.Top)
                SaveKeyToConfig("MainLeft", Me.Left)
            End If

            ' The window state is always saved, as the integer value of the FormWindowState enum,
            ' even when the size and position above were skipped.
            SaveKeyToConfig("MainWindowState", CInt(Me.WindowState))

        Catch loEx As Exception
            '   Whatever. Just ignore. Not a big deal.
        End Try
    End Sub

End Class
