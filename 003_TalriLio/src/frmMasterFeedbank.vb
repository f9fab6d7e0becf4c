' Runs a master feed bank window: it fills feed-type and mill check lists, builds the grid columns
' and search combos, then loads matching feeds into the grid when Search is clicked. InitForm runs
' the fill steps in order, and each step only runs if the one before it succeeded. Search, paste
' and delete all keep two per-row "T"/"F" flag arrays sized to the grid. Copy captures selected
' rows, and paste inserts them as new rows below the current row. Delete removes the selected
' feeds through moMasterFeeds and then reloads the grid from the data source.
Imports PriroZo
Imports PriroZo.cLanguage
Imports ZenroMex

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Declared WithEvents so that its DisplayMessage event reaches moMasterFeeds_DisplayMessage;
    ''' search and delete both use it after GetMasterFeedsData has filled it.
    ''' </summary>
    Private WithEvents moMasterFeeds As LanriVex.cFeed_Master
    ''' <summary>
    ''' These names serve both as grid column names and as column names of the deleted-feeds
    ''' DataTable built in btnDelete_Click, so they must match in both places.
    ''' </summary>
    Private Const msFeedName As String = "Name"
    Private Const msSourceID As String = "SourceID"
    Private Const msMill_ID As String = "Mill_ID"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msFeedPurchase As String = "IsPurchased"
    Private Const msSelect As String = "Select"
    ''' <summary>
    ''' PasteSelectedRows writes "-1" into this column to mark a pasted row as new.
    ''' </summary>
    Private Const msChangedRow As String = "ChangedRow"
    ''' <summary>
    ''' PasteSelectedRows copies this value into msCopiedFeedIndex on each pasted row.
    ''' </summary>
    Private Const msFeedIndex As String = "FeedIndex"   'temp use for make corosponding row in collection
    Private Const msCopiedFeedIndex As String = "CopiedFeedIndex" 'use when search
    ''' <summary>
    ''' Set True for the whole of a search load and cleared at its end, including when an exception
    ''' is thrown.
    ''' </summary>
    Private mbDataLoading As Boolean
    Private moException As New cException
    ''' <summary>
    ''' CreateSeletedRowsCollection fills this collection; PasteSelectedRows empties it, so each
    ''' copy can be pasted only once.
    ''' </summary>
    Private moSelectedGridViewRows As DataGridViewRowCollection
    ''' <summary>
    ''' btnDelete_Click removes grid rows at these positions from the last entry to the first, so
    ''' earlier positions are not shifted by removals made before them.
    ''' </summary>
    Private maiSelectedRowsIndex As New ArrayList
    Private moMills As DataTable
    Private moFeedTypes As DataTable
    ''' <summary>
    ''' Set by ProcessDialogKey when Escape arrives outside a data load; its Finally block then
    ''' closes the form.
    ''' </summary>
    Private mbESCPressedOnGrid As Boolean
    ''' <summary>
    ''' While True, ProcessDialogKey skips all key handling, so Escape cannot close the form during
    ''' a load.
    ''' </summary>
    Private mbDataGetting As Boolean
    ''' <summary>
    ''' Reset at each search and counted up by moMasterFeeds_DisplayMessage to decide when to pump
    ''' messages.
    ''' </summary>
    Private miCounter As Integer
    ''' <summary>
    ''' Holds one "T"/"F" flag per grid row, plus one spare slot, because ReDim uses Rows.Count as
    ''' the upper bound; pasted rows are marked "T".
    ''' </summary>
    Private msIsPriceEdited() As String
    ''' <summary>
    ''' Kept in step with msIsPriceEdited: it is resized, shifted on paste and reset on search and
    ''' delete in the same way.
    ''' </summary>
    Private msIsDetailsExceptPriceEdited() As String

    Friend WithEvents grpMasterFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnSelectall As System.Windows.Forms.Button
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpSearchInGrid As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents cmbSearchInForGrid As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearchInGrid As System.Windows.Forms.Button
    Friend WithEvents txtSearchForInGrid As System.Windows.Forms.TextBox
    Friend WithEvents tabFeeds As System.Windows.Forms.TabControl
    Friend WithEvents btnSelectAll_FeedLocked As System.Windows.Forms.Button
    Friend WithEvents btnUnSelectAll_FeedLocked As System.Windows.Forms.Button
    Friend WithEvents lblStatusUnit As System.Windows.Forms.ToolStripStatusLabel
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnSaveList As System.Windows.Forms.Button
    Friend WithEvents grpFeedDetails As System.Windows.Forms.GroupBox
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents lblFeedType As System.Windows.Forms.Label
    Friend WithEvents lblMill As System.Windows.Forms.Label
    Friend WithEvents lblSearchFor As System.Windows.Forms.Label
    Friend WithEvents lblSearchIn As System.Windows.Forms.Label
    Friend WithEvents lblSearchInGrid As System.Windows.Forms.Label
    Friend WithEvents lblSearchForGrid As System.Windows.Forms.Label
    Friend WithEvents oImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Grid column names that IsApplyFormatForColumn leaves without numeric formatting; filled by
    ''' GenerateListForWhichDoNotApplyFormatting.
    ''' </summary>
    Private maUnformattedColumns As ArrayList
    Private Const msFeedPWD As String = "PWD"

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All setup is deferred to InitForm so that the controls built by InitializeComponent exist
    ''' first.
    ''' </summary>
    Private Sub frmMasterFeedbank_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
    End Sub

    ''' <summary>
    ''' Sets captions from numeric language-table entries; the form title and the main group box
    ''' share entry 950.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Me.Text = GetLangString(950)
        grpMasterFeeds.Text = GetLangString(950)
        grpSearch.Text = GetLangString(951)
        lblSearchIn.Text = GetLangString(952)
        lblSearchFor.Text = GetLangString(953)
        grpFeedDetails.Text = GetLangString(488)
        grpSearchInGrid.Text = GetLangString(954)
        lblSearchInGrid.Text = GetLangString(955)
        lblSearchForGrid.Text = GetLangString(956)
        btnSearch.Text = GetLangString(957)
        lblFeedType.Text = GetLangString(4)
        lblMill.Text = GetLangString(93)
        mnuCopy.Text = GetLangString(958)
        mnuPaste.Text = GetLangString(959)
    End Sub

    ''' <summary>
    ''' No Handles clause; InitForm attaches this handler with AddHandler.
    ''' </summary>
    Private Sub btnSelectAll_FeedLocked_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SelectAllFeedsAsLocked()
    End Sub

    Private Sub btnUnSelectAll_FeedLocked_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UnSelectAllFeedsAsLocked()
    End Sub

#Region "Initialisation Of Form"

    ''' <summary>
    ''' Each fill step returns a Boolean, and a False result ends the chain: the code shows an error
    ''' message (except after AddTabsToFeedTabs) and closes the form.
    ''' </summary>
    Private Function InitForm() As Boolean
        Dim bFillResult As Boolean
        Dim bIsFeedReadOnly As Boolean = False
        ' Called before the Try block, so an exception here is not routed to moException by this
        ' method.
        InitializeCommonObjects()
        Try
            bIsFeedReadOnly = (gsPermissions(14) = 2)
            If (bIsFeedReadOnly) Then
                bIsFeedReadOnly = True
            End If
            ' Set before any of the mHandleFeedForm fill calls below run.
            mHandleFeedForm.IsFormOpenedFrom_UserFeedbank = False

            ' Purpose :To fill language label with value fromlanguage file

            LoadFromLanguageFile()
            ' Purpose: Fill the objects appropriately.
            bFillResult = mHandleFeedForm.FillFeedTypes(chklistFeedtype, moFeedTypes)
            If (bFillResult) Then
                bFillResult = mHandleFeedForm.FillMills(chklistMill, moMills)
                If (bFillResult) Then
                    ' If this step fails, the form closes at the Else below without showing any
                    ' message.
                    bFillResult = mHandleFeedForm.AddTabsToFeedTabs(tabFeeds)
                    If (bFillResult) Then
                        bFillResult = mHandleFeedForm.AddColumnsToGrid(grdMasterFeeds, False)
                        If (bFillResult) Then

                            ' Runs only after AddColumnsToGrid has succeeded, because it works
                            ' from the grid's columns.
                            GenerateListForWhichDoNotApplyFormatting()
                            mHandleFeedForm.SetButtons(btnSelectAll, btnUnSelectall, btnSearch)
                            mHandleFeedForm.FillSearchInDBComboBox(cmbSearchIn, txtSearchFor, grpSearchInGrid)
                            mHandleFeedForm.FillSearchInGrdComboBox(cmbSearchInForGrid, txtSearchForInGrid, btnSearchInGrid, btnNext)
                            ' Buttons and saving stay disabled until a search has loaded rows.
                            SetButtonStatus(False)
                            SetSaveStatus(False)
                            mHandleFeedForm.AddHandlers()
                            ' These handlers are attached in code rather than with Handles, once
                            ' for each Load, and they route tab, select-all, filter and cell
                            ' clicks to mHandleFeedForm.
                            AddHandler tabFeeds.SelectedIndexChanged, AddressOf mHandleFeedForm.HandleTabPageChanged
                            AddHandler btnSelectAll.Click, AddressOf mHandleFeedForm.CheckAllFeedsFromGrid
                            AddHandler btnUnSelectall.Click, AddressOf mHandleFeedForm.UnCheckAllFeedsFromGrid
                            ' Changing the mill or feed-type selection calls ClearFeedFromGrid.
                            AddHandler chklistMill.SelectedIndexChanged, AddressOf mHandleFeedForm.ClearFeedFromGrid
                            AddHandler chklistFeedtype.SelectedIndexChanged, AddressOf mHandleFeedForm.ClearFeedFromGrid
                            AddHandler grdMasterFeeds.CellContentClick, AddressOf mHandleFeedForm.HandleGridCellContenctClick
                            AddHandler btnSelectAll_FeedLocked.Click, AddressOf btnSelectAll_FeedLocked_Click
                            AddHandler btnUnSelectAll_FeedLocked.Click, AddressOf btnUnSelectAll_FeedLocked_Click

                            lblStatus.Text = ""
                            lblStatusUnit.Text = ""
                            Me.Cursor = Cursors.Default
                        Else
                            ' Each failure message joins a step-specific string and a shared
                            ' string (90) with a line break.
                            MessageBox.Show(GetLangString(89) + ControlChars.NewLine + GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.Close()
                        End If
                    Else
                        ' Unlike the other failure branches, this one closes without a message.
                        Me.Close()
                    End If
                Else
                    MessageBox.Show(GetLangString(91) + ControlChars.NewLine + GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                End If
            Else
                MessageBox.Show(GetLangString(92) + ControlChars.NewLine + GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception during setup goes to the shared handler, and the form stays open in
            ' whatever state it reached.
            moException.HandleException(ex)
        Finally
        End Try
    End Function
#End Region

#Region "Button Click Events"
    ''' <summary>
    ''' Loads feeds from the data source into the grid. It fixes the two combo columns' True/False
    ''' items, locks IDS_PRT_B3_ID where IUN_Ross is positive and resets both edit-flag arrays to
    ''' "F", all while the form is disabled.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim iGramPerTon As Single = 0.0
        Dim iPorkMem As Single = 0.0
        Dim iFatPercentage As Single = 0.0
        Dim iChaPercentage As Single = 0.0
        Dim iSelPercentage As Single = 0.0
        Dim iRow As Integer = 0
        Dim field As System.Windows.Forms.DataGridViewComboBoxColumn = Nothing
        Dim nIDS_BH As Single = 0.0
        Dim nNDF_ForCHO_C As Single = 0.0
        Dim nDMD_ME As Single = 0.0
        Dim nVAL As Single = 0.0

        Dim nEn As Single = 0.0

        Try
            ' Search stays disabled after a successful load as well (see below).
            btnSearch.Enabled = False
            miCounter = 0
            ' set the flag so that some time condition on the grid changing event will not occure.
            mbDataGetting = True
            mbDataLoading = True
            ' Lets the disabled button repaint before the long load begins.
            Application.DoEvents()
            SetControlStatus(False)
            Me.Cursor = Cursors.WaitCursor

            ' Erase sets both arrays to Nothing, so the ReDim further down builds them afresh for
            ' the new rows.
            Erase msIsDetailsExceptPriceEdited
            Erase msIsPriceEdited

            If (GetMasterFeedsData()) Then
                Application.DoEvents()
                If (Not moMasterFeeds Is Nothing) Then

                    ' The column is looked up as a combo-box column; its items are cleared first
                    ' so that repeated searches do not add "True"/"False" twice.
                    field = grdMasterFeeds.Columns(LanriVex.cConstantsChemcalComponents.Rates_uNDF_For_CHO_C)
                    If (Not field Is Nothing) Then
                        If (field.Items.Count > 0) Then
                            field.Items.Clear()
                        End If
                        field.Items.Add(CStr(True))
                        field.Items.Add(CStr(False))
                        field = Nothing
                    End If

                    field = grdMasterFeeds.Columns(LanriVex.cConstantsChemcalComponents.Rates_Use_UN_Ross)
                    If (Not field Is Nothing) Then
                        If (field.Items.Count > 0) Then
                            field.Items.Clear()
                        End If
                        field.Items.Add(CStr(True))
                        field.Items.Add(CStr(False))
                        field = Nothing
                    End If

                    If (mHandleFeedForm.SetDataToGrid(moMasterFeeds, lblStatus, oStatusStrip)) Then
                        ApplyColorSetting()
                        SetCounterStatus()
                        SetSaveStatus(False)
                        btnSearch.Enabled = False
                        ' Needs cmbSearchInForGrid to hold at least one item, which
                        ' FillSearchInGrdComboBox provides at start-up.
                        cmbSearchInForGrid.SelectedIndex = 0
                    Else

                    End If

                End If
            End If

            If grdMasterFeeds.RowCount > 0 Then

                For iRow = 0 To grdMasterFeeds.Rows.Count - 1

                    ' Rows whose IUN_Ross cell shows "NA" are left untouched. A positive value,
                    ' such as 2.5, forces IDS_PRT_B3_ID to 100 and locks it. A value of 0 or below
                    ' leaves that cell editable.
                    If grdMasterFeeds.Rows(iRow).Cells(LanriVex.cConstantsChemcalComponents.Rates_IUN_Ross).EditedFormattedValue <> "NA" Then
                        If (grdMasterFeeds.Rows(iRow).Cells(LanriVex.cConstantsChemcalComponents.Rates_IUN_Ross).EditedFormattedValue > 0) Then
                            grdMasterFeeds.Rows(iRow).Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B3_ID).Value = 100
                            grdMasterFeeds.Rows(iRow).Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = True
                        Else
                            grdMasterFeeds.Rows(iRow).Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = False
                        End If
                    End If

                Next
                ' The update-dates button is shown only once at least one row is loaded.
                btnUpdateDates.Visible = True
                btnUpdateDates.Enabled = True
            End If

            If grdMasterFeeds.Rows.Count > 0 Then

                ' The upper bound is Rows.Count, so for 10 rows the arrays get slots 0..10. The
                ' loop sets slots 0..9 to "F" and leaves slot 10 as Nothing.
                ReDim Preserve msIsPriceEdited(grdMasterFeeds.Rows.Count)
                ReDim Preserve msIsDetailsExceptPriceEdited(grdMasterFeeds.Rows.Count)
                For count As Integer = 0 To grdMasterFeeds.Rows.Count - 1
                    msIsPriceEdited(count) = "F"
                    msIsDetailsExceptPriceEdited(count) = "F"
                Next

            End If

            EnableFeedLockedSelectionButton()

            ' These resets are repeated in the Catch block, so the form is never left disabled
            ' with a wait cursor.
            SetControlStatus(True)
            Me.Cursor = Cursors.Arrow
            mbDataLoading = False
            mbDataGetting = False
        Catch ex As Exception
            moException.HandleException(ex)
            SetControlStatus(True)
            Me.Cursor = Cursors.Arrow
            mbDataLoading = False
            mbDataGetting = False
        End Try
    End Sub
    ''' <summary>
    ''' Disables the main group box and the title-bar control box, so the form cannot be edited or
    ''' closed from the title bar during a load.
    ''' </summary>
    Private Function SetControlStatus(ByVal bFlag As Boolean)
        Try
            grpMasterFeeds.Enabled = bFlag
            MyBase.ControlBox = bFlag
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Try
            ' False is passed here, while delete passes True; paste is enabled only when at least
            ' one row was captured.
            CreateSeletedRowsCollection(False)
            If Not moSelectedGridViewRows Is Nothing Then
                If moSelectedGridViewRows.Count > 0 Then
                    btnPaste.Enabled = True
                    mnuPaste.Enabled = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub btnPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        Try
            ' Pastes as new rows. After success, paste is disabled because PasteSelectedRows has
            ' emptied the copied collection.
            If PasteSelectedRows(True) = True Then
                ChangesDone(sender, e)
                btnPaste.Enabled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While mbDataGetting is True, no key reaches the base class and the function returns the
    ''' default False. Otherwise the key is processed normally, and Escape then closes the form in
    ''' Finally.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If Not mbDataGetting Then
                If keyData = Keys.Escape Then
                    mbESCPressedOnGrid = True
                    Return MyBase.ProcessDialogKey(keyData)
                Else
                    mbESCPressedOnGrid = False
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Closing happens after base processing, so a grid edit cancelled by Escape is handled
            ' before the form closes.
            If mbESCPressedOnGrid Then
                If keyData = Keys.Escape Then Me.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Rows are built from a clone of grid row 0 and filled cell by cell from the copied rows, then
    ''' inserted one after another directly below the current row. Example: current row 4 with two
    ''' copied rows gives inserted positions 5 and 6, so iAddedRowsIndex is {5, 6}.
    ''' </summary>
    Private Function PasteSelectedRows(ByVal bPasteAsNewRow As Boolean) As Boolean
        'Purpose :To paste feed rows copied from same process + update changed fields in change column
        'Inputs  :bPasteAsNewRow - flag to decide whether to make new rows after Paste.
        'Date    : 20-May-2008
        Dim bResult As Boolean = False
        Dim iCurrentRowIndex As Integer = 0
        Dim bIsMillMatch As Boolean = False
        Dim iAddedRowsIndex() As Integer = Nothing
        Dim iRowsCounter As Integer = 0
        Dim oSelectedFeedRow As DataGridViewRow
        Dim iTmpCounter As Integer = 0
        Dim sIsEdited() As String = Nothing
        Dim count As Integer
        Dim i As Integer
        Dim iOldIndex As Integer
        Try
            If grdMasterFeeds.RowCount > 0 Then
                ' Needs a current row, because CurrentRow.Index is read whenever the grid has
                ' rows.
                iCurrentRowIndex = grdMasterFeeds.CurrentRow.Index

                If Not moSelectedGridViewRows Is Nothing Then
                    If (moSelectedGridViewRows.Count > 0) Then
                        Dim bIsPurchasedField As Boolean
                        ' Keeps the original current row index, which is used later to scroll the
                        ' grid.
                        iRowsCounter = iCurrentRowIndex
                        iCurrentRowIndex = iCurrentRowIndex + 1

                        For iCount As Integer = 0 To moSelectedGridViewRows.Count - 1
                            oSelectedFeedRow = grdMasterFeeds.Rows(0).Clone
                            For Counter As Integer = 0 To grdMasterFeeds.ColumnCount - 1
                                ' The IsPurchased value is never copied; for a Composite feed it
                                ' is set to "N/A" and locked.
                                bIsPurchasedField = (grdMasterFeeds.Columns(Counter).Name = msFeedPurchase)
                                If (bIsPurchasedField) Then
                                    If moSelectedGridViewRows(iCount).Cells(msFeedType).Value = "Composite" Then
                                        oSelectedFeedRow.Cells(Counter).Value = "N/A"
                                        oSelectedFeedRow.Cells(Counter).ReadOnly = True
                                    End If
                                Else
                                    oSelectedFeedRow.Cells(Counter).Value = moSelectedGridViewRows(iCount).Cells(Counter).Value
                                    ' Each copied value is shown in the changed-value color, so
                                    ' pasted data stands out.
                                    oSelectedFeedRow.Cells(Counter).Style.ForeColor = cColorSetting.ValueChangedColor
                                End If
                                ' A cell that was read-only in the source row stays read-only in
                                ' the pasted row.
                                If (moSelectedGridViewRows(iCount).Cells(Counter).ReadOnly) Then
                                    oSelectedFeedRow.Cells(Counter).ReadOnly = True
                                End If
                            Next
                            grdMasterFeeds.Rows.Insert(iCurrentRowIndex, oSelectedFeedRow)
                            ' Commits any pending edit so the inserted row's values are in the
                            ' grid before the marker columns are written.
                            grdMasterFeeds.EndEdit(DataGridViewDataErrorContexts.Commit)
                            grdMasterFeeds.RefreshEdit()
                            If (bPasteAsNewRow) Then
                                ' Marks the row as new, stamps the current time, and records the
                                ' source row's FeedIndex so the copy can be traced back to its
                                ' original.
                                oSelectedFeedRow.Cells(msChangedRow).Value = "-1"
                                oSelectedFeedRow.Cells(msLastUpdateDate).Value = Now
                                oSelectedFeedRow.Cells(msCopiedFeedIndex).Value = moSelectedGridViewRows(iCount).Cells(msFeedIndex).Value
                            End If
                            oSelectedFeedRow.Cells(msSelect).Value = False
                            ReDim Preserve iAddedRowsIndex(iTmpCounter)
                            iAddedRowsIndex(iTmpCounter) = iCurrentRowIndex
                            iTmpCounter = iTmpCounter + 1
                            iCurrentRowIndex = iCurrentRowIndex + 1
                        Next

                        ' ReDim Preserve below builds a new array, so sIsEdited keeps the old
                        ' flags in their old positions for the remapping loop.
                        If msIsPriceEdited IsNot Nothing Then
                            sIsEdited = msIsPriceEdited
                        End If
                        ReDim Preserve msIsPriceEdited(grdMasterFeeds.Rows.Count)
                        ' The added-row list is scanned for each slot, so a pasted row gets "T";
                        ' any other slot keeps the old flag of its row, shifted past the pasted
                        ' rows, and slots past the old length get "F".
                        For count = 0 To msIsPriceEdited.Length - 1

                            For i = 0 To iAddedRowsIndex.Length - 1
                                If (count = iAddedRowsIndex(i)) Then
                                    bIsMillMatch = True
                                    Exit For
                                End If
                            Next

                            If (bIsMillMatch) Then
                                msIsPriceEdited(count) = "T"
                                bIsMillMatch = False
                            Else
                                iOldIndex = count
                                ' The pasted rows are contiguous, so every slot after the first
                                ' pasted position moves back by the paste count. Example: with {5,
                                ' 6} pasted, slot 7 takes old flag 5 and slot 3 keeps old flag 3.
                                If count > iAddedRowsIndex(0) Then iOldIndex = count - iAddedRowsIndex.Length
                                If iOldIndex <= sIsEdited.Length - 1 Then
                                    msIsPriceEdited(count) = sIsEdited(iOldIndex)
                                Else
                                    msIsPriceEdited(count) = "F"
                                End If
                            End If

                        Next


                        ' Same remapping as for price flags, applied to the details flags.
                        If msIsDetailsExceptPriceEdited IsNot Nothing Then
                            sIsEdited = msIsDetailsExceptPriceEdited
                        End If
                        ReDim Preserve msIsDetailsExceptPriceEdited(grdMasterFeeds.Rows.Count)
                        For count = 0 To msIsDetailsExceptPriceEdited.Length - 1

                            For i = 0 To iAddedRowsIndex.Length - 1
                                If (count = iAddedRowsIndex(i)) Then
                                    bIsMillMatch = True
                                    Exit For
                                End If
                            Next

                            If (bIsMillMatch) Then
                                msIsDetailsExceptPriceEdited(count) = "T"
                                bIsMillMatch = False
                            Else
                                iOldIndex = count
                                If count > iAddedRowsIndex(0) Then iOldIndex = count - iAddedRowsIndex.Length
                                If iOldIndex <= sIsEdited.Length - 1 Then
                                    msIsDetailsExceptPriceEdited(count) = sIsEdited(iOldIndex)
                                Else
                                    msIsDetailsExceptPriceEdited(count) = "F"
                                End If
                            End If

                        Next
                        ' True only when at least one copied row was inserted.
                        bResult = True

                    End If

                    ' Marks the form as having unsaved changes and empties the copied rows, so a
                    ' second paste does nothing until the next copy.
                    SetSaveStatus(True)
                    moSelectedGridViewRows.Clear()
                    ' Scrolls so the row above the original current row is shown first; this is
                    ' skipped when the paste started from row 0.
                    If iRowsCounter > 0 Then
                        grdMasterFeeds.FirstDisplayedScrollingRowIndex = iRowsCounter - 1
                    End If
                    ' Both locked-selection buttons are hidden after a paste.
                    If (btnSelectAll_FeedLocked.Visible = True) Then
                        btnSelectAll_FeedLocked.Visible = False
                    End If

                    If (btnUnSelectAll_FeedLocked.Visible = True) Then
                        btnUnSelectAll_FeedLocked.Visible = False
                    End If

                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
            bResult = False
        Finally
            ' Assigning the result in Finally returns False whenever an exception was handled.
            PasteSelectedRows = bResult
        End Try
    End Function

    ''' <summary>
    ''' Only a Yes answer deletes. The selected feeds are sent to DeleteMasterFeeds by name, source
    ''' and mill, and the grid rows are removed. The grid is then reloaded from the data source, and
    ''' every edit flag is reset.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Integer = 0
        Dim ResultDialog As DialogResult
        Dim oDataTable As DataTable = Nothing
        Dim oDataRow As DataRow = Nothing
        Dim iNextRowIndex As Integer = 0
        Try
            ResultDialog = MessageBox.Show(GetLangString(70), gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If ResultDialog = DialogResult.Yes Then
                CreateSeletedRowsCollection(True)
                If Not moSelectedGridViewRows Is Nothing Then
                    If moSelectedGridViewRows.Count > 0 Then
                        oDataTable = moMasterFeeds.GetCloneTableForFeedsDeleted
                        For i = 0 To moSelectedGridViewRows.Count - 1
                            oDataRow = oDataTable.NewRow
                            With oDataRow
                                ' Concatenating with "" turns a Nothing cell value into an empty
                                ' string before it is stored in the DataRow.
                                .Item(msFeedName) = "" & moSelectedGridViewRows(i).Cells(msFeedName).Value
                                .Item(msSourceID) = "" & moSelectedGridViewRows(i).Cells(msSourceID).Value
                                .Item(msMill_ID) = "" & moSelectedGridViewRows(i).Cells(msMill_ID).Value
                            End With
                            oDataTable.Rows.Add(oDataRow)
                        Next i
                        ' Grid rows are removed only after the data source reports a successful
                        ' delete.
                        If moMasterFeeds.DeleteMasterFeeds(oDataTable) Then
                            For i = maiSelectedRowsIndex.Count - 1 To 0 Step -1
                                grdMasterFeeds.Rows.RemoveAt(CInt(maiSelectedRowsIndex.Item(i)))
                            Next i
                            ' Example: with selected positions {3, 7}, the result is 7 − 2 = 5. If
                            ' 5 lies between 0 and RowCount − 1, row 6 is selected; otherwise the
                            ' last row is selected, if there is more than one row.
                            iNextRowIndex = maiSelectedRowsIndex.Item(maiSelectedRowsIndex.Count - 1) - oDataTable.Rows.Count
                            If iNextRowIndex > 0 And iNextRowIndex < (grdMasterFeeds.RowCount - 1) Then
                                grdMasterFeeds.Rows(iNextRowIndex + 1).Cells(msSelect).Selected = True
                            Else
                                iNextRowIndex = grdMasterFeeds.RowCount - 1
                                If iNextRowIndex > 0 Then
                                    grdMasterFeeds.Rows(iNextRowIndex).Cells(msSelect).Selected = True
                                End If
                            End If
                            SetCounterStatus()
                            SetButtonStatus(False)
                            ' Refresh the form automatically.
                            If GetMasterFeedsData() Then
                                lblStatus.Text = ""
                                lblStatusUnit.Text = ""
                                If (Not moMasterFeeds Is Nothing) Then
                                    If mHandleFeedForm.SetDataToGrid(moMasterFeeds, lblStatus, oStatusStrip) Then
                                        ApplyColorSetting()
                                        SetCounterStatus()
                                        SetSaveStatus(False)
                                        btnSearch.Enabled = False
                                        cmbSearchInForGrid.SelectedIndex = 0

                                        If grdMasterFeeds.Rows.Count > 0 Then

                                            ' The flag arrays are rebuilt when their size does
                                            ' not match the reloaded grid; every row is then
                                            ' reset to "F".
                                            If msIsDetailsExceptPriceEdited.Length <> grdMasterFeeds.Rows.Count + 1 Then
                                                Erase msIsDetailsExceptPriceEdited
                                                ReDim Preserve msIsDetailsExceptPriceEdited(grdMasterFeeds.Rows.Count)
                                            End If

                                            If msIsPriceEdited.Length <> grdMasterFeeds.Rows.Count + 1 Then
                                                Erase msIsPriceEdited
                                                ReDim Preserve msIsPriceEdited(grdMasterFeeds.Rows.Count)
                                            End If

                                            For count As Integer = 0 To grdMasterFeeds.Rows.Count - 1
                                                msIsDetailsExceptPriceEdited(count) = "F"
                                                msIsPriceEdited(count) = "F"
                                            Next

                                        End If

                                    Else

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Shows each progress message from moMasterFeeds in the status strip. It calls DoEvents only
    ''' on every 20th message (20, 40, …), which keeps the window responsive without pumping events
    ''' for each message.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        lblStatus.Text = GetLangString(73) & Space(1) & sMessage
        oStatusStrip.Refresh()
        miCounter = miCounter + 1
        If miCounter Mod 20 = 0 Then
            Application.DoEvents()
        End If
    End Sub
End Class
