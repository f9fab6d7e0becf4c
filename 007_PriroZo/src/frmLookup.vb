''' <summary>
''' Shows the first table of a host-supplied DataSet in grdLookup and appends a Boolean tick column
''' to it. The user ticks one row, or many when AllowMultiSelect is on, and accepting copies the
''' ticked rows (without the tick column) into SelectedDataSet and closes the form. The host sets
''' the properties before the form loads. frmLookup_Load, the combo box, a maintenance reload and
''' the max-version checkbox all rebuild through SetLookup. SetLookup chooses the all-versions or
''' max-version data and binds it through ApplySelectedDataSet and SetGrid, then reads the
''' visible-column indexes that SetColWidth filled. Ticks live in moDataTable's last column and are
''' kept in step by the click, content-click and selection handlers through shared flags, while
''' sorting, ranges, saved lists and cSearch all work on that same table.
''' </summary>
Public Class frmLookup
    Inherits System.Windows.Forms.Form

#Region " Enum "
    ''' <summary>
    ''' Last direction applied by SortAndAssign. Each call sorts opposite to the stored value and
    ''' then stores the new one, so Descending means the next sort will be ascending.
    ''' </summary>
    Public Enum CustomSortMode
        Ascending
        Descending
    End Enum
#End Region

#Region " Objects "
    Private moException As cException
    ''' <summary>
    ''' Search helper shared with the grid. SetLookup gives it this form and grdLookup,
    ''' ApplySelectedDataSet and SortAndAssign keep its SourceDataSet on the current data, and
    ''' column clicks change which column it searches.
    ''' </summary>
    Private mocSearch As New cSearch
    Private mocColorSetting As New cColorSetting
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised from the combo-box path before SetLookup runs. A handler that switches lookups must
    ''' assign DataSet (and any caption or columns) synchronously, because SetLookup rebuilds from
    ''' whatever moDataSet holds when the handler returns.
    ''' </summary>
    Public Event IndexChanged(ByVal iSelectedIndex As Integer, ByVal sSelectedText As String)
    Public Event OpenMaintenanceClick()
    ''' <summary>
    ''' Raised right after OpenMaintenanceClick. A handler that sets ReloadData to True, usually
    ''' together with a fresh DataSet, makes ToolStripBtnOpen_Click rebuild the grid.
    ''' </summary>
    Public Event ReloadLookup()
#End Region

#Region " Variables "
    Private msCaption As String
    Private mbAllowMultiSelect As Boolean
    Private moSelectedDataSet As New DataSet
    Private moDataSet As New DataSet
    Private msSql As String
    Private moDataTable As New DataTable
    ''' <summary>
    ''' Index of the tick column. SetGrid sets it to the last column of moDataTable, which holds
    ''' because ApplySelectedDataSet appends that Boolean column after the data columns; every
    ''' selection handler reads and writes ticks through this index.
    ''' </summary>
    Private miSelect As Integer
    Private mbSaveMenu As Boolean
    Private mbFilterMenu As Boolean
    Private mbArchiveMenu As Boolean
    Private mbHelpMenu As Boolean
    Private mbShowComboBox As Boolean
    Private moLookupComboBox As ComboBox
    Private miTxtSearchMaxLen As Integer
    Private miColIdxToSetMaxLength As Integer
    Private mbComboBox_SetDefaultLookup As Boolean
    Private miComboBox_SetDefaultLookupIndex As Integer
    Private mbShowSearchMenu As Boolean
    Private moFormIcon As Form
    ''' <summary>
    ''' Names of columns to hide, filled in order by the HiddenColumnName property. The constructor
    ''' seeds slot 0 with an empty name, and blank entries are skipped wherever the list is applied.
    ''' </summary>
    Private msHiddenColumnName() As String
    ''' <summary>
    ''' Count of names stored through HiddenColumnName and the highest index ValidateIndex accepts,
    ''' so names must be added as 0, 1, 2 and so on.
    ''' </summary>
    Private miHiddenColIndex As Integer
    ''' <summary>
    ''' Indexes of the data columns that were visible when SetColWidth last ran, in column order.
    ''' SetGetLangString takes entries 0 and 1 as the code and name columns named on the sort
    ''' checkboxes.
    ''' </summary>
    Private miVisibleColumns() As Integer
    Private miCode As Integer
    Private miName As Integer
    Private mbShowMaintenance As Boolean = False
    Private mbRelaodData As Boolean = False
    Private mbDialogOpened As Boolean = False
    ''' <summary>
    ''' Chooses whether accept and cancel are the menu items (OnTop) or the buttons (OnBottom).
    ''' SetButtonPosition turns any other value into OnTop, and the selection handlers use it to
    ''' pick which accept control to enable.
    ''' </summary>
    Private muButtonsPosition As mGlobal.SetButtonsPosition
    Private msColumnFormatting() As String
    Private mbAllowCustomSort As Boolean = False
    Private muSortMode As CustomSortMode
    ''' <summary>
    ''' First and second data columns that SetGrid found visible, ignoring the tick column.
    ''' SelectItemFrmLookup sorts the returned rows by one of them, depending on which sort checkbox
    ''' is ticked.
    ''' </summary>
    Private miFirstVisibleCol As Integer = 0
    Private miSecondVisibleCol As Integer = 0
    Private mbDoubleClicked As Boolean = False
    Private mbShowMaximumVersion As Boolean = False
    Private msVersionColumnName As String = ""
    Private msKeyColumnNameToHandleMaxVersion As String = ""
    ''' <summary>
    ''' Set by the DataSet property when ShowMaximumVersion is already on, and set again at the end
    ''' of frmLookup_Load. GetMaxVersionData reduces this set to one row per key, and SetLookup
    ''' restores it when the version checkbox is cleared.
    ''' </summary>
    Private moDataSet_AllVersions As DataSet = Nothing
    ''' <summary>
    ''' Result of GetMaxVersionData. When the source has no rows or no keys it is a DataSet with no
    ''' tables, and SetLookup then leaves moDataSet as it was.
    ''' </summary>
    Private moDataSet_MaxVersions As DataSet = Nothing
    Private mbAllowUserList As Boolean = False
    Private msFilterString As String = ""
    Private msHeaderString As String = ""
    Private miColIndexForList As Integer = 0
    Private mbShowSotringOptions As Boolean
    Private mbSearchTypeEntireString As Boolean = True
    Private mbShowRange As Boolean = False
    ''' <summary>
    ''' Column positions in grdShowRange for the From and To value of each range row.
    ''' </summary>
    Private Const miConst_RangeFrom As Integer = 0
    Private Const miConst_RangeTo As Integer = 1
    Private mbShowLookupWithoutSorting As Boolean = True
    Private miRangeColumnIndex As Integer = 0
    ''' <summary>
    ''' True for the duration of frmLookup_Load, so grdLookup_SelectionChanged does not tick rows
    ''' while the grid is being bound and its first cell selected.
    ''' </summary>
    Private mbFormLoading As Boolean = False
    ''' <summary>
    ''' Set by frmLookup_KeyDown for Ctrl+A and Shift. grdLookup_SelectionChanged then ticks every
    ''' selected row instead of toggling only the first one, and clears both flags.
    ''' </summary>
    Private mbCtrlKeyPressed As Boolean = False
    Private mbShiftKeyPressed As Boolean = False
    ''' <summary>
    ''' Set by grdLookup_SelectionChanged once it has updated ticks, so grdLookup_CellClick skips
    ''' its own toggle for the same click; CellClick clears it in its Finally block.
    ''' </summary>
    Private mbSelectionChanged As Boolean = False
    ''' <summary>
    ''' Set when a header cell is clicked. The next grdLookup_SelectionChanged unselects all cells
    ''' and skips tick handling, so re-sorting ticks nothing, and then clears the flag.
    ''' </summary>
    Private mbSortedColumn As Boolean = False
    ''' <summary>
    ''' Set when a key goes down while the grid has focus. grdLookup_SelectionChanged uses these two
    ''' flags to untick row 0, which SetGrid selects after binding and which would otherwise become
    ''' ticked when focus arrives by keyboard.
    ''' </summary>
    Private mbTabKeyPressed As Boolean = False
    Private mbDeselectFirstRow As Boolean = False
    ''' <summary>
    ''' While True, grdLookup_SelectionChanged leaves ticks alone. It is raised around text
    ''' searches, accepting and saving a list, where the grid selection moves without the user
    ''' picking a row.
    ''' </summary>
    Private mbRowSelectedToReturn As Boolean = False
    Private mbShowLookupFromVBApplication As Boolean = False
    ''' <summary>
    ''' True only while grdLookup_SelectionChanged reruns the text search. In multi-select it keeps
    ''' row 0 unticked if that rerun selects it.
    ''' </summary>
    Private mbGettingFirstRow As Boolean = False
    ''' <summary>
    ''' Tells SortAndAssign not to rebind grdLookup. SetGrid rebinds once after the initial sort and
    ''' then clears the flag.
    ''' </summary>
    Private mbSetGridWithoutSort As Boolean = False
    Private mbShowSortedColumnLabel As Boolean


#End Region

#Region " Properties "
    Friend Property Caption() As String
        Get
            Return msCaption
        End Get
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect only for multi-select lookups, through SetClearButtons_OnAllowMultiSelect,
    ''' which shows the range menu entry.
    ''' </summary>
    Public WriteOnly Property ShowRange() As Boolean
        Set(ByVal Value As Boolean)
            mbShowRange = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to cSearch in SetLookup. It does not affect the range filters, which choose exact or
    ''' prefix matching themselves.
    ''' </summary>
    Public WriteOnly Property SearchTypeEntireString() As Boolean
        Set(ByVal Value As Boolean)
            mbSearchTypeEntireString = Value
        End Set
    End Property

    Public WriteOnly Property ShowSortingOptions() As Boolean
        Set(ByVal Value As Boolean)
            mbShowSotringOptions = Value
        End Set
    End Property

    Friend Property AllowMultiSelect() As Boolean
        Get
            Return mbAllowMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            mbAllowMultiSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the all-versions source only when ShowMaximumVersion was set earlier.
    ''' frmLookup_Load copies moDataSet into it again after the first SetLookup, so the order in
    ''' which the host sets these properties only affects that first build.
    ''' </summary>
    Friend Property DataSet() As DataSet
        Get
            Return moDataSet
        End Get
        Set(ByVal Value As DataSet)
            moDataSet = Value
            If mbShowMaximumVersion Then moDataSet_AllVersions = moDataSet
        End Set
    End Property

    Friend Property SaveMenu() As Boolean
        Get
            Return mbSaveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbSaveMenu = Value
        End Set
    End Property

    Friend Property FilterMenu() As Boolean
        Get
            Return mbFilterMenu
        End Get
        Set(ByVal Value As Boolean)
            mbFilterMenu = Value
        End Set
    End Property

    Friend Property ArchiveMenu() As Boolean
        Get
            Return mbArchiveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbArchiveMenu = Value
        End Set
    End Property

    Friend Property HelpMenu() As Boolean
        Get
            Return mbHelpMenu
        End Get
        Set(ByVal Value As Boolean)
            mbHelpMenu = Value
        End Set
    End Property

    Friend Property ShowComboBox() As Boolean
        Get
            Return mbShowComboBox
        End Get
        Set(ByVal Value As Boolean)
            mbShowComboBox = Value
        End Set
    End Property

    Friend Property LookupComboBox() As System.Windows.Forms.ComboBox
        Get
            Return moLookupComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            moLookupComboBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Result of the lookup: one table holding the ticked rows without the tick column.
    ''' ReturnDataSet fills it when the user accepts, and btnCancel empties its rows.
    ''' </summary>
    Friend ReadOnly Property SelectedDataSet() As DataSet
        Get
            Return moSelectedDataSet
        End Get
    End Property

    Friend Property ComboBox_SetDefaultLookup() As Boolean
        Get
            Return mbComboBox_SetDefaultLookup
        End Get
        Set(ByVal Value As Boolean)
            mbComboBox_SetDefaultLookup = Value
        End Set
    End Property

    Friend Property ComboBox_SetDefaultLookupIndex() As Integer
        Get
            Return miComboBox_SetDefaultLookupIndex
        End Get
        Set(ByVal Value As Integer)
            miComboBox_SetDefaultLookupIndex = Value
        End Set
    End Property

    Friend Property ShowSearchMenu() As Boolean
        Get
            Return mbShowSearchMenu
        End Get
        Set(ByVal Value As Boolean)
            mbShowSearchMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Only its Icon is used, and frmLookup_Load copies it to this form.
    ''' </summary>
    Friend Property FormIcon() As System.Windows.Forms.Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            moFormIcon = Value
        End Set
    End Property

    Friend Property ShowMaintenance() As Boolean
        Get
            Return mbShowMaintenance
        End Get
        Set(ByVal Value As Boolean)
            mbShowMaintenance = Value
        End Set
    End Property

    Public WriteOnly Property ReloadData() As Boolean
        Set(ByVal value As Boolean)
            mbRelaodData = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, write-only. Each accepted call resizes the array to
    ''' miHiddenColIndex + 1 slots and counts one more name, so sequential indexes 0, 1, 2 give one
    ''' slot per name. An index below 0 or above the current count is ignored. Example: after names
    ''' at 0 and 1 the count is 2, so index 2 is accepted and index 5 is dropped.
    ''' </summary>
    Default Public WriteOnly Property HiddenColumnName(ByVal iHiddenColIndex As Integer) As String
        Set(ByVal Value As String)
            If ValidateIndex(iHiddenColIndex) Then
                ReDim Preserve msHiddenColumnName(miHiddenColIndex)
                msHiddenColumnName(iHiddenColIndex) = Value
                miHiddenColIndex = miHiddenColIndex + 1
            End If
        End Set
    End Property

    Public WriteOnly Property ButtonsPosition() As SetButtonsPosition
        Set(ByVal value As SetButtonsPosition)
            muButtonsPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Grows the array until iColumnIndex fits and keeps earlier formats. SetGrid applies each
    ''' entry as DefaultCellStyle.Format to the column at the same index; skipped indexes stay
    ''' Nothing and are passed over there.
    ''' </summary>
    Public WriteOnly Property ColumnFormatting(ByVal iColumnIndex As Integer) As String
        Set(ByVal value As String)
            If msColumnFormatting Is Nothing OrElse msColumnFormatting.Length <= iColumnIndex Then
                ReDim Preserve msColumnFormatting(iColumnIndex)
            End If
            msColumnFormatting(iColumnIndex) = value
        End Set
    End Property

    Public WriteOnly Property AllowCustomSort() As Boolean
        Set(ByVal value As Boolean)
            mbAllowCustomSort = value
        End Set
    End Property

    ''' <summary>
    ''' Enables the version checkbox and the max-version path in SetLookup. VersionColumnName and
    ''' KeyColumnNameToHandleMaxVersion must name columns of the first table for GetMaxVersionData
    ''' to produce any rows.
    ''' </summary>
    Public WriteOnly Property ShowMaximumVersion() As Boolean
        Set(ByVal value As Boolean)
            mbShowMaximumVersion = value
        End Set
    End Property

    Public WriteOnly Property VersionColumnName() As String
        Set(ByVal value As String)
            msVersionColumnName = value
        End Set
    End Property

    Public WriteOnly Property KeyColumnNameToHandleMaxVersion() As String
        Set(ByVal value As String)
            msKeyColumnNameToHandleMaxVersion = value
        End Set
    End Property

    Public WriteOnly Property AllowUserList() As Boolean
        Set(ByVal value As Boolean)
            mbAllowUserList = value
        End Set
    End Property

    ''' <summary>
    ''' FilterForList is the filter of the list file dialogs, and together with HeaderForList it
    ''' forms the first line of a list file, which OpenListFile requires to match exactly.
    ''' ColumnForListToFill is the data column whose values are written to the file and matched when
    ''' it is read back.
    ''' </summary>
    Public WriteOnly Property FilterForList() As String
        Set(ByVal value As String)
            msFilterString = value
        End Set
    End Property

    Public WriteOnly Property HeaderForList() As String
        Set(ByVal value As String)
            msHeaderString = value
        End Set
    End Property

    Public WriteOnly Property ColumnForListToFill() As Integer
        Set(ByVal value As Integer)
            miColIndexForList = value
        End Set
    End Property

    ''' <summary>
    ''' When False, SetGrid sorts by the first visible column after binding. With the default True
    ''' it only points the search at that column.
    ''' </summary>
    Public WriteOnly Property ShowLookupWithoutSorting() As Boolean
        Set(ByVal value As Boolean)
            mbShowLookupWithoutSorting = value
        End Set
    End Property

    ''' <summary>
    ''' Data column index in moDataTable, not in display order, whose values ApplyRangeToLookup
    ''' compares with the range rows.
    ''' </summary>
    Public WriteOnly Property RangeColumnIndex() As Integer
        Set(ByVal value As Integer)
            miRangeColumnIndex = value
        End Set
    End Property

    Public WriteOnly Property ShowLookupFromVBApplication() As Boolean
        Set(ByVal value As Boolean)
            mbShowLookupFromVBApplication = value
        End Set
    End Property

    ''' <summary>
    ''' When True, a header click shows in lblSearchOn which column the text search now uses.
    ''' </summary>
    Public WriteOnly Property ShowSortedColumnLabel() As Boolean
        Set(ByVal value As Boolean)
            mbShowSortedColumnLabel = value
        End Set
    End Property
#End Region

#Region " Main Subroutines "
    ''' <summary>
    ''' The hidden-name array starts with one empty entry. SetGrid, SetColWidth and PadCodeData can
    ''' then read its Length and Trim each slot even when no column was hidden.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        moException = New cException
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        ReDim msHiddenColumnName(0)
        msHiddenColumnName(0) = ""
    End Sub

    ''' <summary>
    ''' Accepts 0 up to the current count, meaning an existing slot or the next free one. The
    ''' HiddenColumnName setter ignores the value when this returns False.
    ''' </summary>
    Private Function ValidateIndex(ByVal iHiddenColIndex As Integer) As Boolean
        Dim bReturn As Boolean

        Try
            bReturn = True
            If iHiddenColIndex < 0 Or iHiddenColIndex > miHiddenColIndex Then
                bReturn = False
            End If
        Catch oEx As Exception
            bReturn = True
            moException.HandleException(oEx)
        Finally
            ValidateIndex = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the whole grid from moDataSet, and is rerun by Load, the combo box, the max-version
    ''' checkbox and a maintenance reload. With ShowMaximumVersion it first swaps moDataSet for the
    ''' max-version or all-versions set. The order of calls below matters: ApplySelectedDataSet
    ''' leads through SetGrid to SetColWidth, which fills miVisibleColumns, and SetGetLangString
    ''' then reads it.
    ''' </summary>
    Private Sub SetLookup()
        Try
            If mbShowMaximumVersion Then
                If chkShowMaximumVersion.Checked Then
                    Call GetMaxVersionData()
                    If Not moDataSet_MaxVersions Is Nothing Then
                        If moDataSet_MaxVersions.Tables.Count > 0 Then
                            For iCount As Integer = 0 To moDataSet_MaxVersions.Tables(0).Columns.Count - 1 Step 1
                                ' The tick column added by an earlier ApplySelectedDataSet is
                                ' dropped, so the next ApplySelectedDataSet appends a fresh, empty
                                ' one as the last column. That keeps miSelect pointing at it and
                                ' clears ticks left over from the other view.
                                If moDataSet_MaxVersions.Tables(0).Columns(iCount).ColumnName = GetLangString(61) Then
                                    moDataSet_MaxVersions.Tables(0).Columns.RemoveAt(iCount)
                                    Exit For
                                End If
                            Next
                            moDataSet = moDataSet_MaxVersions
                        End If
                    End If
                Else
                    If Not moDataSet_AllVersions Is Nothing Then
                        If moDataSet_AllVersions.Tables.Count > 0 Then
                            For iCount As Integer = 0 To moDataSet_AllVersions.Tables(0).Columns.Count - 1 Step 1
                                If moDataSet_AllVersions.Tables(0).Columns(iCount).ColumnName = GetLangString(61) Then
                                    moDataSet_AllVersions.Tables(0).Columns.RemoveAt(iCount)
                                    Exit For
                                End If
                            Next
                            moDataSet = moDataSet_AllVersions
                        End If
                    End If
                End If
            End If
            If mbShowSearchMenu Then
                With mocSearch
                    .SourceForm = Me
                    .SourceGrid = grdLookup
                    .SearchTypeEntireString = mbSearchTypeEntireString
                End With
            End If

            Call MenuStatus()
            Call ApplySelectedDataSet()
            Call SetGetLangString()
            Call SetClearButtons_OnAllowMultiSelect()
            mocColorSetting.ApplyColorSetting_ForGrid(grdLookup)

            ' SetClearButtons_OnAllowMultiSelect has just shown or hidden mnuShowRangePanel, so
            ' the range grid is rebuilt only for a multi-select lookup with ShowRange on.
            If mnuShowRangePanel.Visible = True Then
                Call SetRangeGrid()
            End If
        Catch oExcept As Exception
            moException.HandleException(oExcept)
        End Try
    End Sub

    ''' <summary>
    ''' Select all, clear all and the range panel entry appear only in multi-select mode, and the
    ''' range entry also needs ShowRange.
    ''' </summary>
    Private Sub SetClearButtons_OnAllowMultiSelect()
        Try
            If Not mbAllowMultiSelect Then
                mnuSelectAll.Visible = False
                mnuClearAll.Visible = False
                mnuShowRangePanel.Visible = False
            Else
                mnuSelectAll.Visible = True
                mnuClearAll.Visible = True
                mnuShowRangePanel.Visible = mbShowRange
            End If
            ToolStripSeparatorSelectAll.Visible = mbAllowMultiSelect
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the first table of moDataSet to grdLookup. A DataSet that is missing or has no tables
    ''' unbinds the grid. In combo-box mode a missing DataSet also shows message 73, and no grid
    ''' setup follows.
    ''' </summary>
    Private Sub ApplySelectedDataSet()
        Dim oCol As New DataColumn
        Try
            If Not moDataSet Is Nothing Then
                With mocSearch
                    .SourceDataSet = moDataSet
                End With
                If moDataSet.Tables.Count > 0 Then
                    moDataTable = moDataSet.Tables(0)
                Else
                    moDataTable = Nothing
                    grdLookup.DataSource = Nothing
                End If
            Else
                moDataTable = Nothing
                grdLookup.DataSource = Nothing

                If mbShowComboBox Then
                    MsgBox(GetLangString(73))
                End If
            End If

            If Not moDataTable Is Nothing Then
                ' The tick column is a Boolean column, named by GetLangString(61), appended to the
                ' host's own table, so that table is changed in place. Its new cells start as
                ' DBNull, which the handlers treat as unticked.
                If Not moDataTable.Columns.Contains(GetLangString(61)) Then
                    With oCol
                        .ColumnName = GetLangString(61)
                        .DataType = System.Type.GetType("System.Boolean")
                    End With
                    moDataTable.Columns.Add(oCol)
                End If

                Text = msCaption
                With grdLookup
                    .DataSource = moDataTable
                    .MultiSelect = mbAllowMultiSelect
                End With

                Call SetGrid()
            End If
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' Configures grdLookup after binding. It moves the tick column to the front, makes data
    ''' columns read-only, hides and formats columns, optionally sorts, sizes columns and decides
    ''' whether the sort checkboxes show. It assumes moDataTable is bound and that its last column
    ''' is the tick column.
    ''' </summary>
    Private Sub SetGrid()
        Dim bSecondColVisible As Boolean = False
        Dim bFirstColVisible As Boolean = False

        Try
            ' The tick column was appended last, so its index is the column count minus one; a
            ' table with four data columns gives miSelect 4.
            miSelect = moDataTable.Columns.Count - 1

            With grdLookup
                If Not .DataSource Is Nothing Then
                    .ColumnHeadersHeight = 5
                    .Columns(miSelect).DisplayIndex = 0

                    ' The loop stops before the tick column, so only data columns become read-only
                    ' and only they can be picked as first and second visible column. Visibility
                    ' here is the state after binding; the hidden names are applied further down.
                    For iCounter As Integer = 0 To grdLookup.Columns.Count - 2 Step 1
                        .Columns(iCounter).ReadOnly = True
                        ' With custom sort the grid's own header sorting is turned off, so a
                        ' header click sorts only through SortAndAssign.
                        If mbAllowCustomSort Then .Columns(iCounter).SortMode = DataGridViewColumnSortMode.NotSortable
                        If .Columns(iCounter).Visible Then
                            If Not bFirstColVisible Then
                                miFirstVisibleCol = iCounter
                                bFirstColVisible = True
                            Else
                                If Not bSecondColVisible Then
                                    miSecondVisibleCol = iCounter
                                    bSecondColVisible = True
                                End If
                            End If

                        End If
                    Next

                    .Columns(miSelect).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
                    For iCounter As Integer = 0 To msHiddenColumnName.Length - 1 Step 1
                        If msHiddenColumnName(iCounter).Trim <> "" Then
                            .Columns(msHiddenColumnName(iCounter)).Visible = False
                        End If
                    Next

                    If Not msColumnFormatting Is Nothing Then
                        For iCounter As Integer = 0 To msColumnFormatting.Length - 1 Step 1
                            ' Formats beyond the table's column count are ignored instead of
                            ' indexing a grid column that does not exist.
                            If iCounter < moDataSet.Tables(0).Columns.Count Then
                                If Trim("" & msColumnFormatting(iCounter)) <> "" Then
                                    .Columns(iCounter).DefaultCellStyle.Format = msColumnFormatting(iCounter)
                                End If
                            End If
                        Next
                    End If

                    If Not mbShowLookupWithoutSorting Then
                        For iCounter As Integer = 0 To .Columns.Count - 1 Step 1
                            If .Columns(iCounter).Visible Then
                                mocSearch.SourceSortedColumn = .Columns(iCounter).Name
                                mocSearch.SourceSortedColumnIndex = iCounter

                                ' muSortMode is set to Descending because SortAndAssign flips it,
                                ' which gives an ascending first sort. mbSetGridWithoutSort stops
                                ' SortAndAssign from rebinding, so the rebind happens once below.
                                If mbAllowCustomSort Then
                                    muSortMode = CustomSortMode.Descending
                                    mbSetGridWithoutSort = True
                                    SortAndAssign(iCounter, moDataTable)
                                    mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, iCounter)
                                Else
                                    grdLookup.Sort(.Columns(iCounter), System.ComponentModel.ListSortDirection.Ascending)
                                    .Columns(iCounter).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                                    mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, grdLookup.SortedColumn.Index)
                                End If
                                Exit For
                            End If
                        Next
                        If mbAllowCustomSort Then
                            ' SortAndAssign replaced moDataTable with a sorted copy, so the grid
                            ' is pointed at that copy here.
                            grdLookup.DataSource = moDataTable
                            grdLookup.Refresh()
                            mbSetGridWithoutSort = False
                        End If
                    Else
                        ' Without an initial sort the search still needs a column, so the first
                        ' visible column becomes the search column.
                        For iCount As Integer = 0 To grdLookup.ColumnCount - 1 Step 1
                            If grdLookup.Columns(iCount).Visible Then
                                mocSearch.SourceSortedColumn = .Columns(iCount).Name
                                mocSearch.SourceSortedColumnIndex = iCount
                                Exit For
                            End If
                        Next
                    End If

                    Call SetColWidth()
                    .ColumnHeadersDefaultCellStyle.Font = _
                        New Font(.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)

                    ' Selecting row 0's tick cell gives the grid a current row. In multi-select,
                    ' cell (0,0) is deselected again further down.
                    If .Rows.Count > 0 Then
                        .Item(miSelect, 0).Selected = True
                    End If
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToResizeRows = False
                    .AllowUserToResizeColumns = True
                    .RowHeadersVisible = False

                    ' SetColWidth sizes this array as column count minus the number of hidden-name
                    ' slots plus one. With a tick column, one data column and no hidden names it
                    ' has length 2, and the sort checkboxes stay hidden. Otherwise they show only
                    ' for a multi-select lookup with ShowSortingOptions, starting on the code
                    ' column.
                    If miVisibleColumns.Length = 2 Then
                        chkSortByCode.Visible = False
                        chkSortByName.Visible = False
                    Else
                        If Not mbAllowMultiSelect Then
                            chkSortByCode.Visible = False
                            chkSortByName.Visible = False
                        Else
                            If mbShowSotringOptions Then
                                chkSortByCode.Visible = True
                                chkSortByName.Visible = True
                                chkSortByCode.Checked = True
                            End If
                        End If
                    End If
                    mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, 0)
                    If mbAllowMultiSelect Then
                        If .Rows.Count > 0 Then
                            .MultiSelect = mbAllowMultiSelect
                            .Item(0, 0).Selected = False
                        End If
                    End If
                End If
            End With
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the grid width, less twice the tick column's width, evenly over the visible data
    ''' columns and gives every data column that width. Example: a 560-pixel grid with a 50-pixel
    ''' tick column and four visible columns gives (560 - 100) / 4 = 115 each. It also records the
    ''' visible data columns in miVisibleColumns, so it must run before SetGetLangString.
    ''' </summary>
    Private Sub SetColWidth()
        Dim iCount As Integer
        Dim iTmpWidth As Integer
        Dim iWidth As Integer

        Try
            If grdLookup.ColumnCount > 0 Then
                iCount = 0
                iTmpWidth = 0
                iTmpWidth = grdLookup.Columns(miSelect).Width
                iWidth = grdLookup.Width
                iWidth = iWidth - (iTmpWidth * 2)
                ' The array gets ColumnCount - msHiddenColumnName.Length + 1 entries. With seven
                ' grid columns and two hidden names that is six slots, of which only the first
                ' iCount are filled below.
                ReDim miVisibleColumns(grdLookup.ColumnCount - (msHiddenColumnName.Length - 1) - 1)
                For I As Integer = 0 To grdLookup.Columns.Count - 2 Step 1
                    If grdLookup.Columns(I).Visible Then
                        miVisibleColumns(iCount) = I
                        iCount = iCount + 1
                    End If
                Next

                If iCount > 0 Then
                    ' The / operator gives a Double that is rounded back into the Integer, so 460
                    ' / 3 becomes 153.
                    iWidth = iWidth / iCount
                End If

                ' The width goes to every data column, hidden ones included. The tick column keeps
                ' the width from the ColumnHeader autosize mode that SetGrid gave it.
                For I As Integer = 0 To grdLookup.Columns.Count - 2 Step 1
                    grdLookup.Columns(I).Width = iWidth
                Next
            End If

            ' When the range menu entry is available, the range panel is placed a quarter of the
            ' grid width in from the left.
            If Me.mnuShowRangePanel.Visible Then
                Me.pnlShowRange.Top = Me.grdLookup.Top
                Me.pnlShowRange.Left = Me.grdLookup.Width / 4
                Me.pnlShowRange.Top = Me.grdLookup.Height / 3
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least two entries in miVisibleColumns. With fewer, the index error goes to the
    ''' handler and none of the captions below are set.
    ''' </summary>
    Private Sub SetGetLangString()
        Try
            miCode = miVisibleColumns(0)
            miName = miVisibleColumns(1)

            chkSortByCode.Text = GetLangString(50) & " " & grdLookup.Columns(miCode).Name & " " & _
                GetLangString(51)

            chkSortByName.Text = GetLangString(50) & " " & grdLookup.Columns(miName).Name & " " & _
                GetLangString(51)

            lblSearch.Text = GetLangString(52)
            lblSelectLookup.Text = GetLangString(82)
            chkShowMaximumVersion.Text = GetLangString(128)
            lblAddRange.Text = GetLangString(139)
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Every tooltip and menu text comes from GetLangString by number, so captions change with the
    ''' language strings and not in this code.
    ''' </summary>
    Private Sub SetToolTip()
        Dim oToolTip As New ToolTip

        Try
            With oToolTip
                .SetToolTip(btnNext, GetLangString(53))

                .SetToolTip(btnAccept, GetLangString(25))
                .SetToolTip(btnCancel, GetLangString(26))

                .SetToolTip(btnApplyRange, GetLangString(135))
                .SetToolTip(btnCloseRangePanel, GetLangString(86))

            End With

            ' Context Menu.
            mnuSelectAll.ToolTipText = GetLangString(54)
            mnuClearAll.ToolTipText = GetLangString(55)
            mnuAccept.ToolTipText = GetLangString(25)
            mnuCancel.ToolTipText = GetLangString(26)

            mnuShowRangePanel.Text = GetLangString(136)

            ' Toolbar.
            ToolStripBtnOpen.ToolTipText = GetLangString(57)
            ToolStripBtnArchive.ToolTipText = GetLangString(58)
            ToolStripBtnFilter.ToolTipText = GetLangString(59)
            ToolStripBtnClearFilter.ToolTipText = GetLangString(60)
            ToolStripBtnHelp.ToolTipText = GetLangString(29)
            tsbSaveList.ToolTipText = GetLangString(133)
            tsbOpenList.ToolTipText = GetLangString(132)

            oToolTip = Nothing
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Shows toolbar items and their separators according to the menu flags. In combo-box mode it
    ''' copies the host's LookupComboBox items only while cmbLookup is still empty, so later calls
    ''' from SetLookup do not duplicate them. The list buttons appear only for multi-select with
    ''' AllowUserList, and Save List starts disabled until a row is ticked.
    ''' </summary>
    Private Sub MenuStatus()
        Try
            cmbLookup.Visible = mbShowComboBox
            lblSelectLookup.Visible = mbShowComboBox
            btnNext.Enabled = False

            If mbShowComboBox Then
                If cmbLookup.Items.Count = 0 Then
                    ' LookupComboBox must be set whenever ShowComboBox is True, because its Items
                    ' are read here.
                    For iCount As Integer = 0 To moLookupComboBox.Items.Count - 1 Step 1
                        cmbLookup.Items.Add(moLookupComboBox.Items(iCount))
                    Next
                End If
            End If
            tsbSaveList.Visible = mbSaveMenu
            ToolStripBtnOpen.Visible = mbShowMaintenance
            ToolStripBtnArchive.Visible = mbArchiveMenu
            ToolStripBtnFilter.Visible = mbFilterMenu
            ToolStripBtnClearFilter.Visible = mbFilterMenu
            ToolStripBtnHelp.Visible = mbHelpMenu
            lblSearch.Visible = mbShowSearchMenu
            txtSearch.Visible = mbShowSearchMenu
            btnNext.Visible = mbShowSearchMenu

            If mbSaveMenu Or mbShowMaintenance Then
                ToolStripSeparatorSave.Visible = True
            Else
                ToolStripSeparatorSave.Visible = False
            End If

            If mbArchiveMenu Then
                ToolStripSeparatorArchive.Visible = True
            Else
                ToolStripSeparatorArchive.Visible = False
            End If

            If mbFilterMenu Then
                ToolStripSeparatorFilter.Visible = True
            Else
                ToolStripSeparatorFilter.Visible = False
            End If

            If mbHelpMenu Then
                ToolStripSeparatorHelp.Visible = True
            Else
                ToolStripSeparatorHelp.Visible = False
            End If

            If mbAllowMultiSelect Then
                tsbSaveList.Visible = mbAllowUserList
                tsbOpenList.Visible = mbAllowUserList
                tsbSaveList.Enabled = False
            Else
                tsbSaveList.Visible = False
                tsbOpenList.Visible = False
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Builds SelectedDataSet from the ticked rows. It accepts pending row changes, selects the
    ''' rows whose tick column is True, and copies every column except that last one into a new
    ''' table with the same names, types and MaxLength. With nothing ticked it shows message 74 and
    ''' leaves SelectedDataSet as it was.
    ''' </summary>
    Private Sub ReturnDataSet()
        Dim oDataTable As New DataTable
        Dim oCol As DataColumn
        Dim oRow As DataRow
        Dim sSelect As String
        Dim sColName As String
        Dim iIndex As Integer
        Dim aWork() As DataRow = Nothing

        Try
            moDataTable.AcceptChanges()
            iIndex = moDataTable.Columns.Count - 1
            sColName = moDataTable.Columns(iIndex).ColumnName
            ' The filter reads [tick column] = 'True'. The expression compares that literal with
            ' the Boolean column, so DBNull and False rows both stay out.
            sSelect = "[" & sColName & "] = '" & True & "'"
            aWork = moDataTable.Select(sSelect)

            If aWork.Length <> 0 Then
                ' The last item of each ItemArray is the tick column and is left out.
                For iCol As Integer = 0 To aWork(0).ItemArray.Length - 2
                    oCol = New DataColumn
                    oCol.AllowDBNull = True
                    oCol.DataType = System.Type.GetType(moDataTable.Columns(iCol).DataType.ToString)
                    oCol.ColumnName = moDataTable.Columns(iCol).ColumnName
                    oCol.MaxLength = moDataTable.Columns(iCol).MaxLength
                    oDataTable.Columns.Add(oCol)
                Next

                For iRow As Integer = 0 To aWork.Length - 1
                    oRow = oDataTable.NewRow
                    For iCol As Integer = 0 To aWork(iRow).ItemArray.Length - 2
                        oRow.Item(iCol) = aWork(iRow).Item(iCol)
                    Next

                    oDataTable.Rows.Add(oRow)
                Next

                ' The previous result table is discarded, so after this call SelectedDataSet holds
                ' exactly the new table.
                moSelectedDataSet.Tables.Clear()
                moSelectedDataSet.Tables.Add(oDataTable)
            Else
                MsgBox(GetLangString(74))
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    Private Function VerifyVersionColumnName() As Boolean
        Try

        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Function

    ''' <summary>
    ''' Reduces the all-versions table to one row per distinct key. Keys come from a distinct view
    ''' of the key column, and each key's rows are selected in turn; when there are several, the row
    ''' whose version equals MAX(version) among them is kept. Example: key A with versions 1 and 3
    ''' and key B with version 2 give two rows, A/3 and B/2. An error, such as a wrong column name,
    ''' goes to the handler and leaves an empty DataSet.
    ''' </summary>
    Private Sub GetMaxVersionData()
        Dim aKeyRows() As DataRow = Nothing
        Dim aMaxVersionRows() As DataRow = Nothing
        Dim sFilter As String = ""
        Dim oKeysTable As DataTable = Nothing
        Dim oRow As DataRow
        Dim oGen As New cGlobalGen
        Dim oMaxVersionsTable As DataTable = Nothing
        Dim oKeyRowsTable As DataTable = Nothing
        Dim oTemp_Row As DataRow = Nothing

        moDataSet_MaxVersions = New DataSet

        Try
            If Not moDataSet_AllVersions Is Nothing Then
                If moDataSet_AllVersions.Tables(0).Rows.Count > 0 Then
                    ' DefaultView.ToTable(True, column) returns one row per distinct key value.
                    oKeysTable = moDataSet_AllVersions.Tables(0).DefaultView.ToTable(True, msKeyColumnNameToHandleMaxVersion)
                End If
            End If

            If Not oKeysTable Is Nothing Then
                If oKeysTable.Rows.Count > 0 Then
                    oMaxVersionsTable = New DataTable
                    oMaxVersionsTable = moDataSet_AllVersions.Tables(0).Clone
                    oKeyRowsTable = oMaxVersionsTable.Clone

                    For iCount As Integer = 0 To oKeysTable.Rows.Count - 1 Step 1
                        aKeyRows = Nothing
                        aMaxVersionRows = Nothing
                        sFilter = "[" & msKeyColumnNameToHandleMaxVersion & "] = " & oGen.QuotedString(oKeysTable.Rows(iCount)(msKeyColumnNameToHandleMaxVersion), False)
                        aKeyRows = moDataSet_AllVersions.Tables(0).Select(sFilter)
                        If Not aKeyRows Is Nothing Then
                            If aKeyRows.Length > 1 Then
                                ' The scratch table is a schema clone refilled for each key, so
                                ' MAX() is evaluated over that key's rows alone.
                                oKeyRowsTable.Rows.Clear()
                                For Each oRow In aKeyRows
                                    oKeyRowsTable.ImportRow(oRow)
                                Next
                                aKeyRows = Nothing
                                sFilter = msVersionColumnName & "= MAX([" & msVersionColumnName & "])"
                                aMaxVersionRows = oKeyRowsTable.Select(sFilter)
                                If Not aMaxVersionRows Is Nothing Then
                                    If aMaxVersionRows.Length > 0 Then
                                        ' ImportRow copies the row into the result table. When
                                        ' several rows share the top version, only the first one
                                        ' returned is kept.
                                        oTemp_Row = oMaxVersionsTable.NewRow
                                        oTemp_Row = aMaxVersionRows(0)
                                        oMaxVersionsTable.ImportRow(oTemp_Row)
                                    End If
                                End If
                            ElseIf aKeyRows.Length = 1 Then
                                oTemp_Row = oMaxVersionsTable.NewRow
                                oTemp_Row = aKeyRows(0)
                                oMaxVersionsTable.ImportRow(oTemp_Row)
                            End If
                        End If
                    Next

                    moDataSet_MaxVersions = New DataSet
                    moDataSet_MaxVersions.Tables.Add(oMaxVersionsTable)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataTable.Select expression that matches sSearchString in sColumnName according to
    ''' the column's type name. Numeric or date input that does not parse gives Nothing, and a type
    ''' not listed, for example Decimal or Boolean, gives an empty string. Callers prefix the result
    ''' with "", so both cases end up empty and their Select is skipped.
    ''' </summary>
    Private Function GetFilterExpressionToSearchRange(ByVal sSearchString As String, ByVal sDataType As String, ByVal sColumnName As String, Optional ByVal bSearchEntireString As Boolean = False) As String
        Dim sFilterExpression As String = ""

        Try
            Select Case sDataType
                Case "Int16", "Int32", "Int64", "Single", "Double"
                    If IsNumeric(sSearchString) Then
                        sFilterExpression = "[" & sColumnName & "] = " & sSearchString & ""
                    Else
                        sFilterExpression = Nothing
                    End If

                Case "String"
                    If bSearchEntireString Then
                        ' Single quotes are doubled for the expression syntax, so O'Neil becomes
                        ' [Name] = 'O''Neil'. Without bSearchEntireString the value is a prefix:
                        ' ab gives [Name] Like 'ab%'.
                        sFilterExpression = "[" & sColumnName & "] = '" & Replace(sSearchString, "'", "''") & "'"
                    Else
                        sFilterExpression = "[" & sColumnName & "] Like '" & Replace(sSearchString, "'", "''") & "%'"
                    End If
                Case "DateTime"
                    If IsDate(sSearchString) Then
                        ' Dates are written between # in invariant month/day/year order.
                        ' DataColumn expressions read date literals in that form whatever the
                        ' user's culture.
                        sFilterExpression = "[" & sColumnName & "] = #" & CDate(sSearchString).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    Else
                        sFilterExpression = Nothing
                    End If

            End Select
        Catch oex As Exception
            moException.HandleException(oex)
        Finally
            GetFilterExpressionToSearchRange = sFilterExpression
        End Try
    End Function

    ''' <summary>
    ''' Rejects a range only when both ends are numeric and the start is larger, for example 10 to
    ''' 5. Text ranges and mixed input always pass.
    ''' </summary>
    Private Function CheckRangeIsValid(ByVal sFromRange As String, ByVal sToRange As String) As Boolean
        Dim bResult As Boolean = True

        Dim oGen As New cGlobalGen
        Dim iFromRange As Integer = 0
        Dim iToRange As Integer = 0

        Try
            If IsNumeric(sFromRange) AndAlso IsNumeric(sToRange) Then
                iFromRange = oGen.CLng1(sFromRange)
                iToRange = oGen.CLng1(sToRange)
                If iFromRange > iToRange Then
                    bResult = False
                End If
            End If
        Catch oex As Exception
            moException.HandleException(oex)
        Finally
            oGen = Nothing
            CheckRangeIsValid = bResult
        End Try
    End Function

    ''' <summary>
    ''' Ticks rows of moDataTable whose range column lies between the From and To values of each row
    ''' in grdShowRange, adding to existing ticks. Each range row first normalises its ends with
    ''' test Selects: ends that match nothing are cleared, a text From prefix becomes the first
    ''' matching value, and From 0 means no lower bound. It then walks moDataTable in row order,
    ''' ticking from the first row that meets From up to the row that ends at To.
    ''' </summary>
    Private Sub ApplyRangeToLookup()
        Dim iCounter As Integer = 0
        Dim iSubCounter As Integer
        Dim sFromRange As String = ""
        Dim sToRange As String
        Dim sReturn As String = ""
        Dim iFromRangeIndex As Integer = 0
        Dim iToRangeIndex As Integer = 0
        Dim sFormatRange As String = ""
        Dim aWork As DataRow() = Nothing
        Dim sFilter As String = ""
        Dim oGen As New cGlobalGen
        Dim iIndex As Integer = 0
        Dim bFoundSingle As Boolean = False
        Dim bFoundFromRange As Boolean = False
        Dim iRangeColIndex As Integer = 0
        Dim bFoundSearch As Boolean = False
        Dim bFoundToRange As Boolean = False
        Dim bApplyColorSetting As Boolean = False

        Try
            ' grdShowRange lets users add rows, so its blank new row is among these. It yields two
            ' empty strings, which tick nothing.
            If grdShowRange.Rows.Count > 0 Then
                iRangeColIndex = miRangeColumnIndex

                For iCounter = 0 To grdShowRange.Rows.Count - 1
                    ' EditedFormattedValue picks up a value that is still being typed in the range
                    ' grid.
                    sFromRange = Trim("" & grdShowRange.Rows(iCounter).Cells(miConst_RangeFrom).EditedFormattedValue)
                    sToRange = Trim("" & grdShowRange.Rows(iCounter).Cells(miConst_RangeTo).EditedFormattedValue)

                    If sFromRange <> "" AndAlso sToRange <> "" Then
                        ' An invalid numeric range stops processing at that range row; range rows
                        ' above it have already ticked their rows.
                        If Not CheckRangeIsValid(sFromRange, sToRange) Then
                            MessageBox.Show(GetLangString(143) & ": " & sFromRange & "-" & sToRange, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit For
                        End If
                    End If

                    bFoundSingle = False
                    bFoundSearch = False
                    bFoundFromRange = False
                    bFoundToRange = False
                    aWork = Nothing

                    ' From equal to To names a single value. If no row matches it, both ends are
                    ' cleared and this range row ticks nothing.
                    If String.Compare(sFromRange, sToRange, True) = 0 AndAlso sFromRange <> "" Then
                        If IsNumeric(Trim(sFromRange)) Then
                            sFilter = "[" & moDataTable.Columns(iRangeColIndex).ColumnName & "] >= " & oGen.QuotedString(sFromRange, False) & ""
                            bFoundFromRange = True
                        Else
                            sFilter = "" & GetFilterExpressionToSearchRange(sFromRange, moDataTable.Columns(iRangeColIndex).DataType.Name, moDataTable.Columns(iRangeColIndex).ColumnName, True)
                        End If

                        If sFilter <> "" Then
                            aWork = moDataTable.Select(sFilter)
                            If Not aWork Is Nothing Then
                                If aWork.Length > 0 Then
                                Else
                                    sFromRange = ""
                                    sToRange = ""
                                End If
                            Else
                                sFromRange = ""
                                sToRange = ""
                            End If
                        End If
                    End If

                    If sFromRange <> "" Then
                        ' A From of 0 is treated as no lower bound, so the range starts at the top
                        ' of the table.
                        If sFromRange = "0" Then
                            sFromRange = ""
                        Else
                            If IsNumeric(Trim(sFromRange)) Then
                                sFilter = "[" & moDataTable.Columns(iRangeColIndex).ColumnName & "] >= " & oGen.QuotedString(sFromRange, False) & ""
                                bFoundFromRange = True
                            Else
                                sFilter = "" & GetFilterExpressionToSearchRange(sFromRange, moDataTable.Columns(iRangeColIndex).DataType.Name, moDataTable.Columns(iRangeColIndex).ColumnName, True)
                            End If

                            If sFilter <> "" Then
                                aWork = moDataTable.Select(sFilter)
                                If Not aWork Is Nothing Then
                                    If aWork.Length > 0 Then
                                    Else
                                        ' When a To is given, a From that matches no row cancels
                                        ' the whole range. A From given alone is kept and handled
                                        ' below.
                                        If sToRange <> "" Then
                                            sFromRange = ""
                                            sToRange = ""
                                        End If
                                    End If
                                Else
                                    If sToRange <> "" Then
                                        sFromRange = ""
                                        sToRange = ""
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If sFromRange <> "" Then
                        If sFromRange = "0" Then
                            sFromRange = ""
                        End If

                        If IsNumeric(Trim(sFromRange)) Then
                            sFilter = "[" & moDataTable.Columns(iRangeColIndex).ColumnName & "] >= " & oGen.QuotedString(sFromRange, False) & ""
                            bFoundFromRange = True
                        Else
                            ' A text From is matched as a prefix here and replaced by the first
                            ' matching row's actual value, so the exact, case-insensitive
                            ' comparison in the row walk can find it. Example: From AB with a row
                            ' ABC becomes ABC.
                            sFilter = "" & GetFilterExpressionToSearchRange(sFromRange, moDataTable.Columns(iRangeColIndex).DataType.Name, moDataTable.Columns(iRangeColIndex).ColumnName, False)
                        End If

                        If sFilter <> "" Then
                            aWork = moDataTable.Select(sFilter)
                            If Not aWork Is Nothing Then
                                If aWork.Length > 0 Then
                                    If Not bFoundFromRange Then
                                        sFromRange = "" & aWork(0)(iRangeColIndex)
                                    End If
                                Else
                                    sFromRange = ""
                                End If
                            Else
                                sFromRange = ""
                            End If
                        End If
                    End If

                    If sToRange <> "" Then
                        ' A numeric To gives a <= filter, and a text To must match exactly.
                        ' bFoundSearch records whether any row passed, which decides below between
                        ' stopping at the exact To value and stopping at the first row that shares
                        ' To's first letter.
                        If IsNumeric(Trim(sToRange)) Then
                            sFilter = "[" & moDataTable.Columns(iRangeColIndex).ColumnName & "] <= " & oGen.QuotedString(sToRange, False) & ""
                            bFoundToRange = True
                        Else
                            sFilter = "" & GetFilterExpressionToSearchRange(sToRange, moDataTable.Columns(iRangeColIndex).DataType.Name, moDataTable.Columns(iRangeColIndex).ColumnName, True)
                        End If

                        If sFilter <> "" Then
                            aWork = moDataTable.Select(sFilter)
                            If Not aWork Is Nothing Then
                                If aWork.Length > 0 Then
                                    bFoundSearch = True
                                Else
                                    bFoundSearch = False
                                End If
                            Else
                                bFoundSearch = False
                            End If
                        End If
                    End If

                    ' The walk follows moDataTable's row order. That order reflects the last
                    ' SortAndAssign but not a sort done by the grid's own headers, so a range
                    ' covers consecutive rows of the table and not every value between its ends.
                    For iSubCounter = 0 To moDataTable.Rows.Count - 1
                        If sFromRange <> "" Or sToRange <> "" Then
                            If Not bFoundSingle Then
                                ' Until the start row is found (bFoundSingle), a row starts the
                                ' range if its text equals From. For a numeric From, a row also
                                ' starts it if its number is at least From and, when To is
                                ' numeric, at most To. Example with codes 1 to 10 and range 3 to
                                ' 5: row 3 starts the range, 4 is ticked by the numeric To test,
                                ' and 5 equals To and ends the walk.
                                If sFromRange <> "" Then
                                    If String.Compare("" & moDataTable.Rows(iSubCounter)(iRangeColIndex), sFromRange, True) = 0 Then
                                        bFoundSingle = True
                                        moDataTable.Rows(iSubCounter)(miSelect) = True
                                        bApplyColorSetting = True

                                        If String.Compare(sFromRange, sToRange, True) = 0 Then
                                            Exit For
                                        End If
                                    ElseIf bFoundFromRange Then
                                        If oGen.CLng1("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) >= oGen.CLng1(sFromRange) Then
                                            If sToRange = "" OrElse (bFoundToRange AndAlso oGen.CLng1("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) <= oGen.CLng1(sToRange)) Then
                                                bFoundSingle = True
                                                moDataTable.Rows(iSubCounter)(miSelect) = True
                                                bApplyColorSetting = True

                                                If String.Compare(sFromRange, sToRange, True) = 0 Then
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' With no From, ticking begins at the first row of the table
                                    ' and runs up to To.
                                    If sFromRange = "" AndAlso sToRange <> "" Then
                                        If bFoundSearch Then
                                            If String.Compare(Trim("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)), sToRange, True) = 0 Then
                                                moDataTable.Rows(iSubCounter)(miSelect) = True
                                                bApplyColorSetting = True
                                                Exit For
                                            ElseIf bFoundToRange Then
                                                If oGen.CLng1("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) <= oGen.CLng1(sToRange) Then
                                                    If IsNumeric("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) Then
                                                        moDataTable.Rows(iSubCounter)(miSelect) = True
                                                        bApplyColorSetting = True
                                                    End If
                                                End If
                                            Else
                                                moDataTable.Rows(iSubCounter)(miSelect) = True
                                                bApplyColorSetting = True
                                            End If
                                        Else
                                            ' When To matched no row, the walk stops at the first
                                            ' row whose value starts with the same letter as To,
                                            ' ignoring case. To Cx stops at the first row starting
                                            ' with C, and every row before it is ticked.
                                            If Microsoft.VisualBasic.Left(moDataTable.Rows(iSubCounter)(iRangeColIndex).ToString, 1).ToUpper = sToRange.Substring(0, 1).ToUpper Then
                                                Exit For
                                            Else
                                                moDataTable.Rows(iSubCounter)(miSelect) = True
                                                bApplyColorSetting = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' After the start row, every following row is ticked until the To
                                ' rules stop the walk. With no To, the range runs to the end of
                                ' the table.
                                If sToRange <> "" Then
                                    If bFoundSearch Then
                                        If String.Compare(Trim("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)), sToRange, True) = 0 Then
                                            moDataTable.Rows(iSubCounter)(miSelect) = True
                                            bApplyColorSetting = True
                                            Exit For
                                        ElseIf bFoundToRange Then
                                            If oGen.CLng1("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) <= oGen.CLng1(sToRange) Then
                                                If IsNumeric("" & moDataTable.Rows(iSubCounter)(iRangeColIndex)) Then
                                                    moDataTable.Rows(iSubCounter)(miSelect) = True
                                                    bApplyColorSetting = True
                                                End If
                                            End If
                                        Else
                                            moDataTable.Rows(iSubCounter)(miSelect) = True
                                            bApplyColorSetting = True
                                        End If
                                    Else
                                        If Microsoft.VisualBasic.Left(moDataTable.Rows(iSubCounter)(iRangeColIndex).ToString, 1).ToUpper = sToRange.Substring(0, 1).ToUpper Then
                                            Exit For
                                        Else
                                            moDataTable.Rows(iSubCounter)(miSelect) = True
                                            bApplyColorSetting = True
                                        End If
                                    End If
                                Else
                                    moDataTable.Rows(iSubCounter)(miSelect) = True
                                    bApplyColorSetting = True
                                End If
                            End If
                        End If
                    Next
                Next
                grdShowRange.Refresh()

                ' The accept control for the active button position is enabled here once any range
                ' row has ticked something.
                If bApplyColorSetting Then
                    If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                        mnuAccept.Enabled = True
                    ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                        btnAccept.Enabled = True
                    End If
                End If
            End If
            grdLookup.Refresh()

        Catch oex As Exception
            moException.HandleException(oex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds grdShowRange as two editable columns, From and To, whose rows the user can add and
    ''' delete. Any earlier columns and their values are dropped.
    ''' </summary>
    Private Sub SetRangeGrid()
        Dim iCount As Integer = 0
        Dim aFoundRow() As DataRow
        Dim sColToSearch As String
        Dim sCurrentSearchValue As String = ""
        Dim sTmpValue As String = ""
        Dim iCounter As Integer = 0
        Dim iSubCounter As Integer = 0
        Dim iFoundRow As Integer = 0
        Dim sTmpSearchText As String = ""
        Dim sFormatTmpSearchText As String = ""
        Dim sFilterString As String = ""
        Dim aWork() As DataRow = Nothing
        Dim sCode As String = ""

        Try
            With grdShowRange
                If .ColumnCount > 0 Then
                    .Columns.Clear()
                End If
                .ColumnCount = 2
                .Columns(miConst_RangeFrom).Width = 105
                .Columns(miConst_RangeTo).Width = 105
                .Columns(miConst_RangeFrom).HeaderText = GetLangString(137)
                .Columns(miConst_RangeTo).HeaderText = GetLangString(138)

                .ColumnHeadersDefaultCellStyle.Font = New Font(.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .AllowUserToAddRows = True
                .AllowUserToDeleteRows = True
                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True
                .RowHeadersVisible = True

                mocColorSetting.ApplyColorSetting_ForGrid(grdShowRange)
            End With
        Catch oex As Exception
            moException.HandleException(oex)
        End Try
    End Sub

    ''' <summary>
    ''' Drops references to the data, the search helper and the icon form. SelectedDataSet is kept,
    ''' so the host can read the result after the form closes.
    ''' </summary>
    Private Sub frmLookup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            moDataTable = Nothing
            moDataSet = Nothing
            moException = Nothing
            mocSearch = Nothing
            moFormIcon = Nothing
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is switched on in frmLookup_Load, so this sees keys before the focused control.
    ''' While the grid has focus, it moves the current cell to data column 1 and sets the Tab and
    ''' first-row flags. It records Ctrl+A and Shift for grdLookup_SelectionChanged, and Space calls
    ''' that handler directly so the current rows' ticks are updated.
    ''' </summary>
    Private Sub frmLookup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If grdLookup.SelectedCells.Count > 0 Or grdLookup.Focused Then

            If grdLookup.Focused Then
                If grdLookup.SelectedCells.Count > 0 Then
                    If grdLookup.CurrentRow.Cells(1).Visible Then
                        grdLookup.CurrentCell = grdLookup.CurrentRow.Cells(1)
                    End If
                    grdLookup.Focus()
                End If
                mbTabKeyPressed = True
                mbDeselectFirstRow = True
            End If

            If (e.KeyCode And Keys.KeyCode) = Keys.A AndAlso e.Modifiers = Keys.Control Then
                mbCtrlKeyPressed = True
            ElseIf e.KeyCode = Keys.ShiftKey Then
                mbShiftKeyPressed = True
            ElseIf e.KeyCode = Keys.Space Then
                grdLookup_SelectionChanged(sender, e)
            ElseIf e.KeyCode = Keys.Tab Then
                mbTabKeyPressed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the form unless ToolStripBtnOpen or a list dialog has just set mbDialogOpened.
    ''' The flag is cleared on every key-up, so only one Escape is ignored.
    ''' </summary>
    Private Sub frmLookup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape AndAlso Not mbDialogOpened Then
            Me.Close()
        End If
        mbDialogOpened = False
    End Sub

    ''' <summary>
    ''' Applies ButtonsPosition to the accept and cancel controls. Any value other than OnTop or
    ''' OnBottom is stored back as OnTop, so later checks see a known position.
    ''' </summary>
    Private Sub SetButtonPosition()
        Select Case muButtonsPosition
            Case mGlobal.SetButtonsPosition.OnTop
                mnuAccept.Visible = True
                mnuCancel.Visible = True
                btnAccept.Visible = False
                btnCancel.Visible = False
            Case mGlobal.SetButtonsPosition.OnBottom
                btnAccept.Visible = True
                btnCancel.Visible = True
                mnuAccept.Visible = False
                mnuCancel.Visible = False
            Case Else
                muButtonsPosition = mGlobal.SetButtonsPosition.OnTop
                mnuAccept.Visible = True
                mnuCancel.Visible = True
                btnAccept.Visible = False
                btnCancel.Visible = False
        End Select
    End Sub
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Reads the host's properties (DataSet, caption, menu flags, ButtonsPosition, FormIcon and so
    ''' on), so they must all be set before the form is shown.
    ''' </summary>
    Private Sub frmLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moException.ShowMessage = True

        Try
            mbFormLoading = True
            SetButtonPosition()
            txtSearch.Select()
            moException.ShowMessage = True

            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen

            ' FormIcon must not be Nothing. Reading its Icon would throw, and the handler would
            ' skip the rest of this setup.
            If FormIcon.Icon Is Nothing = False Then
                Me.Icon = FormIcon.Icon
            End If
            SetToolTip()
            MinimumSize = New Size(584, 517)
            KeyPreview = True
            Text = msCaption
            chkSortByCode.Visible = False
            chkSortByName.Visible = False
            mnuClearAll.Visible = False
            mnuSelectAll.Visible = False

            Call MenuStatus()
            mocColorSetting.SetColorsForVbApplication = mbShowLookupFromVBApplication

            ' Without a combo box the lookup is built at once. With one, the grid stays empty
            ' until a lookup is chosen, unless ComboBox_SetDefaultLookup names a valid index.
            If Not mbShowComboBox Then
                Call SetLookup()
                SetMaxLengthSearch()
            Else
                tsbSaveList.Visible = False
                ToolStripBtnOpen.Visible = mbShowMaintenance
                ToolStripBtnArchive.Visible = False
                ToolStripBtnFilter.Visible = False
                ToolStripBtnClearFilter.Visible = False
                ToolStripBtnHelp.Visible = False
                If mbComboBox_SetDefaultLookup Then
                    ' An out-of-range default index is ignored. Assigning SelectedIndex also fires
                    ' cmbLookup_SelectedIndexChanged, which raises IndexChanged and runs
                    ' SetLookup, so a handler can see IndexChanged twice for the default lookup.
                    If miComboBox_SetDefaultLookupIndex < 0 Or miComboBox_SetDefaultLookupIndex >= cmbLookup.Items.Count Then
                    Else
                        cmbLookup.SelectedIndex = miComboBox_SetDefaultLookupIndex
                        RaiseEvent IndexChanged(cmbLookup.SelectedIndex, cmbLookup.SelectedItem.ToString)
                        Call SetLookup()
                        Call SetMaxLengthSearch()
                    End If
                End If
            End If

            If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                mnuAccept.Enabled = False
            ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                btnAccept.Enabled = False
            End If

            ' mnuAccept is disabled whatever the button position, so nothing can be accepted until
            ' a row is ticked.
            mnuAccept.Enabled = False
            ' The all-versions source is taken from the current DataSet after the first build.
            ' From here on, the max-version checkbox switches between this set and
            ' GetMaxVersionData's result.
            moDataSet_AllVersions = moDataSet
            chkShowMaximumVersion.Visible = mbShowMaximumVersion

            If chkShowMaximumVersion.Visible Then
                ' When neither sort checkbox is shown, the version checkbox moves into their row
                ' and the grid grows by its height, with the accept and cancel buttons lined up
                ' with it.
                If (chkSortByCode.Visible OrElse chkSortByName.Visible) = False Then
                    grdLookup.Height = grdLookup.Height + chkShowMaximumVersion.Height
                    chkShowMaximumVersion.Top = chkSortByName.Top
                    btnAccept.Top = chkShowMaximumVersion.Top
                    btnCancel.Top = btnAccept.Top
                End If
            End If

            pnlShowRange.Visible = False

            ' Set Font form Language FTB file
            Dim oGen As New cGlobalGen
            With oGen
                .SetFontForAllControls(Me, cLangInitialize.FontName, cLangInitialize.FontCharSet, cLangInitialize.FontSize)
            End With
            oGen = Nothing

            mbFormLoading = False


        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a click on a grid cell. A click on a data column makes it the search column and the
    ''' max-length column. A click on the tick column selects the row and enables accepting. Unless
    ''' grdLookup_SelectionChanged already updated ticks for this click, it toggles the tick of each
    ''' selected row, unticks every other row in single-select, and then enables accept and
    ''' save-list only if some tick remains.
    ''' </summary>
    Private Sub grdLookup_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLookup.CellClick
        Dim bIsSelectionChanged As Boolean = False
        Dim bFound As Boolean = False

        Try
            If e.RowIndex > -1 Then
                mbRowSelectedToReturn = False
                If e.ColumnIndex <> miSelect Then
                    mocSearch.SourceSortedColumn = grdLookup.Columns(e.ColumnIndex).HeaderText
                    mocSearch.SourceSortedColumnIndex = e.ColumnIndex
                    miColIdxToSetMaxLength = e.ColumnIndex
                Else
                    mbRowSelectedToReturn = True

                    If grdLookup.CurrentRow.Cells(0).Visible Then
                        grdLookup.CurrentCell = grdLookup.CurrentRow.Cells(0)
                    End If

                    grdLookup.CurrentRow.Selected = True
                    mnuAccept.Enabled = True

                    If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                        mnuAccept.Enabled = True
                    ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                        btnAccept.Enabled = True
                    End If

                    tsbSaveList.Enabled = True
                    mbRowSelectedToReturn = False
                End If

                ' In either selection mode the toggle runs only when mbSelectionChanged is False.
                If Not mbAllowMultiSelect And Not mbSelectionChanged Then
                    bIsSelectionChanged = True
                ElseIf mbAllowMultiSelect And Not mbSelectionChanged Then
                    bIsSelectionChanged = True
                End If

                If bIsSelectionChanged Then
                    Dim iSelection As Integer

                    For I As Integer = 0 To grdLookup.SelectedRows.Count - 1 Step 1
                        iSelection = grdLookup.SelectedRows(I).Index
                        ' The tick is read as text, so DBNull gives "" and counts like False. Both
                        ' become True, and True becomes False.
                        If "" & grdLookup.Rows(iSelection).Cells(miSelect).Value = "" Then
                            grdLookup.Rows(iSelection).Cells(miSelect).Value = True
                        ElseIf "" & grdLookup.Rows(iSelection).Cells(miSelect).Value = False Then
                            grdLookup.Rows(iSelection).Cells(miSelect).Value = True
                        Else
                            grdLookup.Rows(iSelection).Cells(miSelect).Value = False
                        End If
                    Next

                    If Not mbAllowMultiSelect Then
                        For I As Integer = 0 To grdLookup.Rows.Count - 1 Step 1
                            iSelection = grdLookup.Rows(I).Index
                            If e.RowIndex <> iSelection Then
                                grdLookup.Rows(iSelection).Cells(miSelect).Value = False
                            End If
                        Next
                    End If
                    bFound = False

                    For I As Integer = 0 To grdLookup.Rows.Count - 1 Step 1
                        ' EditedFormattedValue includes a checkbox change that has not yet been
                        ' committed to the cell value. Under Mono an unticked cell gives DBNull, which
                        ' only Equals compares with True.
                        If grdLookup(miSelect, I).EditedFormattedValue.Equals(True) Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    mnuAccept.Enabled = bFound

                    If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                        mnuAccept.Enabled = bFound
                    ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                        btnAccept.Enabled = bFound
                    End If

                    tsbSaveList.Enabled = bFound
                End If
            Else
                ' A header click (row -1) sets mbSortedColumn, so the next
                ' grdLookup_SelectionChanged clears the selection instead of ticking.
                If e.RowIndex = -1 Then
                    mbSortedColumn = True
                    If e.ColumnIndex <> miSelect Then
                        mocSearch.SourceSortedColumn = grdLookup.Columns(e.ColumnIndex).HeaderText
                        mocSearch.SourceSortedColumnIndex = e.ColumnIndex
                        miColIdxToSetMaxLength = e.ColumnIndex
                    End If
                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        Finally
            ' Cleared on every exit, so the next click is judged on its own.
            mbSelectionChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Handles a click on the checkbox itself. In single-select with the grid focused, it commits
    ''' the clicked box and unticks every other row, so at most one row stays ticked. In both modes
    ''' it then enables accept and save-list according to whether any box, including an uncommitted
    ''' one, is ticked.
    ''' </summary>
    Private Sub grdLookup_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLookup.CellContentClick
        Dim bFound As Boolean
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer

        Try
            If e.RowIndex > -1 Then
                mbRowSelectedToReturn = False
                If grdLookup.Focused Then
                    If Not mbAllowMultiSelect Then
                        If e.ColumnIndex = miSelect Then
                            For I = 0 To grdLookup.RowCount - 1 Step 1
                                If I = e.RowIndex Then
                                    ' CommitEdit writes the clicked checkbox into its cell before
                                    ' the following rows are cleared.
                                    grdLookup.CommitEdit(DataGridViewDataErrorContexts.Commit)
                                    For J = (e.RowIndex + 1) To grdLookup.RowCount - 1
                                        If Not grdLookup(miSelect, J).Value Is DBNull.Value Then
                                            If grdLookup(miSelect, J).Value = True Then
                                                grdLookup(miSelect, J).Value = CheckState.Unchecked
                                            End If
                                        End If
                                    Next
                                End If
                                If e.RowIndex <> I Then
                                    If Not grdLookup(miSelect, I).Value Is DBNull.Value Then
                                        If grdLookup(miSelect, I).Value = True Then
                                            grdLookup(miSelect, I).Value = CheckState.Unchecked
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                bFound = False

                For K = 0 To grdLookup.Rows.Count - 1 Step 1
                    If grdLookup(miSelect, K).EditedFormattedValue.Equals(True) Then
                        bFound = True
                        Exit For
                    End If

                Next

                If bFound Then
                    mnuAccept.Enabled = True

                    If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                        mnuAccept.Enabled = True
                    ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                        btnAccept.Enabled = True
                    End If

                    tsbSaveList.Enabled = True
                Else
                    mnuAccept.Enabled = False
                    If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                        mnuAccept.Enabled = False
                    ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                        btnAccept.Enabled = False
                    End If

                    tsbSaveList.Enabled = False
                End If

            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' In single-select every tick is cleared before mocSearch.GetNextRow is called. The Next
    ''' button is disabled once SearchNext turns False.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            If Not mbAllowMultiSelect Then
                For iCounter As Integer = 0 To grdLookup.Rows.Count - 1 Step 1
                    If grdLookup(miSelect, iCounter).EditedFormattedValue.Equals(True) Then
                        grdLookup(miSelect, iCounter).Value = False
                    End If
                Next
            End If

            Call mocSearch.GetNextRow()
            If Not mocSearch.SearchNext Then
                btnNext.Enabled = False
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Limits txtSearch to the longest text in the current search column. Example: values 12, 12345
    ''' and 7 give MaxLength 5. It skips the tick column and hidden columns. miColIdxToSetMaxLength
    ''' starts at 0 and changes when a data column is clicked.
    ''' </summary>
    Private Sub SetMaxLengthSearch()
        Dim iMaxLen As Integer

        Try
            If miColIdxToSetMaxLength <> miSelect Then
                miTxtSearchMaxLen = 0
                iMaxLen = 0
                If grdLookup.Columns(miColIdxToSetMaxLength).Visible Then
                    For iCounter As Integer = 0 To grdLookup.RowCount - 1 Step 1
                        If iCounter = 0 Then
                            miTxtSearchMaxLen = Len(Convert.ToString(grdLookup(miColIdxToSetMaxLength, iCounter).Value))
                        Else
                            iMaxLen = Len(Convert.ToString(grdLookup(miColIdxToSetMaxLength, iCounter).Value))
                            If iMaxLen > miTxtSearchMaxLen Then
                                miTxtSearchMaxLen = iMaxLen
                            End If
                        End If
                    Next
                    txtSearch.MaxLength = miTxtSearchMaxLen

                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Every keystroke restarts the search from the first row with the whole text.
    ''' mbRowSelectedToReturn is held True, so selection changes during the search do not tick rows
    ''' in grdLookup_SelectionChanged. Next stays enabled until SearchNext reports False.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        Dim sSearchText As String
        Try
            mbRowSelectedToReturn = True
            If Not btnNext.Enabled Then
                btnNext.Enabled = True
            End If

            sSearchText = "" & txtSearch.Text

            mocSearch.GetFirstRow(sSearchText)
            grdLookup.CommitEdit(DataGridViewDataErrorContexts.Commit)

            If Not mocSearch.SearchNext Then
                btnNext.Enabled = False
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        Finally
            mbRowSelectedToReturn = False
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a tick box forces it on. In single-select the form then accepts at once
    ''' through SelectItemFrmLookup; in multi-select it only reruns the content-click logic to
    ''' refresh the accept state.
    ''' </summary>
    Private Sub grdLookup_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLookup.CellContentDoubleClick
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            If e.ColumnIndex = miSelect Then
                If grdLookup.CurrentCell.FormattedValue = False Then
                    grdLookup.CurrentCell.Value = True
                End If
                If Not mbAllowMultiSelect Then
                    If grdLookup.CurrentCell.FormattedValue = False Then
                        grdLookup_CellContentClick(sender, e)
                    End If
                    SelectItemFrmLookup()
                Else
                    grdLookup_CellContentClick(sender, e)
                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' With custom sort, every header click re-sorts through SortAndAssign, alternating direction
    ''' and clearing all ticks, and then spreads the column widths again. With the grid's own
    ''' sorting, the colours are reapplied for the column it sorted. In both cases the search length
    ''' limit is recomputed from miColIdxToSetMaxLength.
    ''' </summary>
    Private Sub grdLookup_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdLookup.ColumnHeaderMouseClick
        Try
            If e.ColumnIndex <> miSelect Then
                If mbAllowCustomSort Then
                    SortAndAssign(e.ColumnIndex, moDataTable)
                    Call SetColWidth()
                    mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, e.ColumnIndex)
                Else
                    mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, grdLookup.SortedColumn.Index)
                End If
                SetMaxLengthSearch()
                txtSearch.MaxLength = miTxtSearchMaxLen

                If mbShowSortedColumnLabel = True Then
                    lblSearchOn.Visible = True
                    lblSearchOn.Text = GetLangString(129) & " " & grdLookup.Columns(e.ColumnIndex).Name
                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Only reapplies colours and the search length; the sort itself happens in the single-click
    ''' handler.
    ''' </summary>
    Private Sub grdLookup_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdLookup.ColumnHeaderMouseDoubleClick
        Try
            If e.ColumnIndex <> miSelect Then
                If mbAllowCustomSort Then
                    Call mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, e.ColumnIndex)
                Else
                    Call mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, grdLookup.SortedColumn.Index)
                End If
                Call SetMaxLengthSearch()
                txtSearch.MaxLength = miTxtSearchMaxLen
            End If

        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' With custom sort the grid does no sorting of its own, so nothing is recoloured here.
    ''' </summary>
    Private Sub grdLookup_ColumnSortModeChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdLookup.ColumnSortModeChanged
        Try
            If mbAllowCustomSort Then

            Else
                Call mocColorSetting.ApplyColorSettings_AfterSortingColumn(grdLookup, grdLookup.SortedColumn.Index)
            End If

        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the form outside the range panel hides the panel without applying it.
    ''' </summary>
    Private Sub frmLookup_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If Me.pnlShowRange.Visible Then
            Me.pnlShowRange.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Column widths depend on the grid width, so they are spread again on every resize.
    ''' </summary>
    Private Sub frmLookup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            Call SetColWidth()
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' The two sort checkboxes act like option buttons: ticking one unticks the other. Both may
    ''' still be unticked, and SelectItemFrmLookup then sorts by column 0.
    ''' </summary>
    Private Sub chkSortByCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSortByCode.CheckedChanged
        Try
            If chkSortByCode.Checked Then
                If chkSortByName.Checked Then
                    chkSortByName.Checked = False
                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    Private Sub chkSortByName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSortByName.CheckedChanged
        Try
            If chkSortByName.Checked Then
                If chkSortByCode.Checked Then
                    chkSortByCode.Checked = False
                End If
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    Private Sub ToolStripBtnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnFilter.Click
    End Sub

    ''' <summary>
    ''' The IndexChanged handler must put the chosen lookup into DataSet, because SetLookup rebuilds
    ''' from it as soon as the event returns.
    ''' </summary>
    Private Sub cmbLookup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLookup.SelectedIndexChanged
        Try
            If mbShowComboBox Then
                RaiseEvent IndexChanged(cmbLookup.SelectedIndex, cmbLookup.SelectedItem.ToString)
                Call SetLookup()
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' An empty handler keeps the grid from showing its default data-error dialog, so bad cell
    ''' values pass without a message.
    ''' </summary>
    Private Sub grdLookup_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdLookup.DataError
        Try

        Catch oException As Exception

        End Try
    End Sub

    Private Sub grdLookup_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdLookup.MouseClick
        If Me.pnlShowRange.Visible Then
            Me.pnlShowRange.Visible = False
        End If
    End Sub

    Private Sub grdLookup_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdLookup.RowValidating
        Try

        Catch oex As Exception
            moException.HandleException(oex)
        End Try
    End Sub

    ''' <summary>
    ''' Main place where moving the selection changes ticks. After a header click it only clears the
    ''' selection, and it leaves ticks alone during searches, loading and accepting. In
    ''' single-select with focus it unticks every row and then ticks the selected one. In
    ''' multi-select a plain move toggles only the first selected row, while Shift or Ctrl+A ticks
    ''' every selected row. It sets mbSelectionChanged so the following CellClick does not toggle
    ''' again.
    ''' </summary>
    Private Sub grdLookup_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdLookup.SelectionChanged
        Dim bIsSelectionChanged As Boolean = False
        Dim bFound As Boolean = False
        Dim iRowIndex As Integer

        Try
            If mbSortedColumn Then
                For Each oCell As DataGridViewCell In grdLookup.SelectedCells
                    oCell.Selected = False
                Next
            End If

            If Not grdLookup.SelectedRows Is Nothing Then
                If grdLookup.SelectedRows.Count > 0 Then
                    ' When Next is disabled and there is search text, the search is rerun from the
                    ' first row; mbGettingFirstRow marks that rerun so it does not tick row 0.
                    If Not btnNext.Enabled Then
                        If "" & txtSearch.Text.Trim <> "" Then
                            btnNext.Enabled = True
                            mbGettingFirstRow = True
                            mocSearch.GetFirstRow("" & txtSearch.Text)
                            mbGettingFirstRow = False
                        End If
                    End If
                End If
            End If

            If Not mbRowSelectedToReturn Then
                If Not mbFormLoading And Not grdLookup.CurrentCell Is Nothing And Not grdLookup.SelectedCells Is Nothing Then
                    If grdLookup.SelectedCells.Count > 0 And Not mbSortedColumn Then

                        If grdLookup.Focused Then
                            If Not mbAllowMultiSelect Then
                                For I As Integer = 0 To grdLookup.RowCount - 1 Step 1
                                    If I = grdLookup.CurrentCell.RowIndex Then
                                        grdLookup.CommitEdit(DataGridViewDataErrorContexts.Commit)
                                        For J As Integer = (grdLookup.CurrentCell.RowIndex + 1) To grdLookup.RowCount - 1
                                            If Not grdLookup(miSelect, J).Value Is DBNull.Value Then
                                                If grdLookup(miSelect, J).Value = True Then
                                                    grdLookup(miSelect, J).Value = CheckState.Unchecked
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' This check runs for every row, the current one included, so
                                    ' after the loop no row is ticked. The single-select branch
                                    ' further down then ticks the selected row.
                                    If Not grdLookup(miSelect, I).Value Is DBNull.Value Then
                                        If grdLookup(miSelect, I).Value = True Then
                                            grdLookup(miSelect, I).Value = CheckState.Unchecked
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        If mbAllowMultiSelect Then
                            grdLookup.CommitEdit(DataGridViewDataErrorContexts.Commit)
                            ' Row 0 was selected by SetGrid, so the first key press that reaches
                            ' the grid unticks it once.
                            If mbTabKeyPressed And mbDeselectFirstRow Then
                                grdLookup.Rows(0).Cells(miSelect).Value = False
                                mbDeselectFirstRow = False
                            End If
                            If Not mbShiftKeyPressed And Not mbCtrlKeyPressed Then
                                If grdLookup.SelectedRows.Count > 0 Then
                                    If "" & grdLookup.SelectedRows(0).Cells(miSelect).Value = "" Then
                                        If grdLookup.SelectedRows(0).Index = 0 And mbGettingFirstRow Then
                                            grdLookup.SelectedRows(0).Cells(miSelect).Value = False
                                        Else
                                            grdLookup.SelectedRows(0).Cells(miSelect).Value = True
                                        End If
                                        bFound = True
                                    ElseIf "" & grdLookup.SelectedRows(0).Cells(miSelect).Value = False Then
                                        If grdLookup.SelectedRows(0).Index = 0 And mbGettingFirstRow Then
                                            grdLookup.SelectedRows(0).Cells(miSelect).Value = False
                                        Else
                                            grdLookup.SelectedRows(0).Cells(miSelect).Value = True
                                        End If
                                        bFound = True
                                    Else
                                        grdLookup.SelectedRows(0).Cells(miSelect).Value = False
                                    End If
                                End If
                            Else
                                For I As Integer = 0 To grdLookup.SelectedRows.Count - 1
                                    iRowIndex = grdLookup.SelectedRows(I).Index
                                    If "" & grdLookup.Rows(iRowIndex).Cells(miSelect).Value = "" Then
                                        mbSelectionChanged = True
                                        grdLookup.Rows(iRowIndex).Cells(miSelect).Value = True
                                        bFound = True
                                    ElseIf "" & grdLookup.Rows(iRowIndex).Cells(miSelect).Value = False Then
                                        grdLookup.Rows(iRowIndex).Cells(miSelect).Value = True
                                        bFound = True
                                    Else
                                        ' Rows that are already ticked are unticked only while
                                        ' mbSelectionChanged is False. That means no earlier row
                                        ' in this pass went from empty to ticked, and no earlier
                                        ' SelectionChanged has set the flag since the last
                                        ' CellClick.
                                        If Not mbSelectionChanged Then
                                            grdLookup.Rows(iRowIndex).Cells(miSelect).Value = False
                                        End If

                                    End If
                                Next
                                mbShiftKeyPressed = False
                                mbCtrlKeyPressed = False
                            End If
                            mbSelectionChanged = True
                        Else
                            If mbTabKeyPressed And grdLookup.CurrentCell.RowIndex = 0 Then
                                grdLookup.Rows(0).Cells(miSelect).Value = False
                            End If
                            mbSelectionChanged = True
                            For I As Integer = 0 To grdLookup.SelectedRows.Count - 1
                                iRowIndex = grdLookup.SelectedRows(I).Index
                                If "" & grdLookup.Rows(iRowIndex).Cells(miSelect).Value = "" Then
                                    bFound = True
                                    grdLookup.Rows(iRowIndex).Cells(miSelect).Value = True
                                ElseIf "" & grdLookup.Rows(iRowIndex).Cells(miSelect).Value = False Then
                                    bFound = True
                                    grdLookup.Rows(iRowIndex).Cells(miSelect).Value = True
                                Else
                                    grdLookup.Rows(iRowIndex).Cells(miSelect).Value = False
                                End If
                            Next

                        End If

                        ' Accept and save-list are recomputed from EditedFormattedValue, so
                        ' uncommitted checkbox edits count.
                        bFound = False

                        For J As Integer = 0 To grdLookup.Rows.Count - 1 Step 1
                            If grdLookup(miSelect, J).EditedFormattedValue.Equals(True) Then
                                bFound = True
                                Exit For
                            End If
                        Next

                        mnuAccept.Enabled = bFound

                        If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                            mnuAccept.Enabled = bFound
                        ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                            btnAccept.Enabled = bFound
                        End If

                        tsbSaveList.Enabled = bFound
                    End If
                End If
            End If
        Catch oex As Exception
            moException.HandleException(oex)
        Finally
            ' mbSortedColumn applies to one SelectionChanged only.
            mbSortedColumn = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ticks into the data table, not the grid cells, and Refresh redraws them. Accept
    ''' is enabled only when there is at least one row, but save-list is enabled in any case.
    ''' </summary>
    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        Try

            For I As Integer = 0 To moDataTable.Rows.Count - 1 Step 1
                moDataTable.Rows(I).Item(miSelect) = True
            Next

            If moDataTable.Rows.Count > 0 Then
                If muButtonsPosition = mGlobal.SetButtonsPosition.OnTop Then
                    mnuAccept.Enabled = True
                ElseIf muButtonsPosition = mGlobal.SetButtonsPosition.OnBottom Then
                    btnAccept.Enabled = True
                End If
            End If
            grdLookup.Refresh()
            tsbSaveList.Enabled = True
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Both accept controls are disabled, whichever button position is active.
    ''' </summary>
    Private Sub mnuClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAll.Click
        Try
            For I As Integer = 0 To moDataTable.Rows.Count - 1 Step 1
                moDataTable.Rows(I).Item(miSelect) = False
            Next
            grdLookup.Refresh()
            mnuAccept.Enabled = False
            btnAccept.Enabled = False
            tsbSaveList.Enabled = False
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    Private Sub mnuAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccept.Click
        Try
            SelectItemFrmLookup()
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        Try
            Call Me.Close()
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the current ticks. In multi-select it first copies an uncommitted tick of the
    ''' current row into its cell. It then checks the committed values for any True, builds
    ''' SelectedDataSet with ReturnDataSet and closes the form. When both sort checkboxes are shown,
    ''' the returned rows are first sorted by the first or second visible column. With nothing
    ''' ticked it shows message 83 and the form stays open.
    ''' </summary>
    Private Sub SelectItemFrmLookup()
        Dim bFound As Boolean
        Dim I As Integer
        Dim oDataTable As DataTable = Nothing
        Dim iSortingIndex As Integer

        Try
            If mbDoubleClicked Then
                mbDoubleClicked = False
            Else
                If mbAllowMultiSelect Then
                    grdLookup(miSelect, grdLookup.CurrentCell.RowIndex).Value = grdLookup(miSelect, grdLookup.CurrentCell.RowIndex).EditedFormattedValue
                End If
            End If

            bFound = False
            For I = 0 To grdLookup.RowCount - 1
                ' Only committed cell values are checked here; the copy above makes the current
                ' row's pending edit count.
                If Not grdLookup(miSelect, I).Value Is DBNull.Value Then
                    If grdLookup(miSelect, I).Value = True Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next

            If bFound Then
                mbRowSelectedToReturn = True
                Call ReturnDataSet()
                If Not moSelectedDataSet Is Nothing Then
                    If chkSortByCode.Visible = True And chkSortByName.Visible = True Then
                        If chkSortByCode.Checked Then
                            iSortingIndex = miFirstVisibleCol
                        ElseIf chkSortByName.Checked Then
                            iSortingIndex = miSecondVisibleCol
                        End If
                        ' PadCodeData justifies the sort column so numeric codes order by value
                        ' under a text sort (7 before 12), and RemovePadCodeData trims it again
                        ' afterwards. PadCodeData also rebinds grdLookup to the table it pads,
                        ' here the result table, just before the form closes.
                        Call PadCodeData(iSortingIndex, moSelectedDataSet.Tables(0))

                        oDataTable = moSelectedDataSet.Tables(0)
                        oDataTable.DefaultView.Sort = moSelectedDataSet.Tables(0).Columns(iSortingIndex).ColumnName

                        moSelectedDataSet.Tables.RemoveAt(0)
                        ' DefaultView.ToTable creates a new table in the view's sort order, and it
                        ' replaces the unsorted one as table 0.
                        moSelectedDataSet.Tables.Add(oDataTable.DefaultView.ToTable)

                        Call RemovePadCodeData(iSortingIndex, moSelectedDataSet.Tables(0))
                    End If
                    Me.Close()
                End If
            Else
                MsgBox(GetLangString(83))
            End If

        Catch oException As Exception
            moException.HandleException(oException)
        Finally
            mbRowSelectedToReturn = False
        End Try
    End Sub

    Private Sub ToolStripBtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnOpen.Click
        mbDialogOpened = True

        ' The host handles OpenMaintenanceClick and then ReloadLookup. The grid is rebuilt only if
        ' ReloadData has been set True, and this form never resets that flag, so later clicks
        ' rebuild too.
        If mbShowMaintenance Then
            RaiseEvent OpenMaintenanceClick()
            RaiseEvent ReloadLookup()
            If mbRelaodData Then
                Call SetLookup()
            End If
        End If
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            SelectItemFrmLookup()
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts moDataTable by column iIndex in the direction opposite to muSortMode. The sorted copy
    ''' becomes the new moDataTable, the grid's source (unless mbSetGridWithoutSort is set) and
    ''' table 0 of moDataSet for the search helper. Every tick is cleared before the copy is made,
    ''' so sorting loses the current selection.
    ''' </summary>
    Private Function SortAndAssign(ByVal iIndex As Integer, ByVal oSourceDatatable As DataTable) As Boolean
        Dim otempDatat As DataTable
        Dim iCounter As Integer

        Try
            If Not grdLookup.CurrentCell Is Nothing Then
                ' A cell still in edit mode is written straight into the table, so its pending
                ' value is part of the sorted copy.
                If grdLookup.CurrentCell.IsInEditMode Then
                    oSourceDatatable.Rows(grdLookup.CurrentCell.RowIndex)(grdLookup.CurrentCell.ColumnIndex) = grdLookup.CurrentCell.EditedFormattedValue
                End If
            End If
            Call PadCodeData(iIndex, oSourceDatatable)
            otempDatat = oSourceDatatable

            If muSortMode = CustomSortMode.Descending Then
                otempDatat.DefaultView.Sort = oSourceDatatable.Columns(iIndex).ColumnName & " Asc"
                muSortMode = CustomSortMode.Ascending
            Else
                otempDatat.DefaultView.Sort = oSourceDatatable.Columns(iIndex).ColumnName & " Desc"
                muSortMode = CustomSortMode.Descending
            End If
            If Not otempDatat Is Nothing Then
                If otempDatat.Columns.Contains(GetLangString(61)) Then
                    For iCounter = 0 To otempDatat.Rows.Count - 1 Step 1
                        otempDatat.Rows(iCounter).Item(GetLangString(61)) = False
                    Next
                End If
            End If

            ' ToTable returns a new DataTable whose rows are stored in sort order. That is why
            ' ApplyRangeToLookup's row walk follows custom sorts.
            oSourceDatatable = otempDatat.DefaultView.ToTable

            Call RemovePadCodeData(iIndex, oSourceDatatable)
            moDataTable = oSourceDatatable

            If Not mbSetGridWithoutSort Then
                grdLookup.DataSource = moDataTable
                grdLookup.Refresh()
            End If

            With mocSearch
                ' Table 0 of moDataSet is replaced by the sorted copy, so a host that reads
                ' DataSet afterwards gets the sorted table.
                moDataSet.Tables.RemoveAt(0)
                moDataSet.Tables.Add(oSourceDatatable)
                .SourceDataSet = moDataSet
            End With

        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Function

    ''' <summary>
    ''' Pads every non-null value of column iChangeIndex to the column's MaxLength with JustifyCode,
    ''' so a text sort orders numbers by size. A column with a negative MaxLength, the DataColumn
    ''' default when no length is set, is left untouched. The grid is unbound during the rewrite and
    ''' rebound afterwards, and SetGrid's read-only, tick-column and hidden-column settings are then
    ''' applied again.
    ''' </summary>
    Private Sub PadCodeData(ByVal iChangeIndex As Integer, ByVal oSourceDatatable As DataTable)
        Dim iMaxLength As Integer
        Dim iCounter As Integer

        Try
            iMaxLength = oSourceDatatable.Columns(iChangeIndex).MaxLength
            If iMaxLength >= 0 Then
                grdLookup.DataSource = Nothing
                grdLookup.Refresh()

                For iCounter = 0 To oSourceDatatable.Rows.Count - 1
                    If Not oSourceDatatable.Rows(iCounter)(iChangeIndex) Is DBNull.Value Then
                        oSourceDatatable.Rows(iCounter)(iChangeIndex) = JustifyCode(oSourceDatatable.Rows(iCounter)(iChangeIndex), iMaxLength)
                    End If
                Next

                grdLookup.DataSource = oSourceDatatable
                grdLookup.Refresh()
                With grdLookup

                    If .Columns.Count > 0 Then
                        For I As Integer = 0 To .Columns.Count - 1 Step 1
                            .Columns(I).ReadOnly = True
                        Next
                    End If

                    If .Columns.Count > miSelect Then
                        .ColumnHeadersHeight = 5
                        .Columns(miSelect).DisplayIndex = 0
                        .Columns(miSelect).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader

                        For I As Integer = 0 To msHiddenColumnName.Length - 1 Step 1
                            If msHiddenColumnName(I).Trim <> "" Then
                                .Columns(msHiddenColumnName(I)).Visible = False
                            End If
                        Next
                    End If

                End With
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Trims the padding that PadCodeData added and writes the values back as strings.
    ''' </summary>
    Private Sub RemovePadCodeData(ByVal iChangeIndex As Integer, ByVal oSourceDatatable As DataTable)
        Dim iCount As Integer

        Try
            For iCount = 0 To oSourceDatatable.Rows.Count - 1
                If Not oSourceDatatable.Rows(iCount)(iChangeIndex) Is DBNull.Value Then
                    oSourceDatatable.Rows(iCount)(iChangeIndex) = oSourceDatatable.Rows(iCount)(iChangeIndex).ToString.Trim
                End If
            Next
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Right-aligns numeric text and left-aligns other text within iMaxLength characters. Example
    ''' with 5: 7 becomes four spaces then 7 and 12 becomes three spaces then 12, so they sort as 7
    ''' before 12; AB becomes AB then three spaces. Values already longer than iMaxLength are only
    ''' trimmed.
    ''' </summary>
    Private Function JustifyCode(ByVal sCode As String, ByVal iMaxLength As Integer) As String
        Dim sValue As String = ""
        Try
            If IsNumeric(sCode) Then
                sValue = sCode.Trim.PadLeft(iMaxLength)
            Else
                sValue = sCode.Trim.PadRight(iMaxLength)
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        Finally
            JustifyCode = sValue
        End Try
    End Function

    ''' <summary>
    ''' Toggling the checkbox rebuilds the grid from either the max-version or the all-versions set,
    ''' which discards the current ticks.
    ''' </summary>
    Private Sub chkShowMaximumVersion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowMaximumVersion.CheckedChanged
        Try
            Call SetLookup()
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' Shows an open dialog with FilterForList as its filter and loads the chosen list. Exceptions
    ''' here are dropped without a message.
    ''' </summary>
    Private Sub tsbOpenList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpenList.Click
        Dim oOpenDlg As OpenFileDialog
        Dim sFileName As String = ""

        Try
            oOpenDlg = New OpenFileDialog
            With oOpenDlg
                .Filter = msFilterString

                mbDialogOpened = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    sFileName = .FileName
                    Call OpenListFile(sFileName)
                    grdLookup.Refresh()
                    mbDialogOpened = False
                End If
            End With
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' After a successful save, Save List stays disabled until the ticks change again.
    ''' </summary>
    Private Sub tsbSaveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveList.Click
        Dim oSaveDlg As SaveFileDialog
        Dim sFileName As String = ""

        Try
            oSaveDlg = New SaveFileDialog
            With oSaveDlg
                .Filter = msFilterString
                mbDialogOpened = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    sFileName = .FileName
                    Call SaveListFile(sFileName)
                    mbDialogOpened = False
                    tsbSaveList.Enabled = False
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a list file line by line. The first line is passed to cLogin.DecryptPassword and must
    ''' pass ValidateHeader, and each later line ticks the row whose list column matches it, through
    ''' SelectData. A header mismatch shows message 131 and stops reading, after ValidateHeader has
    ''' already cleared all ticks.
    ''' </summary>
    Private Sub OpenListFile(ByVal sListFile As String)
        Dim oReader As System.IO.StreamReader
        Dim sCipherData As String = ""
        Dim iCountLine As Integer = 0
        Dim oLogin As cLogin

        Try
            oReader = New System.IO.StreamReader(sListFile)
            oLogin = New cLogin
            If Not oReader Is Nothing Then
                While Not oReader.EndOfStream
                    sCipherData = oReader.ReadLine
                    iCountLine = iCountLine + 1

                    If iCountLine = 1 Then
                        oLogin.DecryptPassword(sCipherData)
                        If Not ValidateHeader(sCipherData) Then
                            MsgBox(GetLangString(131))
                            Exit While
                        End If
                    Else
                        If SelectData(sCipherData) Then
                            tsbSaveList.Enabled = True
                            btnAccept.Enabled = True
                            mnuAccept.Enabled = True
                        End If
                    End If
                End While
                oReader.Close()
            End If
            oLogin = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every tick first. It then accepts a header of exactly two parts split on ^, where the
    ''' first equals HeaderForList and the second equals FilterForList. Example: with header Items
    ''' and filter F the line must read Items^F; a filter that itself contains ^ splits into three
    ''' parts and never matches.
    ''' </summary>
    Private Function ValidateHeader(ByVal sValidateHeader As String) As Boolean
        Dim bReturn As Boolean = False
        Dim aWork() As String

        Try
            For iCount As Integer = 0 To moDataTable.Rows.Count - 1
                moDataTable.Rows(iCount)(miSelect) = False
            Next

            aWork = sValidateHeader.Split("^"c)
            If Not aWork Is Nothing Then
                If aWork.Length = 2 Then
                    If aWork(0) = msHeaderString Then
                        bReturn = True
                    End If
                    If bReturn Then
                        If aWork(1) = msFilterString Then
                        Else
                            bReturn = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            bReturn = False
        Finally
            ValidateHeader = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Ticks the first row whose list column equals the line, comparing trimmed text without regard
    ''' to case. In single-select all ticks are cleared first, so the last matching line of the file
    ''' wins. Returns False when nothing matches or an error occurs.
    ''' </summary>
    Private Function SelectData(ByVal sSelectData As String) As Boolean
        Dim iIndexFound As Boolean = False
        Dim iIndex As Integer

        Try
            iIndex = miColIndexForList

            If Not mbAllowMultiSelect Then
                For iCount As Integer = 0 To moDataTable.Rows.Count - 1
                    moDataTable.Rows(iCount)(miSelect) = False
                Next
            End If

            For iCount As Integer = 0 To moDataTable.Rows.Count - 1
                If moDataTable.Rows(iCount)(iIndex).ToString.ToUpper.Trim = sSelectData.ToUpper.Trim Then
                    moDataTable.Rows(iCount)(miSelect) = True
                    iIndexFound = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            iIndexFound = False
        Finally
            SelectData = iIndexFound
        End Try
    End Function

    ''' <summary>
    ''' Writes HeaderForList^FilterForList as the first line, after calling cLogin.EncryptPassword
    ''' on it. It then writes the list column of every ticked row, one per line, in table order.
    ''' ReturnDataSet is reused to collect the ticked rows, so SelectedDataSet is replaced along the
    ''' way. Errors are rethrown to tsbSaveList_Click, and the writer is closed in Finally.
    ''' </summary>
    Private Sub SaveListFile(ByVal sListFile As String)
        Dim oWriter As System.IO.StreamWriter = Nothing
        Dim sCipherData As String = ""
        Dim iCountLine As Integer = 0
        Dim oLogin As cLogin
        Dim sData As String

        Try
            oLogin = New cLogin
            oWriter = New System.IO.StreamWriter(sListFile)
            If Not oWriter Is Nothing Then

                sData = msHeaderString & "^" & msFilterString
                oLogin.EncryptPassword(sData)
                oWriter.WriteLine(sData)
                oLogin = Nothing
                If mbAllowMultiSelect Then
                    grdLookup(miSelect, grdLookup.CurrentCell.RowIndex).Value = grdLookup(miSelect, grdLookup.CurrentCell.RowIndex).EditedFormattedValue
                End If
                mbRowSelectedToReturn = True
                Call ReturnDataSet()

                For iCount As Integer = 0 To moSelectedDataSet.Tables(0).Rows.Count - 1
                    oWriter.WriteLine(moSelectedDataSet.Tables(0).Rows(iCount)(miColIndexForList).ToString)
                Next

                oWriter.Close()
            End If
        Catch ex As Exception
            Throw
        Finally
            mbRowSelectedToReturn = False
            If Not oWriter Is Nothing Then oWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the rows of the returned table, so a host that reads SelectedDataSet after cancel
    ''' finds no selection.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not moSelectedDataSet Is Nothing Then
            If moSelectedDataSet.Tables.Count > 0 Then
                If moSelectedDataSet.Tables(0).Rows.Count > 0 Then
                    moSelectedDataSet.Tables(0).Rows.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The panel is hidden after applying, whether or not anything was ticked.
    ''' </summary>
    Private Sub btnApplyRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyRange.Click
        Try
            Call ApplyRangeToLookup()
            Me.pnlShowRange.Visible = False
        Catch oex As Exception
            moException.HandleException(oex)
        End Try
    End Sub

    ''' <summary>
    ''' Each time the panel opens, earlier range rows are removed, so previous ranges are not shown
    ''' or applied again.
    ''' </summary>
    Private Sub mnuShowRangePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowRangePanel.Click
        Me.pnlShowRange.Visible = True

        If Not grdShowRange Is Nothing Then
            If grdShowRange.Rows.Count > 0 Then
                grdShowRange.Rows.Clear()
            End If
        End If
    End Sub

    Private Sub btnCloseRangePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseRangePanel.Click
        Me.pnlShowRange.Visible = False
    End Sub


#End Region

End Class
