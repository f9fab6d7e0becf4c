' Checks the feeds picked from a feed library grid and moves them into the master feedbank, along
' with helpers that set up the form and its grids. ValidateSelectedGrids loads the master feed
' list into moFeedFromMaster only once and reads library details for the selected rows into a
' local feed object. For each grid row it then decides whether to import the feed, skip it, log it
' or ask the user about a duplicate. Plain feeds are written through SetFeedDataForMasterFeedbank
' and SaveFeedDetails, while composites are queued in two DataTables owned by the caller. The row
' Tag "NT" carries prompt state between calls, and the remaining routines reset library markers,
' show the selection count, set window properties and scale column widths.
Imports System.IO
Imports System.data.OleDb
Imports PriroZo
Imports LanriVex


Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

#Region "FEED LIBRARY GRID COLUMNS"
#End Region

#Region " SELECTED FEEDS GRID COLUMNS"
#End Region

#Region "Feed Form Properties"
#End Region

#Region "VALIDATING FEED FOR IMPORTING IN MFB"



    ''' <summary>
    ''' Returns the bSuccess of the last row reached, forced to False when nothing was written and
    ''' on any exception. Through its ByRef parameters it creates and fills the two composite tables
    ''' if they are Nothing, sets bUpdate to True when a feed is saved or queued (it never resets
    ''' it), and reports whether the last row took the duplicate Yes path.
    ''' </summary>
    Private Function ValidateSelectedGrids(ByRef oCompositeDataToGetFromLibrary As DataTable,
                                           ByRef oCompositeDataToImportInMFB As DataTable,
                                           ByRef bUpdate As Boolean,
                                           ByRef bShowStatusAfterDuplicate As Boolean) As Boolean
        Dim bSuccess As Boolean = False
        Dim bImportFeed As Boolean

        Dim iGridRow As Integer
        Dim iFeedIndex As Integer
        Dim sFeedName As String
        Dim sDuplicateFeedMessage As String
        Dim iFeedIndex_Master As Integer
        Dim bDatabaseOperationsSuccessful As Boolean
        Dim oFeed As cFeed_Master
        Dim oCompositeFromMaster As cComposite_Master
        Dim oCompositeFeedRows() As DataRow
        Dim sQuery As String
        Dim iCompositeDatasTableRowIndex As Integer
        Dim sRemovedNutrientNames As String

        iFeedIndex_Master = 0
        Dim iDuplicateFeedIndexInMasterFeedBank As Integer = 0
        iGridRow = 0
        sFeedName = ""
        sDuplicateFeedMessage = ""
        bDatabaseOperationsSuccessful = True
        oFeed = Nothing
        oCompositeFromMaster = Nothing
        iCompositeDatasTableRowIndex = 0
        sQuery = ""
        oCompositeFeedRows = Nothing
        sRemovedNutrientNames = ""
        Try
            ' The master list is loaded once and kept in the form field, so later calls reuse it
            ' and see the feeds saved by earlier rows.
            If moFeedFromMaster Is Nothing Then
                moFeedFromMaster = New cFeed_Master()
                moFeedFromMaster.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                moFeedFromMaster.GetFeedDetails()
            End If

            ' Committing the pending edit makes the loop read the value just typed into the
            ' current cell rather than the old one.
            If grdSelectedFeeds.IsCurrentRowDirty Then
                grdSelectedFeeds.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            ' Loads feedbank defaults up front; SetFeedDataForMasterFeedbank reads
            ' LockedFor_Editing from them.
            cFeedbankSettings.GetDefaultSettings()

            'Get Feed Details from Feed Library Table
            oFeed = New cFeed_Master()
            ' Chemical components are requested because the General_DM test and
            ' CheckComponentValues below read them.
            oFeed.IsChemicalComponentRequired = True
            oFeed.JALNENEXLibraryPath = lblSelectFeeLibrary.Text
            oFeed.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromFeedLibrary
            oFeed.FeedsDataToGetFeeds = moFeedToGetFromFeedLibrary
            oFeed.GetFeedDetails() 'Get Feed Details from Feed Library Table


            'First Check if the feed exists in the Master database
            'If not, Add it to the database and also add the chemical composition
            'If it exists, check if it is edited or not
            'if edited, add the edited feed in the composite data file

            For iGridRow = 0 To grdSelectedFeeds.RowCount - 1

                'Initialise for each id
                bImportFeed = False
                ' Flags are reset for every row, so the values left at the end describe only the
                ' last row handled.
                bSuccess = False
                bShowStatusAfterDuplicate = False

                With grdSelectedFeeds.Rows(iGridRow)
                    'safety check.get feed details only if  ValidateGrdRow is true. Else it can trigger duplicate mesage again.
                    If ValidateGrdRow(iGridRow) Then

                        ' AddFeed is keyed by the cell Tags, which hold the library keys, while
                        ' the master lookup below uses the displayed Values, which the user may
                        ' have edited.
                        iFeedIndex = CInt(.Cells(msCol_FeedIndex).Value)
                        sFeedName = "" & .Cells(msCol_FeedName).Value
                        oFeed.AddFeed(iFeedIndex,
                                            .Cells(msCol_FeedName).Tag,
                                            .Cells(msCol_SourceID).Tag,
                                            .Cells(msCol_MillID).Tag)

                        ' A master feed only counts as the same feed when name, mill ID and source
                        ' ID all match.
                        sQuery = " WHERE Name=" & moGlobalGen.QuotedString(sFeedName, False) &
                                    " AND Mill_ID=" & moGlobalGen.QuotedString("" & .Cells(msCol_MillID).Value, False) &
                                    " AND SourceID=" & moGlobalGen.QuotedString("" & .Cells(msCol_SourceID).Value, False)

                        ' In VB And binds tighter than Or, so this reads (not composite And
                        ' General_DM <> 0) Or composite: composites always pass, and a plain feed
                        ' with zero dry matter goes to the not-found log.
                        If ((oFeed.FeedType(iFeedIndex) <> "Composite") _
                        And (oFeed.FeedChemicalComponent(iFeedIndex).General_DM <> 0) _
                        Or (oFeed.FeedType(iFeedIndex) = "Composite")) Then

                            'Set Feed Composition if Feed With Given Name does not exist in the Feedbank
                            If Not (moFeedFromMaster.IsFeedsAvailable(sQuery, 0)) Then
                                'Feed with the given name does not exist in the Feedbank
                                'Set Feed Composition
                                bImportFeed = True
                                ' -1 marks a feed that is new to the master list; it is appended
                                ' before its data is set below.
                                iFeedIndex_Master = -1
                            Else
                                ' IsFeedExits fills iFeedIndex_Master with the matching position;
                                ' the user is asked only when that index is 0 or more.
                                If (moFeedFromMaster.IsFeedExits(sFeedName,
                                                                 .Cells(msCol_MillID).Value,
                                                                 .Cells(msCol_SourceID).Value,
                                                                 iFeedIndex_Master)) Then

                                    If iFeedIndex_Master > -1 Then
                                        'Same named feeds exist in library, with different mill

                                        If "" & grdSelectedFeeds.Rows(iGridRow).Tag <> "NT" Then
                                            sDuplicateFeedMessage = mGlobal.GetLangString(253) &
                                                    Space(1) & sFeedName & " - " &
                                                    grdSelectedFeeds.Rows(iGridRow).Cells(msCol_MillID).Value & " - " &
                                                    grdSelectedFeeds.Rows(iGridRow).Cells(msCol_FeedName).Value & " - " &
                                                    grdSelectedFeeds.Rows(iGridRow).Cells(msCol_FeedSource).Value & " " &
                                                    mGlobal.GetLangString(254) & vbNewLine & mGlobal.GetLangString(786)
                                            ' On Yes the name cell is opened for editing and
                                            ' bImportFeed stays True, so the import block below
                                            ' still runs for this row; clearing
                                            ' bDatabaseOperationsSuccessful keeps the grid from
                                            ' being cleared after the loop.
                                            If (MessageBox.Show(sDuplicateFeedMessage,
                                                            mGlobal.gsMessageBox_Title,
                                                            MessageBoxButtons.YesNo,
                                                            MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                                                bImportFeed = True
                                                grdSelectedFeeds.Rows(iGridRow).Cells(msCol_FeedName).Selected = True
                                                grdSelectedFeeds.BeginEdit(True)
                                                grdSelectedFeeds.Rows(iGridRow).Tag = "NT"
                                                bShowStatusAfterDuplicate = True
                                                bSuccess = False
                                                bDatabaseOperationsSuccessful = False
                                            Else
                                                ' On No the row counts as handled but is not
                                                ' imported.
                                                bShowStatusAfterDuplicate = False
                                                bSuccess = True
                                                bImportFeed = False
                                                grdSelectedFeeds.Rows(iGridRow).Tag = "NT"
                                            End If
                                        Else
                                            bImportFeed = False
                                        End If

                                    End If

                                End If

                            End If

                            If bImportFeed = True Then
                                If oFeed.FeedType(iFeedIndex) <> "Composite" Then 'NO Need for checking feed nutriet info check in case of composite.Feed library library compsite will be not contain any nutreients details.
                                    'check all feeds have at least has  nutrient values associated with them.
                                    'Return false if no feed nutrient associated with a feed.
                                    If CheckComponentValues(oFeed.FeedChemicalComponent(iFeedIndex)) Then
                                        ' A new feed is first added to the master list; the
                                        ' following calls write into the slot named by
                                        ' iFeedIndex_Master.
                                        If iFeedIndex_Master = -1 Then
                                            moFeedFromMaster.AddFeed(iFeedIndex_Master,
                                                                    sFeedName,
                                                                    moGlobalGen.QuotedString("" & .Cells(msCol_SourceID).Value, False),
                                                                     "" & .Cells(msCol_MillID).Value)
                                        End If
                                        'set feed data for master feedbank
                                        SetFeedDataForMasterFeedbank(iFeedIndex_Master, iGridRow, oFeed)
                                        ' Saving right after each feed means a later row's master
                                        ' lookup already sees this feed.
                                        moFeedFromMaster.SaveFeedDetails()
                                        bSuccess = True
                                        ' False here means something was written, which stops the
                                        ' selected grid from being cleared after the loop.
                                        bDatabaseOperationsSuccessful = False
                                        bUpdate = True
                                    Else
                                        bImportFeed = False
                                        WriteFeedWithIncorrectNutrientValues(oFeed.FeedName(iFeedIndex), oFeed.FeedSourceID(iFeedIndex))
                                        bSuccess = True
                                    End If
                                Else
                                    'in case of composite.bImport feeds is true.So composite will be imported but no insert of nutrient value check in master library bank.
                                    If iFeedIndex_Master > -1 Then
                                        ' A composite that already exists in the master list is
                                        ' flagged as edited instead of being added again.
                                        moFeedFromMaster.IsFeedEdited(iFeedIndex_Master) = True
                                    End If
                                    Dim oNewRowComposite As DataRow = Nothing
                                    'Fill up the composite data
                                    If oCompositeDataToGetFromLibrary Is Nothing Then

                                        ' The library-side table is built once per call chain: the
                                        ' composite clone schema plus RowIndex and Source columns.
                                        oCompositeFromMaster = New cComposite_Master
                                        oCompositeDataToGetFromLibrary = oCompositeFromMaster.GetCloneTableForComposite()
                                        oCompositeDataToGetFromLibrary.Columns.Add("RowIndex")
                                        oCompositeDataToGetFromLibrary.Columns.Add("Source")

                                    End If

                                    If oCompositeDataToImportInMFB Is Nothing Then
                                        ' The import table is a clone of the library table, so
                                        ' both share the same columns, including the two added
                                        ' ones.
                                        oCompositeDataToImportInMFB = oCompositeDataToGetFromLibrary.Clone
                                    End If
                                    'for composite, bimport feeds is true so composit data or composite feed details
                                    'are imported in to master feed bank
                                    If oCompositeDataToGetFromLibrary IsNot Nothing Then
                                        ' Values are written by position (0 name, 1 mill, 2
                                        ' source, 3 running index, 4 source label), so this
                                        ' depends on the clone table's column order.
                                        oNewRowComposite = oCompositeDataToGetFromLibrary.NewRow()
                                        oNewRowComposite(0) = .Cells(msCol_FeedName).Tag
                                        oNewRowComposite(2) = .Cells(msCol_SourceID).Tag
                                        oNewRowComposite(1) = .Cells(msCol_MillID).Tag
                                        oNewRowComposite(3) = iCompositeDatasTableRowIndex
                                        oNewRowComposite(4) = "" & .Cells(msCol_FeedSource).Value
                                        oCompositeDataToGetFromLibrary.Rows.Add(oNewRowComposite)
                                    End If

                                    'for composite, bimport feeds is true so composit data or composite feed details
                                    'are imported in to master feed bank
                                    If oCompositeDataToImportInMFB IsNot Nothing Then
                                        oNewRowComposite = oCompositeDataToImportInMFB.NewRow()
                                        oNewRowComposite(0) = .Cells(msCol_FeedName).Tag
                                        oNewRowComposite(2) = .Cells(msCol_SourceID).Tag
                                        ' Unlike the library row, the mill comes from the
                                        ' displayed Value rather than the Tag, so an edited mill
                                        ' ID reaches the master feedbank while the library keeps
                                        ' the original key.
                                        oNewRowComposite(1) = .Cells(msCol_MillID).Value
                                        ' The same running index links the matching rows of the
                                        ' two tables: the first composite gets 0 in both, the
                                        ' second gets 1.
                                        oNewRowComposite(3) = iCompositeDatasTableRowIndex
                                        oNewRowComposite(4) = "" & .Cells(msCol_FeedSource).Value
                                        oCompositeDataToImportInMFB.Rows.Add(oNewRowComposite)
                                        bDatabaseOperationsSuccessful = False
                                        bSuccess = True
                                        bUpdate = True
                                    End If
                                    If bSuccess Then
                                        iCompositeDatasTableRowIndex = iCompositeDatasTableRowIndex + 1
                                    End If

                                End If
                            End If
                        Else
                            bImportFeed = False
                            ' Feeds that fail the dry matter test are logged and counted as
                            ' handled, without touching the master list.
                            WriteNotFoundEntriesToLog(oFeed.FeedName(iFeedIndex), oFeed.FeedSourceID(iFeedIndex))
                            bSuccess = True
                        End If

                    Else
                        Exit For
                    End If
                End With

            Next
            ' If the flag is still True, no row was saved, queued or sent back for editing (for
            ' example, all rows were logged or skipped, or the loop stopped on the first row); the
            ' selection is then cleared and False is returned.
            If bDatabaseOperationsSuccessful Then
                ClearSelectedFeeds()
                bSuccess = False
            End If

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' Runs on both the normal and the exception path, so the function always returns the
            ' current bSuccess.
            ValidateSelectedGrids = bSuccess
        End Try
    End Function
    ''' <summary>
    ''' Copies one library feed into master slot iMasterFeedIndex. Name, mill and source come from
    ''' the grid's displayed values, and every other field comes from the library object, so the
    ''' caller must already have loaded its details.
    ''' </summary>
    Private Sub SetFeedDataForMasterFeedbank(ByVal iMasterFeedIndex As Integer,
                                             ByVal iGrdRowIndex As Integer,
                                             ByVal oFeedFromLibrary As LanriVex.cFeed_Master)
        Dim iLibraryFeedIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Try
            With grdSelectedFeeds.Rows(iGrdRowIndex)
                ' Registers this row's feed in the library object through iLibraryFeedIndex, which
                ' then picks the library values read below.
                oFeedFromLibrary.AddFeed(iLibraryFeedIndex,
                                         .Cells(msCol_FeedName).Tag,
                                         .Cells(msCol_SourceID).Tag,
                                         .Cells(msCol_MillID).Tag)
                moFeedFromMaster.IsFeedEdited(iMasterFeedIndex) = True
                ' Displayed values are used so that an edit made after the duplicate prompt is
                ' what gets stored.
                moFeedFromMaster.FeedName(iMasterFeedIndex) = CStr(.Cells(msCol_FeedName).Value)
                moFeedFromMaster.FeedMillID(iMasterFeedIndex) = CStr(.Cells(msCol_MillID).Value)
                moFeedFromMaster.FeedSourceID(iMasterFeedIndex) = CStr(.Cells(msCol_SourceID).Value)

                ' The master price is kept in English units, so it is converted only when the
                ' current unit is not English_Label; both branches stamp today's date.
                If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                    moFeedFromMaster.FeedPrice(iMasterFeedIndex) = oFeedFromLibrary.FeedPrice(iLibraryFeedIndex)
                    moFeedFromMaster.PriceLastEditedOn(iMasterFeedIndex) = Now.Date
                Else
                    'Convert to english unit since master feed details are in english units
                    moFeedFromMaster.FeedPrice(iMasterFeedIndex) =
                                 oFeedFromLibrary.ConvertValueToEnglishUnit(
                                                oFeedFromLibrary.FeedPrice(iLibraryFeedIndex),
                                                LanriVex.mGlobal.ConverionFor.ForPrice)
                    moFeedFromMaster.PriceLastEditedOn(iMasterFeedIndex) = Now.Date
                End If
                moFeedFromMaster.LastEditedOn(iMasterFeedIndex) = Now.Date

                moFeedFromMaster.FeedType(iMasterFeedIndex) = oFeedFromLibrary.FeedType(iLibraryFeedIndex)
                ' Settings are fetched again only if they have not been loaded yet.
                If cFeedbankSettings.IsDefaultFeedbankSettingsFetched = False Then
                    cFeedbankSettings.GetDefaultSettings()
                End If
                ' When LockedFor_Editing is True, the feed is marked not locked and gets a
                ' one-space password; otherwise it is marked locked and the password is left
                ' unchanged.
                If cFeedbankSettings.LockedFor_Editing = True Then
                    moFeedFromMaster.IsFeedLockedForEditing(iMasterFeedIndex) = False
                    moFeedFromMaster.FeedPassword(iMasterFeedIndex) = " "
                Else
                    moFeedFromMaster.IsFeedLockedForEditing(iMasterFeedIndex) = True
                End If
                moFeedFromMaster.IsFeedPurchased(iMasterFeedIndex) = oFeedFromLibrary.IsFeedPurchased(iLibraryFeedIndex)
                ' A blank or whitespace-only note is stored as a single space rather than as an
                ' empty string.
                If oFeedFromLibrary.FeedNote(iLibraryFeedIndex).Trim() = "" Then
                    moFeedFromMaster.FeedNote(iMasterFeedIndex) = Space(1)
                Else
                    moFeedFromMaster.FeedNote(iMasterFeedIndex) = oFeedFromLibrary.FeedNote(iLibraryFeedIndex)
                End If
                moFeedFromMaster.AMTSID(iMasterFeedIndex) = oFeedFromLibrary.AMTSID(iLibraryFeedIndex)
                moFeedFromMaster.FeedLab(iMasterFeedIndex) = oFeedFromLibrary.FeedLab(iLibraryFeedIndex)
                moFeedFromMaster.FeedLabSampleID(iMasterFeedIndex) = oFeedFromLibrary.FeedLabSampleID(iLibraryFeedIndex)
                moFeedFromMaster.SampleSubmissionDate(iMasterFeedIndex) = oFeedFromLibrary.SampleSubmissionDate(iLibraryFeedIndex)
                moFeedFromMaster.TAG_ID(iMasterFeedIndex) = oFeedFromLibrary.TAG_ID(iLibraryFeedIndex)
                moFeedFromMaster.ALT_ID_1(iMasterFeedIndex) = oFeedFromLibrary.ALT_ID_1(iLibraryFeedIndex)
                moFeedFromMaster.ALT_ID_2(iMasterFeedIndex) = oFeedFromLibrary.ALT_ID_2(iLibraryFeedIndex)
                moFeedFromMaster.ALT_ID_3(iMasterFeedIndex) = oFeedFromLibrary.ALT_ID_3(iLibraryFeedIndex)
                moFeedFromMaster.ALT_ID_4(iMasterFeedIndex) = oFeedFromLibrary.ALT_ID_4(iLibraryFeedIndex)
                moFeedFromMaster.ALT_ID_4(iMasterFeedIndex) = oFeedFromLibrary.ALT_ID_4(iLibraryFeedIndex)
                moFeedFromMaster.ProductType(iMasterFeedIndex) = oFeedFromLibrary.ProductType(iLibraryFeedIndex)
                moFeedFromMaster.JALNENEX_Name(iMasterFeedIndex) = oFeedFromLibrary.JALNENEX_Name(iLibraryFeedIndex)
                moFeedFromMaster.JALNENEX_CreateDate(iMasterFeedIndex) = oFeedFromLibrary.JALNENEX_CreateDate(iLibraryFeedIndex)
                ' The chemical component object from the library feed is assigned last, carrying
                ' the nutrient values that CheckComponentValues accepted.
                moFeedFromMaster.FeedChemicalComponent(iMasterFeedIndex) = oFeedFromLibrary.FeedChemicalComponent(iLibraryFeedIndex)

            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region


#Region "SET DEFAULT PROPERTIES OF GRIDS"


    ''' <summary>
    ''' Returns every library row to the unselected state: clears its Tag and sets the Select cell
    ''' back to "+".
    ''' </summary>
    Private Sub SetFeedLibraryFeedsToOriginalState()
        Dim i As Integer
        Try
            For i = 0 To grdFeedLibrary.RowCount - 1
                If i <> -1 Then
                    grdFeedLibrary.Rows(i).Tag = ""
                    grdFeedLibrary.Rows(i).Cells(msCol_Select).Value = "+"
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

#Region "SET FORM PROPERTIES"


    ''' <summary>
    ''' For example, three selected rows show "(3) " followed by language string 307; an empty grid
    ''' shows string 308.
    ''' </summary>
    Private Sub SetCounterStatus()
        Try

            If grdSelectedFeeds.RowCount > 0 Then
                lblStatus.Text = "(" & grdSelectedFeeds.RowCount & ") " & mGlobal.GetLangString(307)
            Else
                lblStatus.Text = mGlobal.GetLangString(308)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Sets the minimum size from the form's width and height fields, opens the form maximized and
    ''' centred, reuses the main screen's icon, and hides the minimize button.
    ''' </summary>
    Private Sub SetFormProperties()
        Dim oMinFormsize As Size
        Try
            oMinFormsize = New Size(miForm_MinWidth, miForm_MinHeight)
            Me.MinimumSize = oMinFormsize
            StartPosition = FormStartPosition.CenterScreen
            WindowState = FormWindowState.Maximized

            Me.Icon = frmMainScreen.Icon
            MinimizeBox = False

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "SET COLUMN HEADER TEXT AND WIDTH"


    ''' <summary>
    ''' Scales the known columns in proportion to the grid width, leaving column 0 and any column
    ''' with another name unchanged.
    ''' </summary>
    Private Sub SetColWidth(ByRef grdToSetColWidth As DataGridView)
        Dim iColWidthCount As Integer
        Dim sColName As String
        Dim iColCount As Integer
        Dim iCol As Integer
        Dim nWidthCorrection As Single
        Try

            ' A grid with no columns is left untouched.
            If grdToSetColWidth.ColumnCount > 0 Then
                iColWidthCount = 0
                ' Column 0's width is taken out of the total so that only the scaled columns share
                ' the space.
                iColCount = grdToSetColWidth.Columns(0).Width

                'Find out the total width
                iColWidthCount = grdToSetColWidth.Width
                iColWidthCount = iColWidthCount - iColCount

                'get width correction value so that total scale should match with the total form width
                If iColWidthCount > miForm_MinWidth Then
                    ' For example, a grid 1200 wide with a 50-wide first column leaves 1150; with
                    ' a minimum width of 800 the correction is 800/1150 ≈ 0.696, so a base width
                    ' of 200 becomes about 339. When the remaining width is at or below the
                    ' minimum, the correction is 0 and the base widths are used.
                    nWidthCorrection = miForm_MinWidth / iColWidthCount
                Else
                    nWidthCorrection = 0
                End If

                ' Starts at 1 to match the exclusion of column 0 above.
                For iCol = 1 To grdToSetColWidth.Columns.Count - 1

                    sColName = grdToSetColWidth.Columns(iCol).Name

                    Select Case sColName
                        Case msCol_FeedName
                            ' The Single result is assigned to the Integer Width, so it is rounded
                            ' to a whole pixel.
                            grdToSetColWidth.Columns(iCol).Width = miWidth_Feedname + (miWidth_Feedname * nWidthCorrection)
                        Case msCol_FeedType, msCol_MillID
                            grdToSetColWidth.Columns(iCol).Width = miWidth_FeedTypeMillID + (miWidth_FeedTypeMillID * nWidthCorrection)
                        Case msCol_SourceID
                            grdToSetColWidth.Columns(iCol).Width = miWidth_SourceID + (miWidth_SourceID * nWidthCorrection)
                        Case msCol_Remove, msCol_Select
                            grdToSetColWidth.Columns(iCol).Width = miWidth_SelectRemove + (miWidth_SelectRemove * nWidthCorrection)
                    End Select
                Next
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


#End Region


End Class
