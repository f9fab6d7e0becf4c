' Builds and fills the two grids of a form that moves feeds from a library list (grdFeedLibrary,
' filled from moFeedsFromLibrary) into a list of selected feeds (grdSelectedFeeds). Choosing a
' library feed adds a row to the selected grid under the shared default mill, msDefaultMill, and
' records the feed's keys in moFeedToGetFromFeedLibrary. Removing a selected row restores the
' matching library row and deletes its key row. Button states follow the selected grid's row
' count. InitializeCommonObjects must run first, because every Catch reports through moException,
' and the column builders must run before any row is filled, since cells are addressed by column
' name.
Option Explicit On


Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

#Region "Parts Common to All Phases"

   'Data Table Objects holding data....

#End Region

#Region "Other Constants"
#End Region

#Region "SIL Form Properties and Methods"

#Region "AddColumnsToGrid"
   ''' <summary>
   ''' Rebuilds the selected-feeds grid from scratch. It has a Remove button column, editable name
   ''' and source ID, a mill combo, and three hidden key columns that later code reads by name.
   ''' moMillsData must already hold the mills, since the combo column binds to it as its list.
   ''' </summary>
   Private Sub AddColumnsToMasterFeedsGrid()
      Dim TextCol As DataGridViewTextBoxColumn = Nothing
      Try
         Dim lCol As Integer
         Dim ButtonCol As DataGridViewImageColumn = Nothing
         Dim ComboCol As DataGridViewComboBoxColumn = Nothing

         Dim column1 As DataGridViewColumn
         Dim dgvButtonCell As DataGridViewButtonCell
         Dim SelectButtonfont As Font

         ' Clearing first lets this be called again without duplicating columns.
         grdSelectedFeeds.Columns.Clear()

         '-------------------------------------------------------------------------------------------
         'first column
         '-------------------------------------------------------------------------------------------
         column1 = New DataGridViewColumn(New DataGridViewButtonCell)
         With column1
            .Name = msCol_Remove
            .HeaderText = GetLangString(259)
            .FillWeight = miWidth_SelectRemove
            lCol = grdSelectedFeeds.Columns.Add(column1)

            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         ' Re-reading the column by the index that Add returned gives the instance that the grid
         ' actually holds.
         column1 = grdSelectedFeeds.Columns(lCol)
         With column1
            dgvButtonCell = New DataGridViewButtonCell
            ' Flat: Mono's button cell refuses Popup.
            dgvButtonCell.FlatStyle = FlatStyle.Flat
            dgvButtonCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            SelectButtonfont = New Font(grdSelectedFeeds.Font, FontStyle.Bold)
            dgvButtonCell.Style.Font = SelectButtonfont
            .CellTemplate = dgvButtonCell

         End With

         '-----------------------------------------------------------------
         ' Feed Name
         '-----------------------------------------------------------------
         TextCol = New DataGridViewTextBoxColumn
         With TextCol
            .HeaderText = GetLangString(8)
            .Name = msCol_FeedName
            .FillWeight = miWidth_Feedname
            ' Feed name and source ID are both capped at 255 typed characters, the same limit that
            ' is later put on the search box.
            .MaxInputLength = 255
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(TextCol)

         '----------------------------------------------------------------
         '   SourceID
         '----------------------------------------------------------------
         TextCol = Nothing
         TextCol = New DataGridViewTextBoxColumn
         With TextCol
            .HeaderText = GetLangString(9)
            .Name = msCol_SourceID
            .FillWeight = miWidth_SourceID
            .MaxInputLength = 255
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(TextCol)
         TextCol = Nothing

         '---------------------------------------------------------------
         '   MillId
         '---------------------------------------------------------------
         ComboCol = New DataGridViewComboBoxColumn
         With ComboCol
            .HeaderText = GetLangString(93)
            .Name = msCol_MillID
            .FillWeight = miWidth_FeedTypeMillID
            ' The mill list shows and stores the same Mill_ID field, so a cell's Value is the mill
            ' ID itself. AssignFeedToMasterGrd writes msDefaultMill into it.
            .DataSource = moMillsData
            .DisplayMember = "Mill_ID"
            .ValueMember = "Mill_ID"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(ComboCol)

         '--------------------------------------------------------------
         '   FeedIndex Column
         '--------------------------------------------------------------
         TextCol = Nothing
         TextCol = New DataGridViewTextBoxColumn
         With TextCol
            ' This is hidden and read-only. It holds the feed's index in moFeedsFromLibrary, set
            ' by AssignFeedToMasterGrd.
            .HeaderText = GetLangString("Feed Index")
            .Name = msCol_FeedIndex
            .ReadOnly = True
            .Visible = False
            .FillWeight = 20
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(TextCol)

         '---------------------------------------------------------------------------------
         'FeedLibrary Index
         '---------------------------------------------------------------------------------
         TextCol = Nothing
         TextCol = New DataGridViewTextBoxColumn
         With TextCol
            ' The name is a literal here and in AssignFeedToMasterGrd, so the two spellings must
            ' stay identical. It holds the library grid row index the feed came from.
            .HeaderText = GetLangString("FeedLibraryIndex")
            .Name = "FeedLibraryIndex"
            .ReadOnly = True
            .Visible = False
            .FillWeight = 20
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(TextCol)

         '---------------------------------------------------------------------------------
         'FeedSource 
         '---------------------------------------------------------------------------------
         TextCol = Nothing
         TextCol = New DataGridViewTextBoxColumn
         With TextCol
            ' This is hidden. It holds the library feed source, which DeleteGridRow compares to
            ' find the library row to restore.
            .HeaderText = GetLangString(msCol_FeedSource)
            .Name = msCol_FeedSource
            .ReadOnly = True
            .Visible = False
            .FillWeight = 20
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdSelectedFeeds.Columns.Add(TextCol)
         TextCol = Nothing

         ' This keeps search text within the same 255-character limit as the name and source ID
         ' columns.
         txtSearchFor.MaxLength = 255

      Catch ex As Exception
         moException.HandleException(ex)
      Finally
         TextCol = Nothing
      End Try

   End Sub
#End Region

#Region "FindDefaultMill"
   ''' <summary>
   ''' Returns the ID of the first mill flagged as default, or "" when there is none, when the mills
   ''' cannot be read, or when any error occurs. Errors are swallowed here rather than reported
   ''' through moException.
   ''' </summary>
   Private Function GetDefaultMill() As String
      Dim lLoopCtr As Integer = 0
      Dim oMill As LanriVex.cMill = Nothing
      Dim sDefaultMill As String = ""

      Try
         oMill = New LanriVex.cMill
         If oMill.GetMills(True) = True Then
            With oMill
               ' The loop stops at the first default mill, so if several mills are flagged, the
               ' lowest index wins.
               For lLoopCtr = 0 To .NoOfMills - 1
                  If .IsMillSetAsDefault(lLoopCtr) = True Then
                     sDefaultMill = .MillID(lLoopCtr)
                     Exit For
                  End If
               Next
            End With
         End If
      Catch ex As Exception
         sDefaultMill = ""
      Finally
         ' Assigning the result in Finally means the caller always gets a string, even after an
         ' exception.
         GetDefaultMill = sDefaultMill
      End Try
   End Function
#End Region

   ''' <summary>
   ''' Scans the library grid and returns True as soon as one row's Select cell, read through its
   ''' edited formatted value so that pending edits count, compares equal to True. It returns False
   ''' on an empty grid or on error.
   ''' </summary>
   Private Function IsAnotherRowSelected() As Boolean
      Dim bRetValue As Boolean = False
      Dim iLoopCount As Integer = 0


      Try
         For iLoopCount = 0 To grdFeedLibrary.RowCount - 1
            If grdFeedLibrary.Rows(iLoopCount).Cells(msCol_Select).EditedFormattedValue = True Then
               bRetValue = True
               Exit For
            End If
         Next iLoopCount
      Catch ex As Exception
         bRetValue = False
         moException.HandleException(ex)
      Finally
         IsAnotherRowSelected = bRetValue
      End Try



   End Function


   ''' <summary>
   ''' Tells whether library row iGridRowIndexToCheck is already among the selected feeds. A match
   ''' needs the same name and source ID, ignoring case, on a selected row whose mill cell equals
   ''' msDefaultMill exactly. For example, library "Corn"/"a1" matches selected "CORN"/"A1" under
   ''' the default mill, but not the same row under another mill.
   ''' </summary>
   Private Function IsFeedExistsInGrid(ByVal iGridRowIndexToCheck As Integer) As Boolean
      Dim bRetValue As Boolean = False
      Dim iLoopCount As Integer = 0

      Try
         For iLoopCount = 0 To grdSelectedFeeds.RowCount - 1
            ' VB's And evaluates all three comparisons. ToString is called before the "" is joined
            ' on, so a cell whose Value is Nothing throws here; the exception is reported and the
            ' method returns False.
            If "" & grdFeedLibrary.Rows(iGridRowIndexToCheck).Cells(msCol_FeedName).Value.ToString.ToUpper = "" & grdSelectedFeeds.Rows(iLoopCount).Cells(msCol_FeedName).Value.ToString.ToUpper And _
                "" & grdFeedLibrary.Rows(iGridRowIndexToCheck).Cells(msCol_SourceID).Value.ToString.ToUpper = "" & grdSelectedFeeds.Rows(iLoopCount).Cells(msCol_SourceID).Value.ToString.ToUpper And _
            "" & grdSelectedFeeds.Rows(iLoopCount).Cells(msCol_MillID).Value = msDefaultMill Then
               bRetValue = True
               Exit For
            End If
         Next iLoopCount
      Catch ex As Exception
         bRetValue = False
         moException.HandleException(ex)
      Finally
         IsFeedExistsInGrid = bRetValue
      End Try

   End Function

   ''' <summary>
   ''' Refills the feed-type combo. Item 0 is the text of language key 100, followed by the
   ''' translated name of each recognised feed type in library order. Matching ignores case, and
   ''' types not in the list below are skipped. For example, library types Energy, Other, Fat give
   ''' the items [key 100, key 876, key 104], so combo positions after 0 do not always line up with
   ''' oFeedTypes indexes.
   ''' </summary>
   Private Sub FillFeedTypes()
      Dim lCtr As Integer = 0
      Dim oFeedTypes As LanriVex.cFeedTypes = Nothing

      Try

         cmbFeedType.Items.Clear()
         cmbFeedType.Items.Add(GetLangString(100))

         oFeedTypes = New LanriVex.cFeedTypes

         If oFeedTypes.GetFeedTypes(True) = True Then
            With oFeedTypes
               For lCtr = 0 To .NoOfFeedTypes - 1
                  'Give the name in correct language.

                  If .FeedType(lCtr).ToUpper.Equals("COMPOSITE") Then
                     cmbFeedType.Items.Add(GetLangString(813))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("ADDITIVE") Then
                     cmbFeedType.Items.Add(GetLangString(870))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("AMINO ACID") Then
                     cmbFeedType.Items.Add(GetLangString(871))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("ANIMAL PROTEIN") Then
                     cmbFeedType.Items.Add(GetLangString(872))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("CALF LIQUID FEED") Then
                     cmbFeedType.Items.Add(GetLangString(885))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("COMMERCIAL FAT") Then
                     cmbFeedType.Items.Add(GetLangString(873))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("COMMERCIAL MIN/VIT") Then
                     cmbFeedType.Items.Add(GetLangString(874))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("COMMERCIAL PROTEIN") Then
                     cmbFeedType.Items.Add(GetLangString(875))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("ENERGY") Then
                     cmbFeedType.Items.Add(GetLangString(876))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("FAT") Then
                     cmbFeedType.Items.Add(GetLangString(104))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("GRAIN TYPE FORAGE") Then
                     cmbFeedType.Items.Add(GetLangString(877))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("HAY CROP FORAGE") Then
                     cmbFeedType.Items.Add(GetLangString(878))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("MIN/VIT") Then
                     cmbFeedType.Items.Add(GetLangString(879))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("PLANT PROTEIN") Then
                     cmbFeedType.Items.Add(GetLangString(880))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("TROPICAL ENERGY") Then
                     cmbFeedType.Items.Add(GetLangString(881))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("TROPICAL GRAIN FORAGE") Then
                     cmbFeedType.Items.Add(GetLangString(882))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("TROPICAL HAY CROP FORAGE") Then
                     cmbFeedType.Items.Add(GetLangString(883))
                  ElseIf .FeedType(lCtr).ToUpper.Equals("TROPICAL PROTEIN") Then
                     cmbFeedType.Items.Add(GetLangString(884))
                  End If
               Next
            End With
         End If

         ' With no item selected after the refill, the user must pick a type explicitly.
         cmbFeedType.SelectedIndex = -1

      Catch ex As Exception
         moException.HandleException(ex)
      Finally
         oFeedTypes = Nothing
      End Try

   End Sub

   ''' <summary>
   ''' Keeps two button groups mutually exclusive. While any feed is selected, Import and Clear are
   ''' enabled and Import All and Select File are disabled; with an empty selection the reverse
   ''' holds. Call it after every change to the selected grid's rows.
   ''' </summary>
   Private Sub SetButtonStatus()
      Try
         If grdSelectedFeeds.RowCount > 0 Then
            btnImport.Enabled = True
            btnClear.Enabled = True
            btnImportAll.Enabled = False
            btnSelectFile.Enabled = False
         Else
            btnImport.Enabled = False
            btnClear.Enabled = False
            btnImportAll.Enabled = True
            btnSelectFile.Enabled = True
         End If
      Catch ex As Exception
         moException.HandleException(ex)
      Finally
      End Try
   End Sub

   Private Sub ClearSelectedFeeds()
      Try
         If grdSelectedFeeds.RowCount > 0 Then
            grdSelectedFeeds.Rows.Clear()
            ' The library rows are restored only when something was actually removed, but the
            ' buttons are refreshed in every case.
            SetFeedLibraryFeedsToOriginalState()
         End If
         SetButtonStatus()
      Catch ex As Exception
         moException.HandleException(ex)
      Finally
      End Try
   End Sub


   ''' <summary>
   ''' Checks that the given selected row has a feed name, then a source ID. It stops at the first
   ''' gap, so the user sees at most one message, and it selects the offending cell. Joining onto ""
   ''' turns an empty Nothing cell into "" so that it counts as missing.
   ''' </summary>
   Private Function ValidateGrdRow(ByVal iRowIndex As Integer) As Boolean
      Dim bRetValue As Boolean = True
      Try
         With grdSelectedFeeds.Rows(iRowIndex)
            If "" & .Cells(msCol_FeedName).Value = "" Then
               bRetValue = False
               MessageBox.Show(GetLangString(68), gsMessageBox_Title, MessageBoxButtons.OK)
               .Cells(msCol_FeedName).Selected = True
            End If

            If bRetValue = True Then
               If "" & .Cells(msCol_SourceID).Value = "" Then
                  bRetValue = False
                  MessageBox.Show(GetLangString(69), gsMessageBox_Title, MessageBoxButtons.OK)
                  .Cells(msCol_SourceID).Selected = True
               End If
            End If
         End With

      Catch ex As Exception
         bRetValue = False
         moException.HandleException(ex)
      Finally
         ValidateGrdRow = bRetValue
      End Try

   End Function


   ''' <summary>
   ''' Both grids share the one CustomSortCompare delegate, so their sorting rules stay identical.
   ''' Any failure while attaching is ignored silently.
   ''' </summary>
   Private Sub AddHandlers()

      Dim grdCustomSortCompare As DataGridViewSortCompareEventHandler = AddressOf CustomSortCompare

      Try
         AddHandler grdFeedLibrary.SortCompare, grdCustomSortCompare
         AddHandler grdSelectedFeeds.SortCompare, grdCustomSortCompare

      Catch ex As Exception
      End Try
   End Sub


   ''' <summary>
   ''' Clears the Tag of the selected grid's current row. With no current row the call throws and
   ''' the error is reported.
   ''' </summary>
   Private Sub SetRowStatus(ByVal sender As Object, ByVal e As System.EventArgs)
      Try
         grdSelectedFeeds.CurrentRow.Tag = ""
      Catch ex As Exception
         moException.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Blocks the minus keys (keypad and main keyboard) and the comma key while the current cell is
   ''' in the feed name or source ID column. Other columns and keys pass through. A KeyEventArgs
   ''' handler can stop the character only through SuppressKeyPress.
   ''' </summary>
   Private Sub CheckKeyISAllowd(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

      If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
         If grdSelectedFeeds.Columns(grdSelectedFeeds.CurrentCell.ColumnIndex).Name = msCol_FeedName Or grdSelectedFeeds.Columns(grdSelectedFeeds.CurrentCell.ColumnIndex).Name = msCol_SourceID Then
            e.SuppressKeyPress = True
         End If
      ElseIf e.KeyCode = Keys.Oemcomma Then
         If grdSelectedFeeds.Columns(grdSelectedFeeds.CurrentCell.ColumnIndex).Name = msCol_FeedName Or grdSelectedFeeds.Columns(grdSelectedFeeds.CurrentCell.ColumnIndex).Name = msCol_SourceID Then
            e.SuppressKeyPress = True
         End If
      End If
   End Sub


   ''' <summary>
   ''' Removes the selected grid's current row. It first finds the library row with the same name,
   ''' feed source and source ID, clears that row's Tag and resets its Select text to "+". When such
   ''' a row exists, it also deletes the matching key row from moFeedToGetFromFeedLibrary. It then
   ''' refreshes the counter and recolours the library grid.
   ''' </summary>
   Private Sub DeleteGridRow(ByVal sender As Object, ByVal e As System.EventArgs)

      Dim iCount As Integer
      Dim sWhrClause As String = ""
      Dim drFeed() As DataRow = Nothing
      Dim drddlFeedRow As DataRow = Nothing
      Dim bIsFeedLibraryRow As Boolean = False


      Try
         With grdSelectedFeeds.CurrentRow
            'Identify the row from the grdFeedLibrary grid ,and unhide the same
            For iCount = 0 To grdFeedLibrary.RowCount - 1
               ' Exit For leaves iCount on the matching library row, and the deletion below
               ' depends on that. If no row matches, bIsFeedLibraryRow stays False and iCount is
               ' not used.
               If grdFeedLibrary.Rows(iCount).Cells(msCol_FeedName).Value = .Cells(msCol_FeedName).Value And _
                   grdFeedLibrary.Rows(iCount).Cells(msCol_FeedSource).Value = .Cells(msCol_FeedSource).Value And _
                   grdFeedLibrary.Rows(iCount).Cells(msCol_SourceID).Value = .Cells(msCol_SourceID).Value Then
                  grdFeedLibrary.Rows(iCount).Tag = ""
                  grdFeedLibrary.Rows(iCount).Cells(msCol_Select).Value = "+"
                  bIsFeedLibraryRow = True
                  Exit For
               End If
            Next iCount
         End With

         'Remove the selected row from the data 
         If bIsFeedLibraryRow Then
         ' The filter mirrors what AssignFeedToMasterGrd stored: Mill_ID there holds the library
         ' feed source, and SourceID holds the library source ID kept in the cell Tag. Values are
         ' quoted through moGlobalGen.QuotedString before being joined into the expression.
         sWhrClause = " Name =" & moGlobalGen.QuotedString(grdFeedLibrary.Rows(iCount).Cells(msCol_FeedName).Value, False) & _
            " AND Mill_ID = " & moGlobalGen.QuotedString(grdFeedLibrary.Rows(iCount).Cells(msCol_FeedSource).Value, False) & _
            " AND SourceID = " & moGlobalGen.QuotedString(grdFeedLibrary.Rows(iCount).Cells(msCol_SourceID).Tag, False)
         drFeed = moFeedToGetFromFeedLibrary.Select(sWhrClause)
         If drFeed Is Nothing = False Then
            If drFeed.Length > 0 Then
               ' Only the first matching key row is deleted, so a feed added twice keeps one entry
               ' per remaining selection.
               drFeed(0).Delete()
            End If
         End If
         End If

         ' The grid row goes last, because the matching above reads CurrentRow's cells.
         grdSelectedFeeds.Rows.Remove(grdSelectedFeeds.CurrentRow)
         SetCounterStatus()
         ApplyColorSettings(grdFeedLibrary)
      Catch ex As Exception
         moException.HandleException(ex)
      End Try
   End Sub
#End Region

   ''' <summary>
   ''' Must run before any other method of this part, because every Catch calls moException and
   ''' DeleteGridRow needs moGlobalGen.
   ''' </summary>
   Private Sub InitializeCommonObjects()
      moException = New PriroZo.cException
      moGlobalGen = New PriroZo.cGlobalGen
   End Sub

   ''' <summary>
   ''' Applies the shared grid colours and then the read-only column colours to oGrid. DeleteGridRow
   ''' calls it after restoring a library row so that the row is coloured again.
   ''' </summary>
   Private Sub ApplyColorSettings(ByRef oGrid As DataGridView)
      Dim oColorSetting As PriroZo.cColorSetting = New PriroZo.cColorSetting
      Try
         oColorSetting.ApplyColorSetting_ForGrid(oGrid)
         oColorSetting.ApplyColorSettings_ForReadOnlyColumn(oGrid)
      Catch ex As Exception
         moException.HandleException(ex)
      Finally
         oColorSetting = Nothing
      End Try
   End Sub

   ''' <summary>
   ''' Library grid: the "+" button column (Select), then name, source ID, type and library source,
   ''' all read-only, and the hidden index of the feed in moFeedsFromLibrary.
   ''' </summary>
   Private Sub AddColumnsToFeedFromLibraryGrid()
      Dim TextCol As DataGridViewTextBoxColumn = Nothing
      Dim ButtonCol As DataGridViewButtonColumn = Nothing
      ' These three arrays run in parallel: entry i of each gives the name, header and fill weight
      ' of one text column, so they must keep the same length and order.
      Dim sColNames() As String = {msCol_FeedName, msCol_SourceID, msCol_FeedType, msCol_FeedSource, msCol_FeedIndex}
      Dim sHeaders() As String = {GetLangString(8), GetLangString(9), GetLangString(4), GetLangString(98), ""}
      ' Type and source share one weight; the hidden index column gets a small fixed weight of 20.
      Dim iWeights() As Integer = {miWidth_Feedname, miWidth_SourceID, miWidth_FeedTypeMillID, miWidth_FeedTypeMillID, 20}
      Dim iCol As Integer
      Try
         grdFeedLibrary.Columns.Clear()
         ButtonCol = New DataGridViewButtonColumn
         With ButtonCol
            .Name = msCol_Select
            .HeaderText = GetLangString(7)
            .FlatStyle = FlatStyle.Popup
            .FillWeight = miWidth_SelectRemove
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
         End With
         grdFeedLibrary.Columns.Add(ButtonCol)

         For iCol = 0 To sColNames.Length - 1
            TextCol = New DataGridViewTextBoxColumn
            With TextCol
               .Name = sColNames(iCol)
               .HeaderText = sHeaders(iCol)
               .FillWeight = iWeights(iCol)
               .ReadOnly = True
               ' Only the feed index column is hidden, which is also why its header is "".
               .Visible = (sColNames(iCol) <> msCol_FeedIndex)
               .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            grdFeedLibrary.Columns.Add(TextCol)
         Next
      Catch ex As Exception
         moException.HandleException(ex)
      Finally
         TextCol = Nothing
      End Try
   End Sub

   ''' <summary>
   ''' Adds library feed iFeedIndex of moFeedsFromLibrary as a row of the library grid. The
   ''' SourceID Tag keeps the library source ID for DeleteGridRow.
   ''' </summary>
   Private Sub AssignFeedToGrd(ByVal iFeedIndex As Integer)
      Try
         ' Rows.Add() returns the new row's index, so the With block fills the row that was just
         ' created.
         With grdFeedLibrary.Rows(grdFeedLibrary.Rows.Add())
            .Cells(msCol_FeedName).Value = moFeedsFromLibrary.FeedName(iFeedIndex)
            .Cells(msCol_SourceID).Value = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
            .Cells(msCol_SourceID).Tag = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
            .Cells(msCol_FeedType).Value = moFeedsFromLibrary.FeedType(iFeedIndex)
            .Cells(msCol_FeedSource).Value = moFeedsFromLibrary.FeedSource(iFeedIndex)
            ' Storing the index lets later code map a grid row back to moFeedsFromLibrary after
            ' sorting changes the row order.
            .Cells(msCol_FeedIndex).Value = iFeedIndex
         End With
      Catch ex As Exception
         moException.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Adds library feed iFeedIndex (library grid row iRowIndex) to the selected grid under the
   ''' default mill. The Tags keep the library name, source ID and mill, by which
   ''' ValidateSelectedGrids finds the feed again; the same keys go into moFeedToGetFromFeedLibrary,
   ''' which limits the library read (Name, SourceID, Source) and which DeleteGridRow searches
   ''' (Name, Mill_ID, SourceID).
   ''' </summary>
   Private Sub AssignFeedToMasterGrd(ByVal iFeedIndex As Integer, ByVal iRowIndex As Integer)
      Dim oRow As DataRow = Nothing
      Try
         ' The key table is created lazily on the first feed added, with four untyped columns, and
         ' then reused for all later additions.
         If moFeedToGetFromFeedLibrary Is Nothing Then
            moFeedToGetFromFeedLibrary = New DataTable
            moFeedToGetFromFeedLibrary.Columns.Add("Name")
            moFeedToGetFromFeedLibrary.Columns.Add("SourceID")
            moFeedToGetFromFeedLibrary.Columns.Add("Mill_ID")
            moFeedToGetFromFeedLibrary.Columns.Add("Source")
         End If
         oRow = moFeedToGetFromFeedLibrary.NewRow
         oRow("Name") = moFeedsFromLibrary.FeedName(iFeedIndex)
         oRow("SourceID") = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
         ' Mill_ID and Source both take the library feed source, not its mill ID. DeleteGridRow's
         ' filter on Mill_ID relies on this.
         oRow("Mill_ID") = moFeedsFromLibrary.FeedSource(iFeedIndex)
         oRow("Source") = moFeedsFromLibrary.FeedSource(iFeedIndex)
         moFeedToGetFromFeedLibrary.Rows.Add(oRow)

         With grdSelectedFeeds.Rows(grdSelectedFeeds.Rows.Add())
            .Cells(msCol_FeedName).Value = moFeedsFromLibrary.FeedName(iFeedIndex)
            .Cells(msCol_FeedName).Tag = moFeedsFromLibrary.FeedName(iFeedIndex)
            .Cells(msCol_SourceID).Value = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
            .Cells(msCol_SourceID).Tag = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
            ' With no default mill the mill cell stays empty. The Tag still keeps the library's
            ' own mill ID, so the origin is never lost.
            If msDefaultMill <> "" Then .Cells(msCol_MillID).Value = msDefaultMill
            .Cells(msCol_MillID).Tag = moFeedsFromLibrary.FeedMillID(iFeedIndex)
            .Cells(msCol_FeedIndex).Value = iFeedIndex
            ' iRowIndex is the library grid row, which differs from iFeedIndex once the library
            ' grid is filtered or sorted.
            .Cells("FeedLibraryIndex").Value = iRowIndex
            .Cells(msCol_FeedSource).Value = moFeedsFromLibrary.FeedSource(iFeedIndex)
         End With
         ' Buttons and counter are refreshed after the row is in place, so the first added feed
         ' switches the buttons to their import state.
         SetButtonStatus()
         SetCounterStatus()
      Catch ex As Exception
         moException.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Sets the captions of the screen from the language file.
   ''' </summary>
   Private Sub LoadFromLangFile()
      ' Each caption comes from a numeric language key. An exception on one stops the captions
      ' after it from being set, and the error is reported.
      Try
         Me.Text = GetLangString(230)
         grpFeedLibraryFeeds.Text = GetLangString(1000)
         grpSelectedFeeds.Text = GetLangString(1001)
         grpSelectCriteria.Text = GetLangString(951)
         lblFeedType.Text = GetLangString(4)
         lblSearchFor.Text = GetLangString(953)
         lblFeedLibrary.Text = GetLangString(578)
         lblStatus.Text = GetLangString(73)
      Catch ex As Exception
         moException.HandleException(ex)
      End Try
   End Sub

End Class
