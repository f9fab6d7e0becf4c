' Lets the user build feed lists from the master feedbank, open existing .dat feed-list files,
' step through them, and edit, save and delete them. GetMasterFeedsData fetches master feeds using
' the feed type, mill and search text, and LoadMasterFeeds draws them; btnAddFeedToFeedList_Click
' copies ticked rows into grdFeedDetails. ValidateSelectedFeedList parses opened files into
' moDT_FeedList (one numbered row per file) and moDT_FeedListData (one row per feed, tied to its
' file by FeedListNo), and LoadFeedListData shows the list at position miFeedListCount.
' SaveFeedList writes the grid through moMasterFeeds and then refreshes those cached tables. The
' event handlers share the flags mbDataloading, mbChangesMade and mbNewFeedList, and
' InitializeCommonObjects must run first because nearly every method reports errors through
' moException.
#Region "Imports Statements"

Imports PriroZo
Imports PriroZo.cException
Imports PriroZo.cGlobalGen
Imports LanriVex
Imports LanriVex.cComposite_Master
Imports LanriVex.cComposite_Details
Imports LanriVex.cComposite_FeedDetails
Imports LanriVex.cFeed_Master
Imports LanriVex.cFeed

#End Region

Public Class frmFeeedList

#Region "Variable Declarations"

#Region "Common Variable Declarations"

    ''' <summary>
    ''' Column names shared by grdMasterFeedbank, grdFeedDetails and the columns of
    ''' moDT_FeedListData. Because the same key addresses a grid cell and a DataTable column, rows
    ''' are copied between them one to one; changing a value here renames both sides together.
    ''' </summary>
    Private Const msGridCol_FeedName As String = "FeedName"
    Private Const msGridCol_SourceID As String = "SourceID"
    Private Const msGridCol_MillID As String = "MillID"
    Private Const msGridCol_Select As String = "Select"
    Private Const msGridCol_FeedIndex As String = "FeedIndex"

#End Region

    Private msFeedFileName As String = ""

    ''' <summary>
    ''' Column names of moDT_FeedList. FeedListNo also appears in moDT_FeedListData and links each
    ''' feed row to the file it came from. The Select filters elsewhere spell "FeedListPath=" and
    ''' "FeedListNo=" literally, so those strings must keep matching these values.
    ''' </summary>
    Private Const msDTCol_FeedListNo = "FeedListNo"
    Private Const msDTCol_FeedListName = "FeedListName"
    Private Const msDTCol_FeedListPath = "FeedListPath"

    ''' <summary>
    ''' Every catch block in the form passes its exception to this object, so it has to be created
    ''' by InitializeCommonObjects before any other method runs.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' WithEvents wires moMasterFeeds_DisplayMessage to whichever instance the field holds.
    ''' GetMasterFeedsData replaces the instance on every search, so the handler follows the newest
    ''' one. SaveFeedList also uses this object for its clone table and for writing files.
    ''' </summary>
    Private WithEvents moMasterFeeds As LanriVex.cFeed_Master = Nothing

    ''' <summary>
    ''' Single-column table of mill IDs, rebuilt by FillMills each time it runs.
    ''' </summary>
    Private moMills As DataTable = Nothing

    ''' <summary>
    ''' Recreated by SetDefaultStatus. AssignFeedDataToScreen reads composite feed details from it
    ''' at a given index, and ChangesDone marks the composite at miCompIndex as edited.
    ''' </summary>
    Private WithEvents moMasterComposites As LanriVex.cComposite_Master = Nothing
    ''' <summary>
    ''' Kept equal to btnAccept.Enabled through ChangeStatus. The close prompt in
    ''' frmFeeedList_FormClosing and the confirm step in mnuCancel_Click depend on it.
    ''' </summary>
    Private mbChangesMade As Boolean = False
    Private mbNewComposite As Boolean = False
    ''' <summary>
    ''' Set by AssignFeedDataToScreen once it has appended the trailing read-only rows. While it is
    ''' True, btnAddFeedToFeedList_Click inserts new feeds two rows above the end so those rows stay
    ''' last.
    ''' </summary>
    Private mbTotalRowAdded As Boolean = False
    ''' <summary>
    ''' Row index where the most recent feed was inserted above the trailing rows.
    ''' </summary>
    Private miLastRowAdded As Integer = 0
    ''' <summary>
    ''' Zero-based composite position used by AssignCompositeDetailsOnNevigation and ChangesDone.
    ''' </summary>
    Private miCompIndex As Integer = 0

    ''' <summary>
    ''' Two-column table read by position: GetFeedPasswordLabel returns column 0 and GetFeedPassword
    ''' returns column 1. Its "Password" column is also the filter key.
    ''' </summary>
    Private moFeedPasswordLabels As DataTable = Nothing
    Private mbAllowKey As Boolean = False
    Private moCompDataToGet As DataTable = Nothing

    ''' <summary>
    ''' Both values are filled by GetDefaultMill. Both GetDefaultMill and FillMills walk
    ''' GetMills(True) from index 0, so miDefaultMillIndex lines up with the entries of
    ''' cboMillForMaster whenever the two calls return the same list. If no mill is flagged as
    ''' default, the index stays 0 and EnableDisableControls selects the first mill.
    ''' </summary>
    Private msDefaultMill As String = ""
    Private miDefaultMillIndex As Integer = 0

    ''' <summary>
    ''' Minimum window size applied by SetFormProperties; the form cannot be resized below 951 by
    ''' 688.
    ''' </summary>
    Const miForm_MinWidth = 951
    Const miForm_MinHeight = 688

    Private celWasEndEdit As DataGridViewCell
    Private mbESCPressedOnGrid As Boolean

    ''' <summary>
    ''' Source read by AssignFeedDataToGrd: feeds are addressed by index through FeedName,
    ''' FeedSourceID and FeedMillID.
    ''' </summary>
    Private Const msDefaultFeedLibrary As String = "FeedLibrary"
    Private WithEvents moFeedsFromLibrary As LanriVex.cFeed_Master = Nothing

    Private WithEvents moUserFeedbankFeeds As LanriVex.cFeed_UserFeedBank = Nothing

    ''' <summary>
    ''' One row per opened feed-list file, holding its number, file name and full path. Row position
    ''' in this table is the position that miFeedListCount and the navigation buttons use.
    ''' </summary>
    Private moDT_FeedList As System.Data.DataTable = Nothing
    ''' <summary>
    ''' One row per feed line read from a file or saved from the grid, tagged with the owning list's
    ''' FeedListNo. Rows of several files sit in the same table and are separated by filtering on
    ''' that number.
    ''' </summary>
    Private moDT_FeedListData As System.Data.DataTable = Nothing
    ''' <summary>
    ''' Number of lists currently held in moDT_FeedList. ValidateSelectedFeedList also uses it as
    ''' the counter that hands out FeedListNo values, so list numbers start at 1.
    ''' </summary>
    Private miTotalNoOfSelectedFeedlist As Integer
    ''' <summary>
    ''' Zero-based position of the list shown in grdFeedDetails. It is reset to 0 by btnFirst,
    ''' DeleteFeedList and btnSelectFile, and moved by btnNext and btnPrevious.
    ''' </summary>
    Private miFeedListCount As Integer = 0
    ''' <summary>
    ''' Starts True so that handlers firing while the form loads are skipped until frmFeeedList_Load
    ''' sets it to False. Only cboMillForMaster_SelectedIndexChanged tests it.
    ''' </summary>
    Private mbDataloading As Boolean = True

    ''' <summary>
    ''' True while the grid holds a list that has not been saved to any file yet. SaveFeedList uses
    ''' it to choose between rebuilding the cached tables and refreshing the current list's rows.
    ''' </summary>
    Private mbNewFeedList As Boolean = False
    ''' <summary>
    ''' Set by ProcessDialogKey for the key being processed, and read in its Finally block to decide
    ''' whether to close.
    ''' </summary>
    Private mbESCPressedOnForm As Boolean

#End Region

#Region "Common Functions and Subs"

    ''' <summary>
    ''' Called after each grid refill (LoadMasterFeeds, AssignFeedDataToScreen, LoadFeedListData and
    ''' the add button) so the new rows receive the grid colours and then the read-only column
    ''' colours. Failures are reported through moException and are not raised to the caller.
    ''' </summary>
    Private Sub ApplyColorSettings(ByRef oGrid As DataGridView)
        Dim oColoSetting As PriroZo.cColorSetting

        oColoSetting = New PriroZo.cColorSetting
        Try
            oColoSetting.ApplyColorSetting_ForGrid(oGrid)
            oColoSetting.ApplyColorSettings_ForReadOnlyColumn(oGrid)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oColoSetting = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks the Select column and stops at the first ticked row. EditedFormattedValue is read
    ''' instead of Value because, inside CellContentClick, the checkbox just clicked is still in
    ''' edit mode and its new state is not yet committed to Value. Returns False for an empty grid
    ''' or after an error.
    ''' </summary>
    Private Function IsAnotherRowSelected() As Boolean

        Dim iRowIndex As Integer
        Dim bFlag As Boolean

        iRowIndex = 0
        Try
            For iRowIndex = 0 To grdMasterFeedbank.RowCount - 1
                If grdMasterFeedbank.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                    bFlag = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            bFlag = False
            moException.HandleException(ex)
        Finally
            IsAnotherRowSelected = bFlag
        End Try

    End Function

    ''' <summary>
    ''' Shows the composite at miCompIndex and sets the four navigation buttons from its position.
    ''' Example with 3 composites: index 0 enables only Next and Last, index 1 enables all four, and
    ''' index 2 falls to the Else branch and enables only First and Previous. With a single
    ''' composite, index 0 meets the first test and disables all four.
    ''' </summary>
    Private Sub AssignCompositeDetailsOnNevigation()

        Dim iNoOfCompositesInMasterFeedbank As Integer
        iNoOfCompositesInMasterFeedbank = 0


        Try

            AssignDataToScreen(miCompIndex)

            EnableDisableControls(True)

            iNoOfCompositesInMasterFeedbank = moMasterComposites.NoOfCompositesInMasterFeedbank

            If miCompIndex = 0 And miCompIndex = (iNoOfCompositesInMasterFeedbank - 1) Then
                SetNavigationStatus(False, False, False, False)
            ElseIf miCompIndex = 0 And miCompIndex < (iNoOfCompositesInMasterFeedbank - 1) Then
                SetNavigationStatus(False, False, True, True)
            ElseIf miCompIndex > 0 And miCompIndex < (iNoOfCompositesInMasterFeedbank - 1) Then
                SetNavigationStatus(True, True, True, True)
            Else
                SetNavigationStatus(True, True, False, False)
            End If

            ' After navigating, New and Delete are offered and Cancel is not, and Accept is
            ' switched off because nothing has changed yet.
            SetMenuStatus(True, True, False)
            ChangeStatus(False)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The panel is always enabled so that each button's own Enabled value decides whether it
    ''' responds.
    ''' </summary>
    Private Sub SetNavigationStatus(ByVal bFirst As Boolean, ByVal bPrev As Boolean, ByVal bNext As Boolean, ByVal bLast As Boolean)

        Try

            pnlNavigation.Enabled = True

            btnFirst.Enabled = bFirst
            btnPrevious.Enabled = bPrev
            btnNext.Enabled = bNext
            btnLast.Enabled = bLast

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the feed-list grid's four columns after clearing any existing ones, so calling it
    ''' again does not duplicate them. Fill mode divides the width by the fill weights 50:190:80:90;
    ''' for example, FeedName receives 190/410, about 46 percent. Only the Select checkbox is
    ''' editable.
    ''' </summary>
    Private Sub AddColumnsToFeedListDataGrid()

        Dim oFeedSelect As DataGridViewCheckBoxColumn = Nothing
        Dim oFeedNameTextBox As DataGridViewTextBoxColumn = Nothing

        Try
            grdFeedDetails.Columns.Clear()

            oFeedSelect = New DataGridViewCheckBoxColumn()
            With oFeedSelect
                .Name = msGridCol_Select
                .HeaderText = GetLangString(7)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 50
            End With
            grdFeedDetails.Columns.Add(oFeedSelect)

            oFeedNameTextBox = Nothing
            oFeedNameTextBox = New DataGridViewTextBoxColumn()
            With oFeedNameTextBox
                .Name = msGridCol_FeedName
                .HeaderText = GetLangString(8)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 190
                .ReadOnly = True
            End With
            grdFeedDetails.Columns.Add(oFeedNameTextBox)

            oFeedNameTextBox = Nothing
            oFeedNameTextBox = New DataGridViewTextBoxColumn()
            With oFeedNameTextBox
                .Name = msGridCol_SourceID
                .HeaderText = GetLangString(9)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 80
                .ReadOnly = True
            End With
            grdFeedDetails.Columns.Add(oFeedNameTextBox)

            oFeedNameTextBox = Nothing
            oFeedNameTextBox = New DataGridViewTextBoxColumn()
            With oFeedNameTextBox
                .Name = msGridCol_MillID
                .HeaderText = GetLangString(93)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .ReadOnly = True
                ' MaxInputLength limits text typed into the cell editor; values assigned from code
                ' are not cut to 8 characters.
                .MaxInputLength = 8
            End With
            grdFeedDetails.Columns.Add(oFeedNameTextBox)
            oFeedNameTextBox = Nothing

            ' Rows can only be added or removed by the form's buttons and loaders, so the grid
            ' contents always come from code paths that SaveFeedList later writes out.
            grdFeedDetails.AllowUserToAddRows = False
            grdFeedDetails.AllowUserToOrderColumns = False
            grdFeedDetails.AllowUserToResizeRows = False
            grdFeedDetails.AllowUserToResizeColumns = False
            grdFeedDetails.AllowUserToDeleteRows = False

            grdFeedDetails.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            grdFeedDetails.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            grdFeedDetails.MultiSelect = False

            ' EditOnEnter puts a cell into edit mode as soon as it is entered, so a single click
            ' toggles a checkbox; this is why the handlers read EditedFormattedValue.
            grdFeedDetails.EditMode = DataGridViewEditMode.EditOnEnter

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen

        moMasterFeeds = New LanriVex.cFeed_Master
        moMasterComposites = New LanriVex.cComposite_Master
        moUserFeedbankFeeds = New LanriVex.cFeed_UserFeedBank

    End Sub

    Private Sub DestroyCommonObjects()

        moException = Nothing
        moGlobalGen = Nothing
        moMasterComposites = Nothing
        moMasterFeeds = Nothing
        moMills = Nothing
        moUserFeedbankFeeds = Nothing

    End Sub

    ''' <summary>
    ''' The text columns are sortable. Sorting changes row order but not the hidden FeedIndex cell,
    ''' which stores the feed's position inside moMasterFeeds. btnAddFeedToFeedList_Click reads that
    ''' cell so it picks the right feed however the user has sorted the grid.
    ''' </summary>
    Private Sub AddColumnsToMasterFeedGrid()
        'Adds the columns to the master feedbank grid

        Dim oCheckSelect As DataGridViewCheckBoxColumn = Nothing
        Dim oFeedNameTextBox As DataGridViewTextBoxColumn = Nothing
        Dim oSourceIDTextBox As DataGridViewTextBoxColumn = Nothing
        Dim oMillIDTextBox As DataGridViewTextBoxColumn = Nothing

        Try

            grdMasterFeedbank.Columns.Clear()

            oCheckSelect = New DataGridViewCheckBoxColumn()
            With oCheckSelect
                .Name = msGridCol_Select
                .HeaderText = GetLangString(7)
                .Width = 50

            End With
            grdMasterFeedbank.Columns.Add(oCheckSelect)


            oFeedNameTextBox = New DataGridViewTextBoxColumn()
            With oFeedNameTextBox
                .Name = msGridCol_FeedName
                .HeaderText = GetLangString(8)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 130
            End With
            grdMasterFeedbank.Columns.Add(oFeedNameTextBox)


            oSourceIDTextBox = New DataGridViewTextBoxColumn()
            With oSourceIDTextBox
                .Name = msGridCol_SourceID
                .HeaderText = GetLangString(9)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 65
            End With
            grdMasterFeedbank.Columns.Add(oSourceIDTextBox)

            oMillIDTextBox = New DataGridViewTextBoxColumn()
            With oMillIDTextBox
                .Name = msGridCol_MillID
                .HeaderText = GetLangString(93)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 75
            End With
            grdMasterFeedbank.Columns.Add(oMillIDTextBox)

            oMillIDTextBox = New DataGridViewTextBoxColumn()
            With oMillIDTextBox
                .Name = msGridCol_FeedIndex
                .HeaderText = GetLangString("Feed Index")
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 75
                .Visible = False
            End With
            grdMasterFeedbank.Columns.Add(oMillIDTextBox)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Builds filter tables from the screen and asks a new cFeed_Master for matching feeds. The
    ''' feed-type table gets a column and one row only when a specific type is chosen. When the
    ''' combo is blank or shows the first entry FillFeedTypes adds, the table stays without columns
    ''' or rows. Returns False on failure, and every caller then clears the master grid.
    ''' </summary>
    Private Function GetMasterFeedsData() As Boolean
        'Gets the feeds from master feedbank and loads grdMasterFeedbank

        Dim bResult As Boolean

        Dim oFeedTypes As System.Data.DataTable = Nothing
        Dim oMillIDs As System.Data.DataTable = Nothing
        Dim oRow As System.Data.DataRow = Nothing

        bResult = False

        Try
            oFeedTypes = New DataTable
            oMillIDs = New DataTable

            ' Concatenating with "" turns a Nothing Text into an empty string before Trim is
            ' called.
            If ("" & cboFeedTypes.Text).ToString.Trim <> "" And cboFeedTypes.Text <> GetLangString(100) Then   '"ALL"
                oFeedTypes.Columns.Add(New System.Data.DataColumn("FeedType"))

                oRow = oFeedTypes.NewRow

                ' Reverses the mapping in FillFeedTypes, turning the localized caption back into
                ' the uppercase type key. The two chains must list the same pairs. If the caption
                ' matches none of them, the row is still added with its value left unset.
                If cboFeedTypes.Text.Equals(GetLangString(813)) Then
                    oRow(0) = "COMPOSITE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(870)) Then
                    oRow(0) = "ADDITIVE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(871)) Then
                    oRow(0) = "AMINO ACID"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(872)) Then
                    oRow(0) = "ANIMAL PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(885)) Then
                    oRow(0) = "CALF LIQUID FEED"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(873)) Then
                    oRow(0) = "COMMERCIAL FAT"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(874)) Then
                    oRow(0) = "COMMERCIAL MIN/VIT"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(875)) Then
                    oRow(0) = "COMMERCIAL PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(876)) Then
                    oRow(0) = "ENERGY"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(104)) Then
                    oRow(0) = "FAT"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(877)) Then
                    oRow(0) = "GRAIN TYPE FORAGE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(878)) Then
                    oRow(0) = "HAY CROP FORAGE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(879)) Then
                    oRow(0) = "MIN/VIT"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(880)) Then
                    oRow(0) = "PLANT PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(881)) Then
                    oRow(0) = "TROPICAL ENERGY"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(882)) Then
                    oRow(0) = "TROPICAL GRAIN FORAGE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(883)) Then
                    oRow(0) = "TROPICAL HAY CROP FORAGE"
                ElseIf cboFeedTypes.Text.Equals(GetLangString(884)) Then
                    oRow(0) = "TROPICAL PROTEIN"
                End If

                oFeedTypes.Rows.Add(oRow)
            End If

            ' The mill filter uses the combo's text as-is; an empty combo leaves oMillIDs without
            ' columns or rows.
            If cboMillForMaster.Text <> "" Then

                oMillIDs.Columns.Add(New System.Data.DataColumn("Mill_ID"))
                oRow = oMillIDs.NewRow
                oRow("Mill_ID") = cboMillForMaster.Text

                oMillIDs.Rows.Add(oRow)
            End If

            moMasterFeeds = New cFeed_Master
            With moMasterFeeds
                .FeedSearchString = txtSearchFor.Text
                .FeedTypesToGetFeed = oFeedTypes
                .MillIDsToGetFeed = oMillIDs
                .SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                .IsChemicalComponentRequired = False

                ' bResult becomes True only when GetFeedDetails succeeds; an exception leaves it
                ' False without a message.
                If .GetFeedDetails Then bResult = True

            End With

        Catch ex As Exception
            bResult = False
        Finally
            GetMasterFeedsData = bResult
        End Try

    End Function

    ''' <summary>
    ''' Makes every master grid row visible again after a reload.
    ''' </summary>
    Private Sub MakeCompositeAsFeedInVisible()

        Dim iRowIndex As Integer
        Dim iCompNameIndex As Integer

        iRowIndex = 0
        iCompNameIndex = 0

        Try

            For iRowIndex = 0 To grdMasterFeedbank.RowCount - 1
                grdMasterFeedbank.Rows(iRowIndex).Visible = True
            Next

            If "" & cboFeedTypes.Text = GetLangString(100) Or "" & cboFeedTypes.Text = GetLangString(813) Then     '"ALL"
                If mbNewComposite = False Then
                End If
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' NoOfFeedsInMasterFeedBank is used as the highest zero-based index, not as a count. A value
    ''' of 4 gives RowCount 5 and fills rows 0 through 4, and -1 means no feeds, which clears the
    ''' grid and disables the add button. The hidden FeedIndex cell of each row is filled with
    ''' .FeedIndex(i) for later lookups.
    ''' </summary>
    Private Function LoadMasterFeeds() As Boolean
        'Loads the master feeds into grdMasterFeedbank

        Dim bResult As Boolean

        bResult = False
        Dim i As Integer = 0

        Try

            With moMasterFeeds
                grdMasterFeedbank.Rows.Clear()
                If .NoOfFeedsInMasterFeedBank + 1 > 0 Then
                    grdMasterFeedbank.RowCount = CInt(.NoOfFeedsInMasterFeedBank + 1)

                    For i = 0 To .NoOfFeedsInMasterFeedBank
                        grdMasterFeedbank.Rows(i).Cells(msGridCol_FeedName).Value = .FeedName(i)
                        grdMasterFeedbank.Rows(i).Cells(msGridCol_MillID).Value = .FeedMillID(i)
                        grdMasterFeedbank.Rows(i).Cells(msGridCol_SourceID).Value = .FeedSourceID(i)
                        grdMasterFeedbank.Rows(i).Cells(msGridCol_FeedIndex).Value = .FeedIndex(i)
                    Next

                    Call ApplyColorSettings(grdMasterFeedbank)
                Else
                    grdMasterFeedbank.Rows.Clear()
                    btnAddFeedToFeedList.Enabled = False
                End If

            End With

            MakeCompositeAsFeedInVisible()

            bResult = True
            ' Exit Function inside Try still runs the Finally block, which copies bResult into the
            ' return value.
            Exit Function

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            LoadMasterFeeds = bResult
        End Try

    End Function

    ''' <summary>
    ''' The first item added is the localized all-types entry; each known type key is then mapped to
    ''' its localized caption. Keys are upper-cased before comparison, so their case in the data
    ''' does not matter, and a type outside the list gets no entry and cannot be chosen. Returns
    ''' True only when GetFeedTypes succeeds and reports at least one type.
    ''' </summary>
    Private Function FillFeedTypes() As Boolean
        'Fills the feed types combobox
        'returns true / false

        Dim bResult As Boolean
        Dim oFeedTypes As LanriVex.cFeedTypes = Nothing

        Dim siloop As Int32

        bResult = False
        siloop = 0

        Try
            cboFeedTypes.Items.Clear()
            oFeedTypes = New LanriVex.cFeedTypes

            With oFeedTypes
                If .GetFeedTypes(True) Then
                    If .NoOfFeedTypes() > 0 Then
                        cboFeedTypes.Items.Add(GetLangString(100))    '"ALL"

                        For siloop = 0 To .NoOfFeedTypes() - 1
                            If .FeedType(siloop).ToUpper.Equals("COMPOSITE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(813))

                            ElseIf .FeedType(siloop).ToUpper.Equals("ADDITIVE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(870))

                            ElseIf .FeedType(siloop).ToUpper.Equals("AMINO ACID") = True Then
                                cboFeedTypes.Items.Add(GetLangString(871))

                            ElseIf .FeedType(siloop).ToUpper.Equals("ANIMAL PROTEIN") = True Then
                                cboFeedTypes.Items.Add(GetLangString(872))

                            ElseIf .FeedType(siloop).ToUpper.Equals("CALF LIQUID FEED") = True Then
                                cboFeedTypes.Items.Add(GetLangString(885))

                            ElseIf .FeedType(siloop).ToUpper.Equals("COMMERCIAL FAT") = True Then
                                cboFeedTypes.Items.Add(GetLangString(873))

                            ElseIf .FeedType(siloop).ToUpper.Equals("COMMERCIAL MIN/VIT") = True Then
                                cboFeedTypes.Items.Add(GetLangString(874))

                            ElseIf .FeedType(siloop).ToUpper.Equals("COMMERCIAL PROTEIN") = True Then
                                cboFeedTypes.Items.Add(GetLangString(875))

                            ElseIf .FeedType(siloop).ToUpper.Equals("ENERGY") = True Then
                                cboFeedTypes.Items.Add(GetLangString(876))

                            ElseIf .FeedType(siloop).ToUpper.Equals("FAT") = True Then
                                cboFeedTypes.Items.Add(GetLangString(104))

                            ElseIf .FeedType(siloop).ToUpper.Equals("GRAIN TYPE FORAGE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(877))

                            ElseIf .FeedType(siloop).ToUpper.Equals("HAY CROP FORAGE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(878))

                            ElseIf .FeedType(siloop).ToUpper.Equals("MIN/VIT") = True Then
                                cboFeedTypes.Items.Add(GetLangString(879))

                            ElseIf .FeedType(siloop).ToUpper.Equals("PLANT PROTEIN") = True Then
                                cboFeedTypes.Items.Add(GetLangString(880))

                            ElseIf .FeedType(siloop).ToUpper.Equals("TROPICAL ENERGY") = True Then
                                cboFeedTypes.Items.Add(GetLangString(881))

                            ElseIf .FeedType(siloop).ToUpper.Equals("TROPICAL GRAIN FORAGE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(882))

                            ElseIf .FeedType(siloop).ToUpper.Equals("TROPICAL HAY CROP FORAGE") = True Then
                                cboFeedTypes.Items.Add(GetLangString(883))

                            ElseIf .FeedType(siloop).ToUpper.Equals("TROPICAL PROTEIN") = True Then
                                cboFeedTypes.Items.Add(GetLangString(884))

                            End If
                        Next
                        bResult = True
                    End If
                Else

                End If
            End With

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)

        Finally
            oFeedTypes = Nothing
            FillFeedTypes = bResult
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds moMills and, when a combo is passed, refills that combo with the same mill IDs in
    ''' the same order. A Nothing combo still fills moMills. moMills is replaced before GetMills
    ''' runs, so a failed call leaves it empty and without columns.
    ''' </summary>
    Private Function FillMills(ByRef oCheckList As ComboBox) As Boolean
        ' Fills the mills to the combobox

        Dim bFlag As Boolean
        Dim bResult As Boolean
        Dim oMills As LanriVex.cMill
        Dim iIndex As Integer
        Dim oRow As System.Data.DataRow

        bResult = False
        iIndex = 0
        oRow = Nothing
        bFlag = True

        Try

            If Not oCheckList Is Nothing Then
                oCheckList.Items.Clear()
            Else
                bFlag = False
            End If
            moMills = New System.Data.DataTable

            oMills = New LanriVex.cMill
            With oMills
                If .GetMills(True) Then
                    moMills.Columns.Add("Mill_ID")

                    For iIndex = 0 To .NoOfMills() - 1
                        oRow = moMills.NewRow
                        oRow("Mill_ID") = .MillID(iIndex)
                        If bFlag = True Then oCheckList.Items.Add(.MillID(iIndex))
                        moMills.Rows.Add(oRow)
                    Next

                    bResult = True
                Else

                End If
            End With

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            FillMills = bResult
        End Try

    End Function

    ''' <summary>
    ''' A feed counts as already in the list only when name, mill ID and source ID all match a grid
    ''' row, so the same name from another mill is treated as a different feed. The argument is the
    ''' master grid row position as displayed, not the FeedIndex value.
    ''' </summary>
    Private Function IsFeedAddedToComposite(ByVal iMasterFeedRwoIndex As Integer) As Boolean
        'Checks whether the selected master feed is already added to the feedlist

        Dim bResult As Boolean

        bResult = False

        Try
            Dim iRowIndex As Integer

            Dim oMasterFeedRow As System.Windows.Forms.DataGridViewRow

            oMasterFeedRow = grdMasterFeedbank.Rows(iMasterFeedRwoIndex)

            For iRowIndex = 0 To grdFeedDetails.RowCount - 1
                If grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_FeedName).Value = oMasterFeedRow.Cells(msGridCol_FeedName).Value And _
                   grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_MillID).Value = oMasterFeedRow.Cells(msGridCol_MillID).Value And _
                   grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_SourceID).Value = oMasterFeedRow.Cells(msGridCol_SourceID).Value Then

                    bResult = True
                    Exit For

                End If
            Next

            oMasterFeedRow = Nothing

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            IsFeedAddedToComposite = bResult
        End Try

    End Function

#End Region

#Region "Functions for setting form properties "

    ''' <summary>
    ''' The form opens maximized and uses the main screen's icon; the minimum size stops it from
    ''' shrinking below the designed layout.
    ''' </summary>
    Private Sub SetFormProperties()
        'This fun sets the runtime properties of the form

        Try
            With Me
                .MinimumSize = New Size(miForm_MinWidth, miForm_MinHeight)
                .StartPosition = FormStartPosition.CenterScreen
                .WindowState = FormWindowState.Maximized
                .Icon = frmMainScreen.Icon
                .MinimizeBox = False
                .MaximizeBox = True
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub SetMenuStatus(ByVal bNew As Boolean, ByVal bDelete As Boolean, ByVal bCancel As Boolean)

        Try
            Me.mnuNewFeedList.Enabled = bNew
            Me.mnuDelete.Enabled = bDelete
            Me.mnuCancel.Enabled = bCancel
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the change flag and the Accept button in step; the other code sets both through this
    ''' call or sets them together.
    ''' </summary>
    Private Sub ChangeStatus(ByVal bFlag As Boolean)
        Try
            mbChangesMade = bFlag
            Me.btnAccept.Enabled = bFlag

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' mbDataloading is held True for the whole reset. The delete menu and delete button are shown
    ''' only when gsPermissions(21) equals 4. When it equals 2, the new-list menu is hidden and
    ''' EnableDisableControls keeps the input group and feed grid disabled.
    ''' </summary>
    Private Sub SetDefaultStatus()
        'This sub sets the status of the controls to the initial state

        Try
            mbDataloading = True

            If gsPermissions(21) = 4 Then
                mnuDelete.Visible = True
                btnDeleteSelectedFeed.Visible = True
            Else
                mnuDelete.Visible = False
                btnDeleteSelectedFeed.Visible = False
            End If

            If gsPermissions(21) = 2 Then
                mnuNewFeedList.Visible = False
            Else
                mnuNewFeedList.Visible = True
            End If
            Call ClearControls()
            Call EnableDisableControls(False)
            ' A new composite master object replaces the old one, dropping any composite state
            ' held by the previous instance.
            moMasterComposites = New LanriVex.cComposite_Master
            ChangeStatus(False)

            SetNavigationStatus(False, False, False, False)
            mbDataloading = False

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' gsPermissions(21) equal to 2 forces the disabled state whatever is passed in. When enabling,
    ''' the mill combo is moved to miDefaultMillIndex. If that changes the index,
    ''' cboMillForMaster_SelectedIndexChanged reloads the master grid unless mbDataloading is True.
    ''' </summary>
    Private Sub EnableDisableControls(ByVal bFlag As Boolean)
        'This sub sets enables/disable the controls depending on the parameter passed

        Try

            If gsPermissions(21) = 2 Then
                bFlag = False
            End If

            grpInputOutput.Enabled = bFlag

            If bFlag Then

                If cboMillForMaster.Items.Count > 0 Then
                    cboMillForMaster.SelectedIndex = miDefaultMillIndex
                End If

            End If

            grdFeedDetails.Enabled = bFlag

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Resets the change, loading, new-composite and trailing-row flags together.
    ''' </summary>
    Private Sub SetValuesToDefault()

        Try

            mbChangesMade = False
            mbDataloading = False
            mbNewComposite = False
            mbTotalRowAdded = False

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Clears the search box, empties the feed-list grid and unticks every master row. Setting the
    ''' search text to empty fires txtSearchFor_TextChanged, which reloads the master grid. Rows are
    ''' tested with EditedFormattedValue so that a checkbox still being edited is caught too.
    ''' </summary>
    Private Sub ClearControls()
        Dim iIndex As Integer
        iIndex = 0

        Try

            txtSearchFor.Text = ""
            grdFeedDetails.Rows.Clear()
            If grdMasterFeedbank.RowCount > 0 Then
                For iIndex = 0 To grdMasterFeedbank.RowCount - 1
                    If grdMasterFeedbank.Rows(iIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        grdMasterFeedbank.Rows(iIndex).Cells(msGridCol_Select).Value = False
                    End If
                Next
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region "User Defined Functions"

    ''' <summary>
    ''' Sets mbDataloading around the redraw so the mill combo change made by EnableDisableControls
    ''' does not trigger a master reload. Returns False if the redraw throws, without reporting it.
    ''' </summary>
    Private Function AssignDataToScreen(ByVal iCompIndex As Integer) As Boolean

        Dim bResult As Boolean
        bResult = False

        Try
            mbDataloading = True
            EnableDisableControls(True)

            With moMasterComposites
                AssignFeedDataToScreen(iCompIndex)
            End With

            mbDataloading = False
            bResult = True

        Catch ex As Exception
            bResult = False

        Finally
            AssignDataToScreen = bResult
        End Try

    End Function

    ''' <summary>
    ''' Unlike the master feedbank count, NoOfFeedsInComposites is a count: the loop runs from 0 to
    ''' n-1. RowCount is set to n+2, so two read-only rows follow the feeds. Example with 3 feeds:
    ''' rows 0 to 2 hold feeds, the loop leaves siCompCount at 3, row 3 stays blank and read-only,
    ''' and row 4 shows the total caption. With 0 feeds, row 0 is the blank row and row 1 is the
    ''' total row.
    ''' </summary>
    Private Function AssignFeedDataToScreen(ByVal iCompIndex As Integer) As Boolean

        Dim bResult, bTotalCompRowAdded As Boolean
        Dim siCompCount As Integer  'To store the index of the Comobox for AS Fed
        Dim iPercentComposite, iCostComposite, iPercentTotal, iCostTotal As Single
        bResult = False
        bTotalCompRowAdded = False
        iPercentTotal = 0
        iCostTotal = 0
        iPercentComposite = 0
        iCostComposite = 0

        Try
            mbDataloading = True

            With moMasterComposites

                grdFeedDetails.Rows.Clear()
                If .FeedDetails(iCompIndex).NoOfFeedsInComposites + 1 > 0 Then
                    grdFeedDetails.RowCount = .FeedDetails(iCompIndex).NoOfFeedsInComposites + 2

                    For siCompCount = 0 To .FeedDetails(iCompIndex).NoOfFeedsInComposites - 1

                        grdFeedDetails.Rows(siCompCount).Cells(msGridCol_FeedName).Value = .FeedDetails(iCompIndex).FeedName(siCompCount)
                        grdFeedDetails.Rows(siCompCount).Cells(msGridCol_SourceID).Value = .FeedDetails(iCompIndex).FeedSourceID(siCompCount)
                        grdFeedDetails.Rows(siCompCount).Cells(msGridCol_MillID).Value = .FeedDetails(iCompIndex).FeedMillID(siCompCount)
                    Next

                    Call ApplyColorSettings(grdFeedDetails)

                    grdFeedDetails.Rows.Item(siCompCount).ReadOnly = True
                    grdFeedDetails.Rows.Item(siCompCount).DefaultCellStyle.BackColor = cColorSetting.ReadOnlyColumnBackColor

                    siCompCount = siCompCount + 1
                    grdFeedDetails.Rows(siCompCount).Cells(msGridCol_FeedName).Value = GetLangString(418)  '"TOTAL"
                    grdFeedDetails.Rows.Item(siCompCount).ReadOnly = True
                    grdFeedDetails.Rows.Item(siCompCount).DefaultCellStyle.BackColor = cColorSetting.ReadOnlyColumnBackColor

                    ' Tells btnAddFeedToFeedList_Click to insert new feeds above these two
                    ' trailing rows instead of appending after them.
                    mbTotalRowAdded = True

                End If

            End With
            Call SetColorSettings()
            mbDataloading = False
            bResult = True

        Catch ex As Exception
            bResult = False

        Finally
            AssignFeedDataToScreen = bResult
        End Try

    End Function

    ''' <summary>
    ''' Appends one row to the feed-list grid from moFeedsFromLibrary at iFeedIndex. Rows.Add
    ''' returns the new row's index, which is then filled cell by cell.
    ''' </summary>
    Private Function AssignFeedDataToGrd(ByVal iFeedIndex As Integer) As Boolean
        'This function assigns the data to the screen

        Dim bResult As Boolean
        Dim iRowIndex As Integer = 0

        bResult = False
        Try

            iRowIndex = grdFeedDetails.Rows.Add()

            With grdFeedDetails.Rows(iRowIndex)
                .Cells(msGridCol_FeedName).Value = moFeedsFromLibrary.FeedName(iFeedIndex)
                .Cells(msGridCol_SourceID).Value = moFeedsFromLibrary.FeedSourceID(iFeedIndex)
                .Cells(msGridCol_MillID).Value = moFeedsFromLibrary.FeedMillID(iFeedIndex)
            End With
            bResult = True

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)

        Finally
            AssignFeedDataToGrd = bResult
        End Try
    End Function

    ''' <summary>
    ''' Select with an empty filter returns every row, so this returns column 1 of the first row in
    ''' moFeedPasswordLabels. It returns an empty string when the table has no rows.
    ''' </summary>
    Private Function GetFeedPassword() As String
        'Gets the password for the in control specific lables from the datatable
        'Returns password for the control

        Dim oFeedData() As System.Data.DataRow
        Dim sFilter As String
        Dim sPassword As String

        sFilter = ""
        sPassword = ""

        Try

            oFeedData = moFeedPasswordLabels.Select(sFilter)

            If oFeedData.Length > 0 Then
                sPassword = CStr(oFeedData(0)(1))
            End If

        Catch ex As Exception
            sPassword = ""
            moException.HandleException(ex)

        Finally
            GetFeedPassword = sPassword
        End Try

    End Function

    ''' <summary>
    ''' The password is quoted by QuotedString before being placed in the filter. Returns column 0
    ''' of the first matching row, or an empty string when nothing matches.
    ''' </summary>
    Private Function GetFeedPasswordLabel(ByVal sPassword As String) As String
        'Gets the control label for querying from a datatable based on the password passed

        Dim oFeedData() As System.Data.DataRow
        Dim sFilter As String
        Dim sLabel As String

        sFilter = ""
        sLabel = ""

        Try
            sFilter = "Password=" & moGlobalGen.QuotedString(sPassword, False)


            oFeedData = moFeedPasswordLabels.Select(sFilter)

            If oFeedData.Length > 0 Then
                sLabel = CStr(oFeedData(0)(0))
            End If

        Catch ex As Exception
            sLabel = ""
            moException.HandleException(ex)

        Finally
            GetFeedPasswordLabel = sLabel
        End Try

    End Function

    ''' <summary>
    ''' Requires more than two rows, because the last two rows of a composite grid are the blank and
    ''' total rows added by AssignFeedDataToScreen. The loop stops at RowCount - 3 so those two rows
    ''' are never inspected. For example, 5 rows means rows 0 to 2 are checked. The first row whose
    ''' value converts to something other than 0 makes the data valid.
    ''' </summary>
    Private Function ValidateData() As Boolean
        'Validates the data before insert/update

        Dim bResult As Boolean
        Dim iRowIndex As Integer

        bResult = True
        iRowIndex = 0
        Dim sColName As String = ""
        Dim oGridRow As DataGridViewRow

        Try
            If grdFeedDetails.RowCount <= 2 Then
                System.Windows.Forms.MessageBox.Show(GetLangString(544), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bResult = False
            Else
                bResult = True
            End If

            If bResult = True Then
                bResult = False
                For iRowIndex = 0 To grdFeedDetails.RowCount - 3
                    oGridRow = grdFeedDetails.Rows(iRowIndex)
                    If Not moGlobalGen.CSng1(Convert.ToString(oGridRow.Cells(sColName).Value)) = 0.0F Then
                        bResult = True
                        Exit For
                    End If
                    oGridRow = Nothing
                Next
                If bResult = False Then
                    System.Windows.Forms.MessageBox.Show(GetLangString(554), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)

        Finally
            ValidateData = bResult
        End Try

    End Function

    ''' <summary>
    ''' Returns the ID of the first mill flagged as default and records its position in
    ''' miDefaultMillIndex. Returns an empty string, and leaves the index unchanged, when no mill is
    ''' flagged or the lookup fails.
    ''' </summary>
    Private Function GetDefaultMill() As String
        'Gets the default mill from feed factors definitions

        Dim oMills As cMill
        Dim iIndex As Integer
        Dim sDefaultMillID As String

        sDefaultMillID = ""

        Try

            oMills = New cMill
            If oMills.GetMills(True) Then

                For iIndex = 0 To oMills.NoOfMills - 1
                    If oMills.IsMillSetAsDefault(iIndex) Then
                        sDefaultMillID = oMills.MillID(iIndex)
                        miDefaultMillIndex = iIndex
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
            sDefaultMillID = ""
        Finally
            GetDefaultMill = sDefaultMillID
        End Try

    End Function

    ''' <summary>
    ''' Reads a feed-list file line by line. Each non-empty line is split on commas and accepted
    ''' only with exactly three fields, in the order name, source ID, mill ID; a name containing a
    ''' comma gives four fields and the line is skipped. Returns True once at least one line was
    ''' accepted. A file with no accepted lines is not registered at all.
    ''' </summary>
    Private Function ValidateSelectedFeedList(ByVal sFilePath As String) As Boolean

        Dim oRead As System.IO.StreamReader = Nothing
        Dim sData As String = ""
        Dim arrFeedData() As String
        Dim bFlag As Boolean = True
        Dim oFeedListPathRow As System.Data.DataRow
        Dim bFeedlistisSelected As Boolean = False
        Dim sFilter As String
        Dim oFeedPathData() As System.Data.DataRow = Nothing
        Dim bValidLineFound As Boolean = False

        Try

            If sFilePath <> "" Then
                oRead = New System.IO.StreamReader(sFilePath)

                Do While oRead.Peek() <> -1

                    sData = oRead.ReadLine()
                    If sData <> "" Then

                        arrFeedData = sData.Split(",".ToCharArray())
                        If arrFeedData.Length = 3 Then

                            bFlag = True
                        Else
                            bFlag = False
                        End If

                        ' The file is registered in moDT_FeedList at its first accepted line only.
                        ' Later lines find its path already in the table and skip registration, so
                        ' each file gets one number however many feeds it holds.
                        If bFlag = True Then
                            If moDT_FeedList.Rows.Count > 0 Then
                                sFilter = "FeedListPath=" & moGlobalGen.QuotedString(sFilePath, False)
                                oFeedPathData = moDT_FeedList.Select(sFilter)

                                If Not oFeedPathData Is Nothing Then
                                    If oFeedPathData.Length > 0 Then
                                        bFeedlistisSelected = False
                                    Else
                                        bFeedlistisSelected = True
                                    End If
                                End If
                            Else
                                bFeedlistisSelected = True
                            End If

                            If bFeedlistisSelected Then
                                ' Incrementing before use makes list numbers start at 1, which
                                ' lets a FeedListNo of 0 mean "no list" elsewhere.
                                miTotalNoOfSelectedFeedlist = miTotalNoOfSelectedFeedlist + 1
                                oFeedListPathRow = moDT_FeedList.NewRow()
                                oFeedListPathRow(msDTCol_FeedListNo) = miTotalNoOfSelectedFeedlist
                                oFeedListPathRow(msDTCol_FeedListName) = System.IO.Path.GetFileName("" & sFilePath)
                                oFeedListPathRow(msDTCol_FeedListPath) = sFilePath
                                moDT_FeedList.Rows.Add(oFeedListPathRow)
                                oFeedListPathRow = Nothing
                            End If

                            If arrFeedData.Length = 3 Then
                                oFeedListPathRow = moDT_FeedListData.NewRow()
                                oFeedListPathRow(msGridCol_FeedName) = arrFeedData(0)
                                oFeedListPathRow(msGridCol_SourceID) = arrFeedData(1)
                                oFeedListPathRow(msGridCol_MillID) = arrFeedData(2)
                                ' Every feed row carries the number of its file so
                                ' LoadFeedListData, UpadteFeedList and DeleteFeedList can select
                                ' the file's feeds by filter.
                                oFeedListPathRow(msDTCol_FeedListNo) = miTotalNoOfSelectedFeedlist


                                moDT_FeedListData.Rows.Add(oFeedListPathRow)
                                bValidLineFound = True

                            End If

                        End If

                    End If
                Loop
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The reader is closed in Finally so the file is released even when parsing throws;
            ' rows already added before an exception stay in the tables.
            If Not oRead Is Nothing Then oRead.Close()
            ValidateSelectedFeedList = bValidLineFound
        End Try

    End Function

    ''' <summary>
    ''' iIndex is a zero-based row position in moDT_FeedList. That row's FeedListNo selects the
    ''' matching feeds from moDT_FeedListData, which are redrawn with their Select boxes unticked.
    ''' When moDT_FeedList is empty, the number stays 0, the filter "FeedListNo=0" matches nothing
    ''' and the grid stays empty.
    ''' </summary>
    Private Function LoadFeedListData(ByVal iIndex As Integer) As Boolean

        Dim iFeedListID As Integer
        Dim bResult As Boolean

        Dim oFeedListRows() As System.Data.DataRow = Nothing
        Dim sFeedListPath As String
        Dim sFilter As String = ""

        bResult = False
        Dim i As Integer

        Try
            ' The grid is cleared first so the i-th added row has index i, which the loop below
            ' relies on.
            grdFeedDetails.Rows.Clear()
            If Not moDT_FeedList Is Nothing Then
                If moDT_FeedList.Rows.Count > 0 Then
                    sFeedListPath = CStr(moDT_FeedList.Rows(iIndex)(msDTCol_FeedListPath))
                    iFeedListID = CInt(moDT_FeedList.Rows(iIndex)(msDTCol_FeedListNo))
                    lblSelectedFeedList.Text = CStr(moDT_FeedList.Rows(iIndex)(msDTCol_FeedListPath))
                End If
            End If

            If Not moDT_FeedListData Is Nothing Then
                If moDT_FeedListData.Rows.Count > 0 Then
                    sFilter = "FeedListNo=" & iFeedListID
                    oFeedListRows = moDT_FeedListData.Select(sFilter)

                    If Not oFeedListRows Is Nothing Then
                        If oFeedListRows.Length > 0 Then

                            For i = 0 To oFeedListRows.Length - 1
                                grdFeedDetails.Rows.Add()
                                grdFeedDetails.Rows(i).Cells(msGridCol_FeedName).Value = oFeedListRows(i)(msGridCol_FeedName)
                                grdFeedDetails.Rows(i).Cells(msGridCol_SourceID).Value = oFeedListRows(i)(msGridCol_SourceID)
                                grdFeedDetails.Rows(i).Cells(msGridCol_MillID).Value = oFeedListRows(i)(msGridCol_MillID)

                            Next
                        End If
                    End If
                End If
            End If

            bResult = True

            Call ApplyColorSettings(grdFeedDetails)
            SetMenuStatus(False, True, True)
            btnDeleteSelectedFeed.Enabled = False

            ' Example with 3 lists: position 0 enables Next and Last, position 1 enables all four,
            ' and position 2 enables First and Previous. With one list, all four stay disabled.
            If miTotalNoOfSelectedFeedlist > 1 Then
                If miFeedListCount = 0 Then
                    SetNavigationStatus(False, False, True, True)
                ElseIf miFeedListCount < miTotalNoOfSelectedFeedlist - 1 Then
                    SetNavigationStatus(True, True, True, True)
                Else
                    SetNavigationStatus(True, True, False, False)
                End If
            Else
                SetNavigationStatus(False, False, False, False)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function


    ''' <summary>
    ''' Replaces the feed table with a new empty one, discarding every cached feed row. Its first
    ''' three column names are the grid column names so rows copy across by the same key.
    ''' </summary>
    Private Sub SetFeedListDataTable()
        Try

            moDT_FeedListData = New System.Data.DataTable

            With moDT_FeedListData
                .Columns.Add(msGridCol_FeedName, System.Type.GetType("System.String"))
                .Columns.Add(msGridCol_SourceID, System.Type.GetType("System.String"))
                .Columns.Add(msGridCol_MillID, System.Type.GetType("System.String"))
                .Columns.Add(msDTCol_FeedListNo, System.Type.GetType("System.Int32"))
            End With


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the list-of-files table with an empty one; numbering is reset separately through
    ''' miTotalNoOfSelectedFeedlist.
    ''' </summary>
    Private Sub SetFeedListPathDataTable()
        Try

            moDT_FeedList = New System.Data.DataTable

            With moDT_FeedList
                moDT_FeedList.Columns.Add(msDTCol_FeedListNo, System.Type.GetType("System.Int32"))
                moDT_FeedList.Columns.Add(msDTCol_FeedListName, System.Type.GetType("System.String"))
                moDT_FeedList.Columns.Add(msDTCol_FeedListPath, System.Type.GetType("System.String"))
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Removes one opened list and its feeds from the cache, then shows the first remaining list.
    ''' Surviving lists keep their FeedListNo values while their positions shift. For example,
    ''' deleting list 2 of lists 1, 2 and 3 leaves numbers 1 and 3 at positions 0 and 1, and the
    ''' count becomes 2. If the path is not found, the number stays 0 and no feed rows are touched.
    ''' </summary>
    Private Sub DeleteFeedList(ByVal sFeedListPath As String)

        Dim iFeedListIDSelectedForDelete As Integer
        Dim sFilter As String
        Dim oFeedListPathRows() As System.Data.DataRow
        Dim iRowIndex As Integer

        Try

            If Not moDT_FeedList Is Nothing Then
                If moDT_FeedList.Rows.Count > 0 Then
                    sFilter = "FeedListPath=" & moGlobalGen.QuotedString("" & sFeedListPath, False)
                    oFeedListPathRows = moDT_FeedList.Select(sFilter)

                    If Not oFeedListPathRows Is Nothing Then
                        If oFeedListPathRows.Length > 0 Then
                            iFeedListIDSelectedForDelete = CInt(oFeedListPathRows(0)(msDTCol_FeedListNo))
                            oFeedListPathRows(0).Delete()
                            oFeedListPathRows = Nothing
                        End If

                    End If
                End If
            End If

            ' Delete only marks rows as deleted; AcceptChanges removes them, so Rows.Count and
            ' positional indexing reflect the deletion.
            moDT_FeedList.AcceptChanges()
            miTotalNoOfSelectedFeedlist = moDT_FeedList.Rows.Count
            If Not iFeedListIDSelectedForDelete = 0 Then
                If moDT_FeedListData.Rows.Count > 0 Then
                    sFilter = "FeedListNo=" & iFeedListIDSelectedForDelete
                    oFeedListPathRows = moDT_FeedListData.Select(sFilter)
                    If Not oFeedListPathRows Is Nothing Then
                        If oFeedListPathRows.Length > 0 Then
                            For iRowIndex = 0 To oFeedListPathRows.Length - 1
                                oFeedListPathRows(iRowIndex).Delete()
                            Next
                        End If
                    End If
                End If
            End If
            moDT_FeedListData.AcceptChanges()

            miFeedListCount = 0
            LoadFeedListData(miFeedListCount)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every grid row into a table cloned from moMasterFeeds, whose columns are Name,
    ''' SourceID and Mill_ID, then asks for a .dat file name. On a successful write, the cached
    ''' tables are brought in line with what was saved. Returns False when the user cancels the
    ''' dialog or the write fails. frmFeeedList_FormClosing relies on this to keep the form open.
    ''' </summary>
    Private Function SaveFeedList() As Boolean
        Dim bResult As Boolean
        Dim oDialogResult As System.Windows.Forms.DialogResult
        Dim iRowIndex As Integer
        Dim sSelectedFeedListPath As String = ""
        Dim oFeedListRow As DataRow
        Dim oDeleteSaveList As DataTable
        Dim oSaveFeedList As SaveFileDialog = Nothing
        oDeleteSaveList = Nothing
        oFeedListRow = Nothing
        iRowIndex = 0
        bResult = False

        Try
            oDeleteSaveList = moMasterFeeds.GetCloneTableForFeedsDeleted()

            For iRowIndex = 0 To grdFeedDetails.RowCount - 1
                oFeedListRow = oDeleteSaveList.NewRow
                oFeedListRow("Name") = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_FeedName).Value
                oFeedListRow(msGridCol_SourceID) = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_SourceID).Value
                oFeedListRow("Mill_ID") = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_MillID).Value
                oDeleteSaveList.Rows.Add(oFeedListRow)
            Next

            oSaveFeedList = New System.Windows.Forms.SaveFileDialog
            With oSaveFeedList
                .Title = GetLangString(88)
                .Filter = "Dat Files (*.dat)|*.dat"

                ' A new list starts in the application folder; an existing list starts in its own
                ' folder with its current file name filled in.
                If mbNewFeedList = True Then
                    .InitialDirectory = Application.StartupPath
                Else
                    If moDT_FeedList.Rows.Count > 0 Then
                        If Not moDT_FeedList.Rows(miFeedListCount)(msDTCol_FeedListName) Is Nothing Then
                            .InitialDirectory = System.IO.Path.GetDirectoryName("" & moDT_FeedList.Rows(miFeedListCount)(msDTCol_FeedListPath))
                            .FileName = CStr(moDT_FeedList.Rows(miFeedListCount)(msDTCol_FeedListName))
                        Else
                            .InitialDirectory = Application.StartupPath
                        End If
                    Else
                        .InitialDirectory = Application.StartupPath
                    End If
                End If


                oDialogResult = .ShowDialog
                If oDialogResult = Windows.Forms.DialogResult.OK Then
                    sSelectedFeedListPath = .FileName
                    moMasterFeeds.FileToSaveList = sSelectedFeedListPath
                    moMasterFeeds.SelectedFeedsToSaveInList = oDeleteSaveList
                    If moMasterFeeds.SaveFeedList() Then

                        ' For a new list both cache tables are rebuilt to hold only this list,
                        ' numbered 1 at position 0, with the grid rows as its feeds.
                        If mbNewFeedList = True Then
                            lblSelectedFeedList.Text = sSelectedFeedListPath
                            Call SetFeedListPathDataTable()
                            Call SetFeedListDataTable()

                            miTotalNoOfSelectedFeedlist = 1
                            miFeedListCount = 0
                            oFeedListRow = moDT_FeedList.NewRow()
                            oFeedListRow(msDTCol_FeedListNo) = miTotalNoOfSelectedFeedlist
                            oFeedListRow(msDTCol_FeedListName) = System.IO.Path.GetFileName("" & sSelectedFeedListPath)
                            oFeedListRow(msDTCol_FeedListPath) = sSelectedFeedListPath

                            moDT_FeedList.Rows.Add(oFeedListRow)
                            oFeedListRow = Nothing


                            For iRowIndex = 0 To grdFeedDetails.Rows.Count - 1
                                oFeedListRow = moDT_FeedListData.NewRow
                                oFeedListRow(msGridCol_FeedName) = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_FeedName).Value
                                oFeedListRow(msGridCol_SourceID) = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_SourceID).Value
                                oFeedListRow(msGridCol_MillID) = "" & grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_MillID).Value
                                oFeedListRow(msDTCol_FeedListNo) = miTotalNoOfSelectedFeedlist

                                moDT_FeedListData.Rows.Add(oFeedListRow)

                            Next

                        Else
                            ' The cache is refreshed only when the user saved over the list's own
                            ' path, compared as exact strings; saving under another path leaves
                            ' the cached rows as they were.
                            If sSelectedFeedListPath = moDT_FeedList.Rows(miFeedListCount)(msDTCol_FeedListPath) Then
                                If UpadteFeedList(sSelectedFeedListPath) Then

                                End If
                            End If

                            '//*Fetching data for next feed List
                            If miTotalNoOfSelectedFeedlist > 0 Then
                                ' After saving an existing list, the next opened list is loaded if
                                ' there is one; at the last position the saved list stays on
                                ' screen.
                                If miFeedListCount < miTotalNoOfSelectedFeedlist - 1 Then
                                    miFeedListCount = miFeedListCount + 1
                                    LoadFeedListData(miFeedListCount)

                                End If
                            End If

                        End If

                        bResult = True
                        btnAccept.Enabled = False
                        mbChangesMade = False
                        SetMenuStatus(False, True, True)

                        If mbNewFeedList = True Then mbNewFeedList = False

                    Else
                        ' The writer's own error text is shown, and the change flags stay set so
                        ' the user can retry or is prompted again on close.
                        MessageBox.Show(moMasterFeeds.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Else

                End If
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SaveFeedList = bResult

        End Try

    End Function

    ''' <summary>
    ''' Replaces the cached feed rows of the list stored at sFeedListPath with the current grid
    ''' rows. Old rows are only marked deleted; Select skips deleted rows by default, so later
    ''' filters return just the new ones. If the path is not found, the number stays 0 and the new
    ''' rows are filed under 0.
    ''' </summary>
    Private Function UpadteFeedList(ByVal sFeedListPath As String) As Boolean
        Dim bResult As Boolean
        Dim oFeedListRows() As System.Data.DataRow = Nothing
        Dim oFeedListRow As System.Data.DataRow
        Dim sfilter As String = ""
        Dim iSelectedFeedListNo As Integer = 0
        bResult = False

        Try

            If moDT_FeedList.Rows.Count > 0 Then
                sfilter = "FeedListPath=" & moGlobalGen.QuotedString("" & sFeedListPath, False)
                oFeedListRows = moDT_FeedList.Select(sfilter)
                If Not oFeedListRows Is Nothing Then
                    If oFeedListRows.Length > 0 Then
                        iSelectedFeedListNo = CInt(oFeedListRows(0)(msDTCol_FeedListNo))
                    End If
                End If
            End If

            If Not moDT_FeedListData Is Nothing Then
                sfilter = "FeedListNo=" & iSelectedFeedListNo
                oFeedListRows = moDT_FeedListData.Select(sfilter)
                If Not oFeedListRows Is Nothing Then
                    If oFeedListRows.Length > 0 Then
                        Dim iRowIndex As Integer
                        For iRowIndex = 0 To oFeedListRows.Length - 1
                            oFeedListRows(iRowIndex).Delete()
                        Next
                    End If
                End If

                Dim iIndex As Integer
                For iIndex = 0 To grdFeedDetails.RowCount - 1
                    oFeedListRow = moDT_FeedListData.NewRow
                    oFeedListRow(msGridCol_FeedName) = "" & grdFeedDetails.Rows(iIndex).Cells(msGridCol_FeedName).Value
                    oFeedListRow(msGridCol_SourceID) = "" & grdFeedDetails.Rows(iIndex).Cells(msGridCol_SourceID).Value
                    oFeedListRow(msGridCol_MillID) = "" & grdFeedDetails.Rows(iIndex).Cells(msGridCol_MillID).Value
                    oFeedListRow(msDTCol_FeedListNo) = iSelectedFeedListNo

                    moDT_FeedListData.Rows.Add(oFeedListRow)

                Next
                bResult = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            UpadteFeedList = bResult
        End Try
    End Function

#End Region

#Region "Handle Feed Form"

    ''' <summary>
    ''' The Escape flag is set before the base class handles the key. The Finally block runs after
    ''' the Return value has been computed and then closes the form, so Escape goes through
    ''' frmFeeedList_FormClosing and its save prompt.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Try
            If (keyData = (Keys.Escape)) Then
                mbESCPressedOnForm = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnForm = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If mbESCPressedOnForm = True Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' With unsaved changes the user chooses Yes, No or Cancel. Yes closes only if SaveFeedList
    ''' returns True, so cancelling the save dialog or a failed write keeps the form open. No
    ''' releases the shared objects and closes; Cancel keeps the form open. Without changes the form
    ''' closes with no prompt.
    ''' </summary>
    Private Sub frmFeeedList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Handles the form closing event

        Dim oDialogResult As System.Windows.Forms.DialogResult
        Dim bResult As Boolean

        Try
            If mbChangesMade = True Then
                oDialogResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question)
                If oDialogResult = Windows.Forms.DialogResult.Yes Then
                    bResult = SaveFeedList()
                    If bResult = True Then
                        DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If
                ElseIf oDialogResult = Windows.Forms.DialogResult.No Then
                    Call DestroyCommonObjects()
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Escape released while the form has focus also closes it, again through
    ''' frmFeeedList_FormClosing.
    ''' </summary>
    Private Sub frmFeeedList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' InitializeCommonObjects runs outside the Try because the catch block needs moException.
    ''' FillMills must run before GetDefaultMill so the stored default index refers to filled combo
    ''' entries. mbDataloading becomes False only at the end, which lets the mill combo reload the
    ''' master grid from then on.
    ''' </summary>
    Private Sub frmFeeedList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Runs when the form is loaded


        Call InitializeCommonObjects()

        Try

            SetFormProperties()
            SetDefaultStatus()
            AddColumnsToFeedListDataGrid()
            AddColumnsToMasterFeedGrid()
            FillFeedTypes()
            FillMills(cboMillForMaster)
            Call mHandleFeedForm.FillFeedPassword()
            LoadFromLanguageFile()

            msDefaultMill = GetDefaultMill()
            SetMenuStatus(True, False, False)
            btnAddFeedToFeedList.Enabled = False
            mbDataloading = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' SaveFeedList updates the buttons and flags itself, so the result needs no further handling
    ''' here.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Try

            If SaveFeedList() Then


            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every ticked master feed into the feed-list grid. A feed is looked up through the
    ''' row's hidden FeedIndex, not the row position, so sorting does not matter. Composites are
    ''' added only if IsCompositeExits finds them; otherwise a warning names the feed. Duplicates
    ''' are skipped and reported once after the loop. If no list file is shown, the work is treated
    ''' as a new list.
    ''' </summary>
    Private Sub btnAddFeedToFeedList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFeedToFeedList.Click


        Dim i, iFeedRowSelect As Integer

        Dim iRowIndex As Integer = 0

        Dim iRowSelected As Integer = 0
        Dim bOneRowSelected As Boolean = False
        Dim bFeedAlreadyAdded As Boolean = False
        Dim iFeedRow As Integer = 0

        Dim moCompositeForDefaultComp As LanriVex.cComposite_Master = New LanriVex.cComposite_Master
        Dim bCompositeExist As Boolean = False
        Dim sFeedType As String
        Dim sResult As String()
        Try

            'Checks whether at least one row is selected.
            If grdMasterFeedbank.RowCount > 0 Then     'Validates to check if component from master component is searched or not
                For iRowIndex = 0 To grdMasterFeedbank.Rows.Count - 1
                    If grdMasterFeedbank.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        iRowSelected = iRowSelected + 1
                        bOneRowSelected = True
                    End If
                Next
            End If

            If bOneRowSelected Then

                mbDataloading = True

                If lblSelectedFeedList.Text = "" Then
                    mbNewFeedList = True
                    btnSelectFile.Enabled = False '//*Dont let user to select any Feedlist when user click on New Tool Bar Button and do some work
                End If

                For i = 0 To grdMasterFeedbank.RowCount - 1

                    Dim oMasterGridSelectedRow As DataGridViewRow = grdMasterFeedbank.Rows(i)
                    iFeedRowSelect = moGlobalGen.CInt1("" & oMasterGridSelectedRow.Cells(msGridCol_FeedIndex).Value)

                    If oMasterGridSelectedRow.Cells(msGridCol_Select).EditedFormattedValue = True Then
                        'Checks whether the selected feed is an composite
                        sFeedType = moMasterFeeds.FeedType(iFeedRowSelect)
                        ' The comparison is case-sensitive and exact, so only a type spelled
                        ' "Composite" goes through the existence check.
                        If sFeedType = "Composite" Then

                            If moCompositeForDefaultComp.IsCompositeExits(moMasterFeeds.FeedName(iFeedRowSelect), moMasterFeeds.FeedMillID(iFeedRowSelect), moMasterFeeds.FeedSourceID(iFeedRowSelect)) = True Then
                                'This Means the composite is present in default mill
                                bCompositeExist = True
                            Else
                                bCompositeExist = False

                                sResult = New String() {moMasterFeeds.FeedName(iFeedRowSelect), " ", GetLangString(749), " ", GetLangString(751)}
                                MessageBox.Show(String.Concat(sResult), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If

                        End If

                        ' Non-composites always pass this test; composites pass only when the
                        ' existence check above succeeded for this row.
                        If (sFeedType = "Composite" And bCompositeExist = True) Or sFeedType <> "Composite" Then

                            If Not IsFeedAddedToComposite(i) Then
                                If mbTotalRowAdded = True Then
                                    miLastRowAdded = grdFeedDetails.RowCount - 2
                                    ' Example: with 3 feeds plus the blank and total rows (5
                                    ' rows), the new row is inserted at index 3 and the two
                                    ' trailing rows move to 4 and 5.
                                    grdFeedDetails.Rows.Insert(miLastRowAdded, 1)
                                    iFeedRow = miLastRowAdded
                                Else
                                    iFeedRow = grdFeedDetails.Rows.Add()
                                End If

                                grdFeedDetails.Rows(iFeedRow).Cells(msGridCol_FeedName).Value = moMasterFeeds.FeedName(iFeedRowSelect)
                                grdFeedDetails.Rows(iFeedRow).Cells(msGridCol_MillID).Value = moMasterFeeds.FeedMillID(iFeedRowSelect)
                                grdFeedDetails.Rows(iFeedRow).Cells(msGridCol_SourceID).Value = moMasterFeeds.FeedSourceID(iFeedRowSelect)


                            Else    'Feed already added to feedlist
                                bFeedAlreadyAdded = True
                            End If

                        End If

                    Else

                    End If

                    oMasterGridSelectedRow = Nothing

                Next

                If grdMasterFeedbank.RowCount > 0 Then
                    For iRowIndex = 0 To grdMasterFeedbank.Rows.Count - 1
                        If grdMasterFeedbank.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                            grdMasterFeedbank.Rows(iRowIndex).Cells(msGridCol_Select).Value = False
                        End If
                    Next
                End If

                ' CancelEdit discards a checkbox edit still in progress, so the cell being edited
                ' does not show its old ticked state after the reset above.
                grdMasterFeedbank.CancelEdit()

                If bFeedAlreadyAdded Then
                    MessageBox.Show(GetLangString(668), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                btnAddFeedToFeedList.Enabled = False
                ' The list counts as changed only when the grid holds rows after the additions.
                If grdFeedDetails.Rows.Count > 0 Then
                    Call ChangeStatus(True)
                End If
                SetMenuStatus(False, False, True)
                Call ApplyColorSettings(grdFeedDetails)

                mbDataloading = False
            Else
                MessageBox.Show(GetLangString(678), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnAddFeedToFeedList.Enabled = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Navigation only moves miFeedListCount; LoadFeedListData redraws the grid and recomputes
    ''' which buttons are enabled.
    ''' </summary>
    Private Sub btnFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFirst.Click

        Try
            If miTotalNoOfSelectedFeedlist > 0 Then
                miFeedListCount = 0
                LoadFeedListData(miFeedListCount)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' No upper bound is checked here. Next is reachable only while LoadFeedListData has left it
    ''' enabled, which it does only before the last position.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Try
            If miTotalNoOfSelectedFeedlist > 0 Then
                miFeedListCount = miFeedListCount + 1
                LoadFeedListData(miFeedListCount)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The position is kept at 0 or above, so pressing Previous at the first list reloads that
    ''' list.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        Try
            If miTotalNoOfSelectedFeedlist > 0 Then
                If miFeedListCount <> 0 Then miFeedListCount = miFeedListCount - 1
                LoadFeedListData(miFeedListCount)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Jumps to the last position, one less than the number of lists held.
    ''' </summary>
    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click

        Try
            If miTotalNoOfSelectedFeedlist > 0 Then
                miFeedListCount = miTotalNoOfSelectedFeedlist - 1
                LoadFeedListData(miFeedListCount)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only on the first change: once mbChangesMade is True, later calls do nothing. When
    ''' gsPermissions(14) equals 2 the change is ignored. Otherwise the composite at miCompIndex is
    ''' marked edited, delete is disabled and Accept is enabled.
    ''' </summary>
    Private Sub ChangesDone(ByVal Sendor As Object, ByVal e As System.EventArgs)
        'This sub checks the changes causing to the status of the form.
        '& if changes are made enables the save button

        Try

            If Not gsPermissions(14) = 2 Then
                If Not mbChangesMade Then
                    moMasterComposites.IsCompositeEdited(miCompIndex) = True
                    Call UnCheckAllFeedsFromGrid(Sendor, e)
                    mbChangesMade = True
                    mnuDelete.Enabled = False
                    ChangeStatus(True)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region "Handle Master Feed Grid"

    ''' <summary>
    ''' Only clicks in the Select column matter. The add button stays enabled while any master row
    ''' is ticked, counting the box just clicked.
    ''' </summary>
    Private Sub grdMasterFeedbank_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeedbank.CellContentClick
        Try
            If e.ColumnIndex = grdMasterFeedbank.Columns(msGridCol_Select).Index Then
                btnAddFeedToFeedList.Enabled = IsAnotherRowSelected()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Master Components Handling"

    ''' <summary>
    ''' Refresh repaints the status strip at once, so the message shows even while the caller is
    ''' still busy on the UI thread.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub

    ''' <summary>
    ''' Guarded by mbDataloading so mill changes made while loading or redrawing do not start a
    ''' master search.
    ''' </summary>
    Private Sub cboMillForMaster_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMillForMaster.SelectedIndexChanged

        If Not mbDataloading Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This handler does not check mbDataloading, so any change of feed type reloads the master
    ''' grid.
    ''' </summary>
    Private Sub cboFeedTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFeedTypes.SelectedIndexChanged
        If GetMasterFeedsData() Then
            LoadMasterFeeds()
        Else
            grdMasterFeedbank.Rows.Clear()
        End If
    End Sub

    Private Sub txtSearchFor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchFor.KeyDown
        If e.KeyCode = Keys.Enter Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the search box reloads the master grid without the text filter; typing non-empty
    ''' text waits for Enter or for leaving the box.
    ''' </summary>
    Private Sub txtSearchFor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchFor.TextChanged
        If txtSearchFor.Text = "" Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the search box with text in it runs the search, so the grid matches the box even
    ''' when Enter was not pressed.
    ''' </summary>
    Private Sub txtSearchFor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSearchFor.Validating
        If txtSearchFor.Text <> "" Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

#End Region

    Private Sub frmFeeedList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        With Me
            .StartPosition = FormStartPosition.CenterScreen
        End With

    End Sub

    ''' <summary>
    ''' The cache tables and counters are reset before the dialog opens, so previously opened lists
    ''' are dropped even when the user cancels. Each chosen file is parsed by
    ''' ValidateSelectedFeedList, and files without an accepted line are ignored. If any file was
    ''' accepted, the first list is shown and its path replaces the label text.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click

        Dim oOpenFile As New System.Windows.Forms.OpenFileDialog
        Dim sResult As String = ""
        Dim oFeedListPathRow() As System.Data.DataRow = Nothing
        Dim bAtLeastOneFeedlistSelected As Boolean = False
        Dim bResult As Boolean = False

        Try

            SetFeedListPathDataTable()
            SetFeedListDataTable()

            miFeedListCount = 0
            miTotalNoOfSelectedFeedlist = 0

            mbNewFeedList = False

            With oOpenFile
                .Title = GetLangString(660)
                .InitialDirectory = Application.StartupPath
                .Multiselect = True
                .Filter = "Dat Files (*.dat)|*.dat"
                Dim sSelectedFeedList As String()
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    sSelectedFeedList = .FileNames
                    ' FileNames was already copied to sSelectedFeedList, so disposing the dialog
                    ' here does not affect the loop.
                    .Dispose()
                    For iFeedListCount As Integer = 0 To sSelectedFeedList.Length - 1
                        If ValidateSelectedFeedList(sSelectedFeedList(iFeedListCount)) Then
                            lblSelectedFeedList.Text = lblSelectedFeedList.Text & (vbCrLf) & sResult
                            bAtLeastOneFeedlistSelected = True
                        End If
                    Next
                Else
                    lblSelectedFeedList.Text = ""
                End If

                If bAtLeastOneFeedlistSelected Then

                    LoadFeedListData(miFeedListCount)
                    btnAccept.Enabled = False
                    btnDeleteSelectedFeed.Enabled = False
                    EnableDisableControls(True)
                End If

            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oOpenFile = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only clicks in the Select column matter. The delete button stays enabled while any feed row
    ''' is ticked, counting the box just clicked.
    ''' </summary>
    Private Sub grdFeedDetails_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedDetails.CellContentClick
        '**Row select check box is check or uncheck. 

        Dim firstRowIndex As Integer
        Dim bAtLeastOneRowSelected As Boolean = False

        Try

            If e.ColumnIndex = grdFeedDetails.Columns(msGridCol_Select).Index Then
                For firstRowIndex = 0 To grdFeedDetails.Rows.Count - 1
                    If grdFeedDetails.Rows(firstRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        bAtLeastOneRowSelected = True
                        Exit For
                    End If
                Next

                If bAtLeastOneRowSelected Then
                    btnDeleteSelectedFeed.Enabled = True
                Else
                    btnDeleteSelectedFeed.Enabled = False
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deleting every row at once is refused, so a list keeps at least one feed. After
    ''' confirmation, ticked rows are removed from the bottom up so each removal leaves the indexes
    ''' of rows not yet visited unchanged. For example, with rows 1 and 3 ticked, row 3 goes first
    ''' and row 1 is still at index 1. Navigation is disabled until the change is saved or
    ''' cancelled.
    ''' </summary>
    Private Sub btnDeleteSelectedFeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSelectedFeed.Click
        '**When this button is clicked , before clicking user needs to select at least one row 
        '**That row will be deleted

        'Boolean varible to check if there is at least one row selected
        Dim bAtLestOneRowSelected As Boolean = False
        Dim iRowCount As Integer = 0
        Dim iRowSelected As Integer
        Dim iRowIndex As Integer = 0
        Dim iSelectedRows As Integer = 0

        Try

            If grdFeedDetails.RowCount > 0 Then
                For iRowIndex = 0 To grdFeedDetails.Rows.Count - 1
                    If grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        iSelectedRows = iSelectedRows + 1
                        bAtLestOneRowSelected = True
                    End If
                Next

            End If

            If bAtLestOneRowSelected Then

                If iSelectedRows = grdFeedDetails.Rows.Count Then
                    MessageBox.Show(GetLangString(661) & vbCrLf & GetLangString(662), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If MessageBox.Show(GetLangString(663) & vbCrLf & GetLangString(664), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        Call SetNavigationStatus(False, False, False, False)
                        If grdFeedDetails.RowCount > 0 Then

                            For iRowIndex = grdFeedDetails.Rows.Count - 1 To 0 Step -1
                                If grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then

                                    grdFeedDetails.Rows.RemoveAt(grdFeedDetails.Rows(iRowIndex).Index)
                                End If
                            Next

                        End If
                        Call SetMenuStatus(False, False, True)
                        mbChangesMade = True
                        btnAccept.Enabled = True
                    Else
                        ' When the user declines, the ticks are cleared and the grid is left as it
                        ' was.
                        For iRowIndex = 0 To grdFeedDetails.RowCount - 1
                            If grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                                grdFeedDetails.Rows(iRowIndex).Cells(msGridCol_Select).Value = False
                            End If
                        Next
                    End If
                    btnDeleteSelectedFeed.Enabled = False
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts an empty unsaved list. btnSelectFile is disabled so an opened file cannot replace the
    ''' work. The cache tables are left alone; SaveFeedList rebuilds them because mbNewFeedList is
    ''' True.
    ''' </summary>
    Private Sub mnuNewFeedList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFeedList.Click

        Try
            btnSelectFile.Enabled = False '//*Dont let user to select any Feedlist when user click on New Tool Bar Button and do some work
            grdFeedDetails.Rows.Clear()
            miTotalNoOfSelectedFeedlist = 0
            mbNewFeedList = True
            EnableDisableControls(True)
            SetMenuStatus(False, False, True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation the file at the label's path is deleted from disk with Kill; if that
    ''' throws, nothing else changes. With one list open, the form returns to its start state.
    ''' Otherwise DeleteFeedList drops the list from the cache and shows the first remaining one.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        Try
            If MessageBox.Show(GetLangString(665) & Space(1) & System.IO.Path.GetFileName(lblSelectedFeedList.Text) & Space(1) & GetLangString(666), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Kill(lblSelectedFeedList.Text)
                If grdFeedDetails.RowCount > 0 Then grdFeedDetails.Rows.Clear()
                If miTotalNoOfSelectedFeedlist = 1 Then
                    lblSelectedFeedList.Text = ""
                    SetMenuStatus(True, False, False)
                    btnSelectFile.Enabled = True
                    btnDeleteSelectedFeed.Enabled = False
                Else
                    DeleteFeedList(lblSelectedFeedList.Text)
                End If

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' With unsaved changes and confirmation, a new list is discarded. An existing list is reloaded
    ''' from the cache, which SaveFeedList updates only on saving, so the last loaded or saved rows
    ''' come back. Without changes, the view is closed: opened lists are dropped from memory and the
    ''' form returns to its start state.
    ''' </summary>
    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click

        Try
            If mbChangesMade Then
                If MessageBox.Show(GetLangString(667), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    If mbNewFeedList = True Then
                        grdFeedDetails.Rows.Clear()
                        lblSelectedFeedList.Text = ""
                        SetMenuStatus(True, False, False)
                        btnSelectFile.Enabled = True
                    Else
                        LoadFeedListData(miFeedListCount)
                        SetMenuStatus(False, True, True)
                    End If
                    btnAccept.Enabled = False
                    mbChangesMade = False
                    Call EnableDisableControls(False)
                    btnDeleteSelectedFeed.Enabled = False

                End If
            Else
                grdFeedDetails.Rows.Clear()
                If mbNewFeedList = False Then
                    moDT_FeedList = Nothing
                    moDT_FeedListData = Nothing
                    miTotalNoOfSelectedFeedlist = 0
                End If
                Call EnableDisableControls(False)
                lblSelectedFeedList.Text = ""
                SetMenuStatus(True, False, False)
                SetNavigationStatus(False, False, False, False)
                btnAccept.Enabled = False
                btnSelectFile.Enabled = True
                btnDeleteSelectedFeed.Enabled = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' The form title and the new-list menu item share the same language string.
            Me.Text = GetLangString(235)
            tabPageFeeds.Text = GetLangString(1021)
            lblMill.Text = GetLangString(93)
            lblFeed_Type.Text = GetLangString(4)
            lblSearchFor.Text = GetLangString(956)
            grpInputOutput.Text = GetLangString(1020)
            lblSelectFeedList.Text = GetLangString(547)
            mnuNewFeedList.Text = GetLangString(235)
            mnuCancel.Text = GetLangString(914)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
