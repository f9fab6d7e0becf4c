' Lets the user map feeds from imported composites that found no match onto feeds in the master
' feed bank. The properties must be set before the form is first activated, because that
' activation builds the grid and fills it with the imported feeds whose indexes are in the
' comma-separated list, pre-filling the master columns where a mapping already exists. Clicking a
' row opens a lookup over a table built from the master feeds, and the chosen feed's index goes
' into a hidden column. Accept, or Yes when closing with unsaved changes, copies the chosen master
' feeds' data into the import data and refuses to save while rows stay unmapped.
Imports PriroZo
Imports PriroZo.cGlobalGen
Imports PriroZo.cException
Imports PriroZo.mGeneral
Imports PriroZo.mGlobalEnums
Imports PriroZo.mGlobal_UDTs
Imports LanriVex
Imports LanriVex.cHelper
Imports System.Windows.Forms.ControlStyles
Imports LanriVex.mGlobal
Imports DBModifyNet.DBModify
Public Class frmMissingFeedsIncomposites

    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' Holds the mismatched feeds and the array of master-feed indexes assigned to them; the
    ''' validation pass writes into both.
    ''' </summary>
    Private WithEvents moImportData As cImportExportComposites
    ''' <summary>
    ''' Source of every master-feed value shown in the lookup, copied during mapping, and used to
    ''' pre-fill rows that already have a mapping.
    ''' </summary>
    Private WithEvents moMasterFeeds As cFeed_Master

    Private msFeedName As String = ""
    Private miNoOfMisMatchingFeeds As Integer
    Private msErrorMsg As String = ""
    ''' <summary>
    ''' One-time flag so that only the first Activated event builds the grid; set to True after the
    ''' rows are added.
    ''' </summary>
    Private mbDataLoading As Boolean = False
    ''' <summary>
    ''' True once the user has picked a master feed and the picks have not been saved yet;
    ''' FormClosing prompts only while it is set.
    ''' </summary>
    Private mbChangesMade As Boolean = False
    Private muImportDataFormat As ImportExportData
    Private mbISAllfeedsMapped As Boolean = False
    ''' <summary>
    ''' Cached master-feed table reused across lookup clicks; GetDatatable creates its columns once
    ''' and refills its rows on each call.
    ''' </summary>
    Private moDT_MasterFeeds As DataTable = Nothing
    Private msSelectedMillID As String = ""
    Private msMisMatchIndexToShow As String
    '------------------------------------------------------------
    ' Constant used as name for columns used in datagrid 
    '------------------------------------------------------------
    Const msCol_SourceId As String = "Source_ID"
    ''' <summary>
    ''' Grid column names, used where cells are looked up by name rather than by position.
    ''' </summary>
    Const msCol_FeedName As String = "Feed Name"
    Const msCol_MillID As String = "Mill_ID"
    Const msCol_ImpFeedName As String = "ImpFeedName"
    Const msCol_ImpPlantCode As String = "ImpPlantCode"
    Const msCol_ImpSourceID As String = "ImpSourceID"

    '------------------------------------------------------------
    'Constant used as index for columns used in datagrid 
    '------------------------------------------------------------
    Const miCol_ImpFeedName As Integer = 0
    Const miCol_ImpSourceID As Integer = 1
    Const miCol_ImpPlantCode As Integer = 2
    Const miCol_FeedName As Integer = 3
    Const miCol_SourceID As Integer = 4
    Const miCol_MillID As Integer = 5
    Const miCol_Lookup As Integer = 6
    ''' <summary>
    ''' Position of the hidden FeedIndex column, added last by AddColumnsToGrid; the other indexes
    ''' also follow that method's order: 0 to 2 imported data, 3 to 5 master data, 6 the image
    ''' column that opens the lookup.
    ''' </summary>
    Const miCol3_Index As Integer = 7

    'Language ids of the column captions, as frmMissingFeeds uses them
    Const iLngFeedName As Integer = 8
    Const iLngSourceID As Integer = 9
    Const iLngMillID As Integer = 93
    'No import source sets this format any more (LanriVex.ImportExportData has no such member)
    Const Sharepoint_MillRunBuilder As ImportExportData = CType(5, ImportExportData)

    Friend WriteOnly Property SelectedMillID As String
        Set(ByVal Value As String)
            ' Shown in the imported-plant column of every listed row.
            msSelectedMillID = Value
        End Set
    End Property
    Public Property ImportData() As cImportExportComposites
        Get
            ' The caller owns this object; DestroyCommonObjects does not clear it, so the mapped
            ' data can still be read here after the form closes.
            Return moImportData
        End Get
        Set(value As cImportExportComposites)
            moImportData = value
        End Set
    End Property
    Friend WriteOnly Property MasterFeeds As cFeed_Master
        Set(ByVal value As cFeed_Master)
            moMasterFeeds = value
        End Set
    End Property

    Friend WriteOnly Property ImportSource As ImportExportData
        Set(ByVal value As ImportExportData)
            muImportDataFormat = value
        End Set
    End Property

    Friend ReadOnly Property IsMissingFeedsMapped() As Boolean
        Get
            ' Set by IsInvalidToSave: True when its last pass found no unmapped row, and False
            ' before any pass has run.
            Return mbISAllfeedsMapped
        End Get
    End Property
    '------------------------------------------------------------
    ' Property Which Stors the MisMatchIndex Of Feeds To be show
    '------------------------------------------------------------
    Friend WriteOnly Property MisMatchIndexToShow() As String
        Set(Value As String)
            ' An empty string leaves the grid with no rows, because GetMisMatchFeeds skips filling
            ' when this is blank.
            msMisMatchIndexToShow = Value
        End Set
    End Property

    '-----------------------------------------------------------------------------------
    'Add Columns to the datagridview
    '-----------------------------------------------------------------------------------
    Private Sub AddColumnsToGrid()

        Dim oCol As DataGridViewTextBoxColumn = Nothing
        Dim oComboBoxColumn As DataGridViewComboBoxColumn = Nothing
        Dim oDataGridViewImageColumn As DataGridViewImageColumn = Nothing

        Try
            ' Clearing first lets the method run again without adding the same columns twice.
            grdFeedLibrary.Columns.Clear()


            '-----------------------------
            '   IMPORTED FEED NAME
            '------------------------------
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = GetLangString(468)
                .Name = msCol_ImpFeedName
                .Width = 180
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing


            '-----------------------------
            '   IMPORTED SOURCE ID
            '------------------------------
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = GetLangString(469)
                .Name = msCol_ImpSourceID
                .Width = 90
                .ReadOnly = True
            End With

            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing

            '-------------------------------
            ' Imported PLANT
            '------------------------------
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = "Imported " & GetLangString(iLngMillID)
                .Name = msCol_ImpSourceID
                .Width = 90
                .ReadOnly = True
            End With

            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing

            '-----------------------------
            '   FEED NAME
            '------------------------------
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = GetLangString(iLngFeedName)
                .Name = msCol_FeedName
                .Width = 180
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing


            '-----------------------------
            '   SOURCE ID
            '------------------------------
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = GetLangString(iLngSourceID)
                .Name = msCol_SourceId
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing

            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = GetLangString(iLngMillID)
                .Name = msCol_MillID
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing


            ' The clickable column: a click on its image raises CellContentClick, which opens the
            ' master-feed lookup.
            oDataGridViewImageColumn = New DataGridViewImageColumn()
            With oDataGridViewImageColumn
                .Width = 40
                .Visible = True
                .Image = ImageList1.Images(0)

            End With
            grdFeedLibrary.Columns.Add(oDataGridViewImageColumn)
            oDataGridViewImageColumn = Nothing


            ' Hidden column that holds the master-feed index picked for each row; IsInvalidToSave
            ' reads it through miCol3_Index.
            oCol = New DataGridViewTextBoxColumn
            With oCol
                .HeaderText = "FeedIndex"
                .Name = "FeedIndex"
                .Width = 90
                .Visible = False

            End With
            grdFeedLibrary.Columns.Add(oCol)
            oCol = Nothing

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
        End Try
    End Sub

    Private Sub InitializeCommonObjects()

        ' Load calls this outside its Try block, so moException exists before any Catch handler
        ' uses it.
        moException = New cException
        moGlobalGen = New cGlobalGen

    End Sub

    Private Sub DestroyCommonObjects()

        Try
            ' Releases the helper and master-feed references, but only after FormClosing has
            ' decided the form will really close.
            moException = Nothing
            moMasterFeeds = Nothing
            moGlobalGen = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub SetColorSettings()

        Dim colorSetting As cColorSetting = New cColorSetting

        Try
            ' Runs after the rows exist so that the colours cover them, and also when no row was
            ' added.
            colorSetting.ApplyColorSettings_ForReadOnlyColumn(grdFeedLibrary)
            colorSetting.ApplyColorSetting_ForGrid(grdFeedLibrary)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    '------------------------------------------------------------------------
    '    Purpose:  Get MisMatchingFeeds 
    '
    '------------------------------------------------------------------------
    Private Function GetMisMatchFeeds() As Boolean


        Dim bStatus As Boolean = False
        Dim iRow As Integer
        Dim iRowCurrent As Integer = 0
        Dim iFeedIndex As Integer
        Dim iFeedIndexInMasterFeedBank As Integer
        Dim sTempString As String = ""

        iFeedIndexInMasterFeedBank = 0


        Try
            If msMisMatchIndexToShow <> "" Then
                If moImportData IsNot Nothing Then
                    With moImportData
                        ' The loop runs from 0 through NoOfFeedsInMasterFeedBank, with that value
                        ' included, and tests each index against the list.
                        For iFeedIndex = 0 To .MisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank
                            ' A feed is listed when "index," occurs as a whole entry in
                            ' msMisMatchIndexToShow, so every index needs a trailing comma. For
                            ' example, "2,5," lists feeds 2 and 5.
                            If ("," & msMisMatchIndexToShow).Contains("," & iFeedIndex & ",") Then
                                grdFeedLibrary.Rows.Add()

                                ' the row text
                                grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_ImpFeedName).Value = .MisMatchFeedsInComposites.FeedName(iFeedIndex)
                                grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_ImpSourceID).Value = .MisMatchFeedsInComposites.FeedSourceID(iFeedIndex)
                                grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_ImpPlantCode).Value = msSelectedMillID
                                ' The Tag stores the feed's own index, which IsInvalidToSave later
                                ' reads back as the position in MisMatchFeedsInComposites to
                                ' update.
                                grdFeedLibrary.Rows(iRowCurrent).Tag = .MisMatchFeedsInComposites.FeedIndex(iFeedIndex)

                                'the row combo
                                iFeedIndexInMasterFeedBank = .MasterFeedIndexAssignedToMisMatchFeed(iFeedIndex)

                                If iFeedIndexInMasterFeedBank <> -1 Then
                                    ' The name cell gets the master name, two spaces and the
                                    ' source ID. The hidden index column stays empty, so on save
                                    ' this row keeps its earlier mapping unless the user picks
                                    ' again.
                                    grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_FeedName).Value = moMasterFeeds.FeedName(iFeedIndexInMasterFeedBank) & "  " & moMasterFeeds.FeedSourceID(iFeedIndexInMasterFeedBank)
                                    grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_SourceID).Value = moMasterFeeds.FeedSourceID(iFeedIndexInMasterFeedBank)
                                    grdFeedLibrary.Rows(iRowCurrent).Cells(miCol_MillID).Value = moMasterFeeds.FeedMillID(iFeedIndexInMasterFeedBank)
                                Else

                                End If
                                iRowCurrent = iRowCurrent + 1
                            End If
                        Next
                    End With
                End If
            End If
            SetColorSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetMisMatchFeeds = bStatus
        End Try
    End Function

    Private Sub frmMissingFeedsIncomposites_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Activated fires every time the form regains focus; without the flag, each return to the
        ' form would clear the columns and add the rows again.
        If mbDataLoading = False Then
            AddColumnsToGrid()
            GetMisMatchFeeds()
            mbDataLoading = True

        End If
    End Sub

    Private Sub frmMissingFeedsIncomposites_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim iReply As DialogResult
        Dim bStatus As Boolean

        Try
            ' With no unsaved picks the form closes without a prompt.
            If mbChangesMade = True Then
                iReply = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                If iReply = Windows.Forms.DialogResult.Yes Then

                    ' Yes saves first, and the close goes ahead only if every row passes
                    ' validation; on failure e.Cancel keeps the form open so the missing mappings
                    ' can be picked.
                    bStatus = MapMisMatchingFeeds()

                    If bStatus = True Then
                        DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If


                ElseIf iReply = Windows.Forms.DialogResult.No Then
                    ' No closes without writing the pending picks; mappings saved earlier by
                    ' Accept stay in the import data.
                    DestroyCommonObjects()
                    e.Cancel = False
                Else
                    ' Any other reply, including Cancel, keeps the form open by setting e.Cancel.
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmMissingFeedsIncomposites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeCommonObjects()

        Try

            LoadFromLangFile()
            ' Accept stays off until a lookup pick or a combo choice marks a change.
            btnAccept.Enabled = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub grdFeedLibrary_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedLibrary.CellContentClick

        Dim oDataSet As DataSet = Nothing
        Dim oLookup As cLookup = Nothing
        Dim oDataRow As DataRow = Nothing

        Try
            ' Ignores clicks on the header row, where RowIndex is -1.
            If e.RowIndex >= 0 Then

                oDataSet = New DataSet
                If moMasterFeeds IsNot Nothing Then
                    GetDatatable()
                    ' A copy is added because the columns are renamed below; the cached table
                    ' keeps its original names for the next click and for the next GetDatatable
                    ' refill.
                    oDataSet.Tables.Add(moDT_MasterFeeds.Copy)
                End If

                If oDataSet Is Nothing = False Then
                    If oDataSet.Tables(0).Rows.Count > 0 Then

                        oLookup = New cLookup

                        With oLookup
                            .AllowMultiSelect = False
                            .Caption = GetLangString(697)
                            .DataSet = oDataSet
                            .ShowSortingOptions = False
                            .FormIcon = Me
                            .HiddenColumnName(0) = "FeedIndex"
                            ' The original names are replaced by caption strings from the language
                            ' file, so these renames must come after the table is added and before
                            ' ShowLookup.
                            oDataSet.Tables(0).Columns("FeedName").ColumnName = GetLangString(iLngFeedName)
                            oDataSet.Tables(0).Columns("SourceID").ColumnName = GetLangString(iLngSourceID)
                            oDataSet.Tables(0).Columns("MillID").ColumnName = GetLangString(iLngMillID)
                            .ShowSortedColumnLabel = True
                            .ShowLookup()
                            If .SelectedDataSet Is Nothing = False Then
                                ' The selected row's items are read by position, which relies on
                                ' GetDatatable's column order: 0 FeedName, 1 MillID, 2 SourceID, 3
                                ' FeedIndex.
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_FeedName).Value = .SelectedDataSet.Tables(0).Rows(0).Item(0) 'Feed
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_MillID).Value = .SelectedDataSet.Tables(0).Rows(0).Item(1) 'Plant
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_SourceId).Value = .SelectedDataSet.Tables(0).Rows(0).Item(2) 'SourceID
                                ' Writes the hidden index column; IsInvalidToSave reads this value
                                ' as the master feed to copy from.
                                grdFeedLibrary.Rows(e.RowIndex).Cells(miCol3_Index).Value = .SelectedDataSet.Tables(0).Rows(0).Item(3) 'FeedIndex
                                mbChangesMade = True
                                btnAccept.Enabled = True
                            End If
                        End With
                    Else
                        MessageBox.Show(GetLangString(696), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    MessageBox.Show(GetLangString(696), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    Private Sub GetDatatable()
        Dim iCount As Integer = 0

        Dim oDataRow As DataRow = Nothing


        Try

            If moMasterFeeds IsNot Nothing Then

                ' The columns are created only the first time; later calls keep the schema and
                ' just drop the old rows, so the table always shows the current master feeds.
                If moDT_MasterFeeds Is Nothing Then
                    moDT_MasterFeeds = New DataTable

                    '------------------------------------------------------------------------
                    ' Add The Columns of the Datatable
                    '------------------------------------------------------------------------
                    moDT_MasterFeeds.Columns.Add("FeedName", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("MillID", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("SourceID", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("FeedIndex", Type.GetType("System.Int32"))
                Else
                    moDT_MasterFeeds.Rows.Clear()
                End If


                If moDT_MasterFeeds Is Nothing = False Then

                    '------------------------------------------------------------------------------------------------------------------------------
                    '  Add the Rows To Datatable by Accessing All the Feeds in the Master FeedBank 
                    '-------------------------------------------------------------------------------------------------------------------------------
                    For iCount = 0 To moMasterFeeds.NoOfFeedsInMasterFeedBank
                        oDataRow = moDT_MasterFeeds.NewRow
                        With oDataRow
                            .Item("FeedName") = moMasterFeeds.FeedName(iCount)
                            .Item("MillID") = moMasterFeeds.FeedMillID(iCount)
                            .Item("SourceID") = moMasterFeeds.FeedSourceID(iCount)
                            ' Kept as Int32 because it becomes the master-feed index written back
                            ' into the grid's hidden column.
                            .Item("FeedIndex") = moMasterFeeds.FeedIndex(iCount)
                        End With
                        moDT_MasterFeeds.Rows.Add(oDataRow)
                    Next
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    Private Sub grdFeedLibrary_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedLibrary.CellEnter

        ' Sends a Tab so focus jumps past read-only cells to the next cell that is not read-only;
        ' all the text columns here are read-only.
        If grdFeedLibrary.Columns(e.ColumnIndex).ReadOnly = True Then SendKeys.Send("{tab}")

    End Sub

    Private Sub grdFeedLibrary_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFeedLibrary.EditingControlShowing


        Try

            If TypeOf (e.Control) Is ComboBox Then

                With CType(e.Control, ComboBox)
                    ' The editing control is reused between edits; removing the handler before
                    ' adding it keeps exactly one subscription, so HandleCombobox runs once per
                    ' selection.
                    RemoveHandler .SelectedIndexChanged, AddressOf HandleCombobox
                    AddHandler .SelectedIndexChanged, AddressOf HandleCombobox
                End With
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    '------------------------------------------------------------------------------
    '   Handles the Changes after each selected index in the combobox
    '------------------------------------------------------------------------------
    Private Sub HandleCombobox(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bStatus As Boolean = False
        Dim iCountHandleCombo As Integer
        Dim iEndCount As Integer

        Try

            If grdFeedLibrary.CurrentCell.IsInEditMode Then
                ' Commits the pending edit first, so the selection is part of the grid's values
                ' before the rows are checked.
                grdFeedLibrary.CommitEdit(DataGridViewDataErrorContexts.Display)
            End If

            ' sender is late-bound here; the combo's selected position is stored directly as the
            ' master-feed index.
            grdFeedLibrary.CurrentRow.Cells("FeedIndex").Value = sender.selectedIndex
            ' Only for the extra format constant declared above does the visible name cell also
            ' switch to the chosen master feed's name.
            If muImportDataFormat = Sharepoint_MillRunBuilder Then
                grdFeedLibrary.CurrentRow.Cells(msCol_FeedName).Value = moMasterFeeds.FeedName(sender.selectedIndex)
            End If

            ' Accept is enabled only when every row has an index. For example, with three rows
            ' where row 1 is still empty, the loop stops at row 1 with bStatus False, so Accept is
            ' disabled and mbChangesMade is cleared.
            For iCountHandleCombo = 0 To grdFeedLibrary.RowCount - 1
                If "" & grdFeedLibrary.Rows(iCountHandleCombo).Cells("FeedIndex").Value <> "" Then
                    bStatus = True
                Else
                    bStatus = False
                    Exit For
                End If
            Next

            mbChangesMade = bStatus
            btnAccept.Enabled = bStatus


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


    Private Function MapMisMatchingFeeds() As Boolean
        Dim bStatus As Boolean = False


        Try
            ' A True result from IsInvalidToSave means at least one row has no mapping; its
            ' message is then shown and the save is reported as failed.
            If IsInvalidToSave() = False Then
                bStatus = True
            Else
                bStatus = False
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            MapMisMatchingFeeds = bStatus
        End Try

    End Function

    Private Function IsInvalidToSave() As Boolean
        Dim bStatus As Boolean = False
        Dim iFeedIndexInMissingFeeds As Integer = 0
        Dim iFeedIndexValueFromGrid As Integer
        Dim iCount As Integer
        Dim sTempString As String = ""
        Dim iErrorCount As Integer = 0

        Try
            ' Assumes success at the start; any row found without a mapping clears it.
            mbISAllfeedsMapped = True

            With moImportData

                'Iterate through each row of the grid 
                For iCount = 0 To grdFeedLibrary.Rows.Count - 1
                    ' bStatus is reset for each row, so it alone reflects only the last row;
                    ' iErrorCount keeps the total, and both are combined in the Finally block.
                    bStatus = False
                    iFeedIndexInMissingFeeds = CInt(grdFeedLibrary.Rows(iCount).Tag)

                    ' If the cell value has Changed or if the cell value is not empty (Checking prev mappings)
                    If grdFeedLibrary.Rows(iCount).Cells(miCol3_Index).EditedFormattedValue <> "" Or grdFeedLibrary.Rows(iCount).Cells(miCol3_Index).FormattedValue <> "" Then

                        ' Retrieve the index of the cell
                        iFeedIndexValueFromGrid = grdFeedLibrary.Rows(iCount).Cells(miCol3_Index).EditedFormattedValue

                        ' If the cell value is empty dispose previous mapping
                        If iFeedIndexValueFromGrid.ToString = "" Then

                            ' Retrieve the index of the cell (Previous mapping)
                            iFeedIndexValueFromGrid = grdFeedLibrary.Rows(iCount).Cells(miCol3_Index).FormattedValue
                        End If

                        ' Set Properties for the missing feed from Master Feed Properties 
                        moImportData.MisMatchFeedsInComposites.FeedChemicalComponent(iFeedIndexInMissingFeeds) = moMasterFeeds.FeedChemicalComponent(iFeedIndexValueFromGrid)

                        If muImportDataFormat = Sharepoint_MillRunBuilder Then
                            moImportData.MisMatchFeedsInComposites.FeedName(iFeedIndexInMissingFeeds) = moMasterFeeds.FeedName(iFeedIndexValueFromGrid)
                        End If

                        If "" & moImportData.MisMatchFeedsInComposites.FeedType(iFeedIndexInMissingFeeds) = "" Then
                            moImportData.MisMatchFeedsInComposites.FeedType(iFeedIndexInMissingFeeds) = moMasterFeeds.FeedType(iFeedIndexValueFromGrid)
                        End If

                        If "" & moImportData.MisMatchFeedsInComposites.FeedMillID(iFeedIndexInMissingFeeds) = "" Then
                            moImportData.MisMatchFeedsInComposites.FeedMillID(iFeedIndexInMissingFeeds) = moMasterFeeds.FeedMillID(iFeedIndexValueFromGrid)
                        End If

                        moImportData.MisMatchFeedsInComposites.FeedPrice(iFeedIndexInMissingFeeds) = moMasterFeeds.FeedPrice(iFeedIndexValueFromGrid)
                        ' Records the mapping, so a later pass with an empty hidden cell takes the
                        ' else branch and finds this index instead of -1.
                        moImportData.MasterFeedIndexAssignedToMisMatchFeed(iFeedIndexInMissingFeeds) = iFeedIndexValueFromGrid


                        ' If the index of the missing feeds with Master Feed Bank is empty then there is empty mapping 
                    Else

                        ' Check Prev mapping for Error(-1 is default Value when the feed has no Mapping)
                        If .MasterFeedIndexAssignedToMisMatchFeed(iFeedIndexInMissingFeeds) = -1 Then
                            mbISAllfeedsMapped = False
                            iErrorCount = iErrorCount + 1
                            bStatus = True
                            msErrorMsg = GetLangString(571)
                        End If
                    End If
                Next
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' True when any row was unmapped, even if later rows were mapped. Rows that are mapped
            ' have already been written to the import data by then.
            IsInvalidToSave = bStatus OrElse iErrorCount > 0
        End Try

    End Function

    Private Sub btnAccept_Click(sender As System.Object, e As System.EventArgs) Handles btnAccept.Click
        Dim bStatus As Boolean = False
        Try
            'Map the feeds 
            bStatus = MapMisMatchingFeeds()

            ' On success the pending-change flag is cleared, so closing no longer prompts. On
            ' failure Accept stays enabled so the user can finish the mapping and retry.
            If bStatus Then
                'Disable the accept button  
                btnAccept.Enabled = False
                mbChangesMade = False

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLangFile()
        Try
            ' Sets the window title and the group box caption from the language file; the grid
            ' headers get their captions in AddColumnsToGrid.
            Me.Text = GetLangString(1048)
            grpMissingFeeds.Text = GetLangString(1062)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
