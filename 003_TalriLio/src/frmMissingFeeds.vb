' Lets the user match each imported feed that has no counterpart to an entry in the master feed
' list, then writes those choices back into the import object. The caller sets ImportData before
' the form loads. On load the form takes its master list from that object, builds an eight-column
' grid and adds one row per mismatched feed. Clicking a row opens a lookup over a table built from
' the master list, and the chosen feed fills that row. Accept, or Yes when closing with unsaved
' picks, validates the rows and copies them into the import object; callers then read
' IsMissingFeedsMapped and ActiveteImport.
Option Explicit On
Imports PriroZo
Imports LanriVex

Partial Public Class frmMissingFeeds
    '--- Error Handling Object ---
    Private moException As cException

    '--- Common Object ---
    Private moGlobalGen As cGlobalGen = Nothing

    ''' <summary>
    ''' Supplied by the caller through ImportData and both the source of the grid rows and the
    ''' target of the mappings; it must be set before Load runs, because Load reads
    ''' MasterFeedsForAssigningMisMatch from it.
    ''' </summary>
    Private WithEvents moImportData As cImportExportFeeds
    ''' <summary>
    ''' The instance created in InitializeCommonObjects is replaced on load by the import object's
    ''' own master list, so grid values and lookup rows come from the same list the import uses.
    ''' </summary>
    Private WithEvents moMasterFeeds As cFeed_Master

    Private msFeedName As String = ""
    Private miNoOfMisMatchingFeeds As Integer
    Private msErrorMsg As String = ""
    ''' <summary>
    ''' Becomes True only after Accept validates successfully and is exposed to the caller as
    ''' ActiveteImport.
    ''' </summary>
    Private mbActiveImport As Boolean = False
    ''' <summary>
    ''' Set when a feed is picked and cleared by a successful Accept; while True, closing the form
    ''' asks whether to save.
    ''' </summary>
    Private mbChangesMade As Boolean = False
    ''' <summary>
    ''' Written on each validation: True only if every grid row had a chosen master index, and also
    ''' True when the grid has no rows.
    ''' </summary>
    Private mbISAllfeedsMapped As Boolean = False

    ''' <summary>
    ''' Cached between clicks: GetDatatable creates its columns once and afterwards only clears and
    ''' refills its rows.
    ''' </summary>
    Private moDT_MasterFeeds As DataTable = Nothing

    ''' <summary>
    ''' Grid column names used by CellClick to write the picked feed; they must match the .Name
    ''' values given in AddColumnsToGrid.
    ''' </summary>
    Private Const msCol_SourceId As String = "Source_ID"
    Private Const msCol_FeedName As String = "Feed Name"
    Private Const msCol_MillID As String = "Mill_ID"

    Private Const msCol_ImpFeedName As String = "ImpFeedName"
    Private Const msCol_ImpPlantCode As String = "ImpPlantCode"
    Private Const msCol_ImpSourceID As String = "ImpSourceID"

    

    ''' <summary>
    ''' Column positions must follow the order in which AddColumnsToGrid adds columns: three
    ''' imported columns, three master columns, the image column, then the hidden FeedIndex column.
    ''' </summary>
    Private Const miCol_ImpFeedName As Integer = 0
    Private Const miCol_ImpSourceID As Integer = 1
    Private Const miCol_ImpPlantCode As Integer = 2

    Private Const miCol_FeedName As Integer = 3
    Private Const miCol_SourceID As Integer = 4
    Private Const miCol_MillID As Integer = 5

    Private Const miCol_Lookup As Integer = 6

    ''' <summary>
    ''' The hidden FeedIndex column holds the chosen master index; IsInvalidToSave treats an empty
    ''' cell here as an unmapped row.
    ''' </summary>
    Private Const miCol3_Index As Integer = 7

    Friend ReadOnly Property IsMissingFeedsMapped() As Boolean
        Get
            Return mbISAllfeedsMapped
        End Get
    End Property

    Public Property ImportData() As cImportExportFeeds
        Get
            Return moImportData
        End Get
        Set(ByVal value As cImportExportFeeds)
            moImportData = value
        End Set
    End Property

    Public Property NoOfMisMatchingFeeds() As Integer
        Get
            Return miNoOfMisMatchingFeeds
        End Get
        Set(ByVal value As Integer)
            miNoOfMisMatchingFeeds = value
        End Set
    End Property

    Friend ReadOnly Property ActiveteImport() As Boolean
        Get
            Return mbActiveImport
        End Get
    End Property

    ''' <summary>
    ''' Builds the grid columns in the order the miCol constants assume, so adding, removing or
    ''' reordering a column means updating those constants too.
    ''' </summary>
    Private Sub AddColumnsToGrid()
        Dim ioColumn As DataGridViewTextBoxColumn = Nothing
        Dim ioColumn1 As DataGridViewComboBoxColumn = Nothing
        Dim ioColumn2 As DataGridViewImageColumn = Nothing
        Try

            ' Clearing first keeps a repeated call from appending a second set of columns.
            grdFeedLibrary.Columns.Clear() 'reset grid columns 
            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = "Imported " & mGlobal.GetLangString(8)
                .Name = msCol_ImpFeedName
                .Width = 190
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)
            ioColumn = Nothing

            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = "Imported " & mGlobal.GetLangString(9)
                .Name = msCol_ImpSourceID
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)
            ioColumn = Nothing

            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = "Imported " & mGlobal.GetLangString(93)
                .Name = msCol_ImpPlantCode
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)
            ioColumn = Nothing


            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = mGlobal.GetLangString(8)
                .Name = msCol_FeedName
                .Width = 190
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)
            ioColumn = Nothing
            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = mGlobal.GetLangString(9)
                .Name = msCol_SourceId
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)
            ioColumn = Nothing

            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = mGlobal.GetLangString(93)
                .Name = msCol_MillID
                .Width = 90
                .ReadOnly = True
            End With
            grdFeedLibrary.Columns.Add(ioColumn)

            ioColumn = Nothing


            ' The image column has no Name and is only reachable by position; its picture comes
            ' from the first image in ImageList1, so that list must hold at least one image.
            ioColumn2 = New DataGridViewImageColumn
            With ioColumn2
                .Width = 40
                .Visible = True
                .Image = ImageList1.Images.Item(0)
            End With
            grdFeedLibrary.Columns.Add(ioColumn2)


            ioColumn2 = Nothing

            ' Hidden column that receives the master FeedIndex chosen in the lookup.
            ioColumn = New DataGridViewTextBoxColumn()
            With ioColumn
                .HeaderText = "FeedIndex"
                .Name = "FeedIndex"
                .Width = 90
                .Visible = False
            End With
            grdFeedLibrary.Columns.Add(ioColumn)

            ioColumn = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
    Private Sub InitializeCommonObjects()
        'Instantiate Common Objects and Default Variants - Get Dependencies in Order
        moException = New cException
        moGlobalGen = New cGlobalGen
        moMasterFeeds = New cFeed_Master()
    End Sub
    Private Sub DestroyCommonObjects()
        Try
            'Destroy Common Objects in Reverse Order of Creation
            moException = Nothing
            moMasterFeeds = Nothing
            moGlobalGen = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub SetColorSettings()
        Dim ioColorSetting As cColorSetting = New PriroZo.cColorSetting()

        Try
            ioColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdFeedLibrary)
            ioColorSetting.ApplyColorSetting_ForGrid(grdFeedLibrary)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one grid row per mismatched feed in the import data, with imported name, source ID and
    ''' mill ID; if the import data already has a master index for that feed, the master name,
    ''' source ID and mill ID are shown next to them.
    ''' </summary>
    Private Function GetMisMatchFeeds() As Boolean
        Dim iresult As Boolean = False
        Dim i, iIndex As Integer
        Dim Value As String = ""
        iIndex = 0
        Try

            If moImportData IsNot Nothing Then
                With moImportData
                    For i = 0 To .NoOfMisMatchingFeeds - 1
                        'Add in the grid
                        grdFeedLibrary.Rows.Add()
                        grdFeedLibrary.Rows(i).Cells(miCol_ImpSourceID).Value = .FeedSourceID(i, False)
                        grdFeedLibrary.Rows(i).Cells(miCol_ImpPlantCode).Value = .FeedMillID(i)
                        grdFeedLibrary.Rows(i).Cells(miCol_ImpFeedName).Value = .FeedName(i, False)
                        ' The row Tag keeps the feed's index in the import data, which
                        ' IsInvalidToSave uses to write the mapping back to the right feed.
                        grdFeedLibrary.Rows(i).Tag = .FeedIndex(i, False)
                        ' A value of -1 means no master feed has been assigned to this imported
                        ' feed yet, so the master columns stay empty.
                        iIndex = .FeedIndexAssignedToMisMatchCol(i)
                        'get values from master and update the grid
                        If iIndex <> -1 Then
                            grdFeedLibrary.Rows(i).Cells(miCol_FeedName).Value = moMasterFeeds.FeedName(iIndex)
                            grdFeedLibrary.Rows(i).Cells(miCol_SourceID).Value = moMasterFeeds.FeedSourceID(iIndex)
                            grdFeedLibrary.Rows(i).Cells(miCol_MillID).Value = moMasterFeeds.FeedMillID(iIndex)
                        End If
                    Next

                End With

            End If
            SetColorSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetMisMatchFeeds = iresult
        End Try
    End Function
    ''' <summary>
    ''' Fills moDT_MasterFeeds with one row per master feed index, holding name, mill ID, source ID
    ''' and FeedIndex as the lookup's data source; the column order here sets the item positions
    ''' CellClick reads back.
    ''' </summary>
    Private Sub GetDatatable()
        Dim iCount As Integer = 0
        Dim DR As DataRow = Nothing
        Try
            If moMasterFeeds IsNot Nothing Then
                If moDT_MasterFeeds Is Nothing Then
                    moDT_MasterFeeds = New DataTable
                    moDT_MasterFeeds.Columns.Add("FeedName", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("MillID", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("SourceID", Type.GetType("System.String"))
                    moDT_MasterFeeds.Columns.Add("FeedIndex", Type.GetType("System.Int32"))
                Else
                    moDT_MasterFeeds.Rows.Clear()
                End If
                If moDT_MasterFeeds IsNot Nothing Then
                    For iCount = 0 To moMasterFeeds.NoOfFeedsInMasterFeedBank
                        DR = moDT_MasterFeeds.NewRow()
                        With DR
                            .Item("FeedName") = moMasterFeeds.FeedName(iCount)
                            .Item("MillID") = moMasterFeeds.FeedMillID(iCount)
                            .Item("SourceID") = moMasterFeeds.FeedSourceID(iCount)
                            .Item("FeedIndex") = moMasterFeeds.FeedIndex(iCount)
                        End With
                        moDT_MasterFeeds.Rows.Add(DR)
                    Next
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub frmMissingFeeds_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Called before the Try so that moException exists when the handler below needs it.
        InitializeCommonObjects()
        Try
            LoadFromLangFile()
            ' Throws if ImportData was not set; the exception goes to moException and the grid is
            ' not built.
            moMasterFeeds = moImportData.MasterFeedsForAssigningMisMatch
            AddColumnsToGrid()
            GetMisMatchFeeds()
            ' Accept stays disabled until a feed is picked, so the user cannot save an untouched
            ' grid.
            btnAccept.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' With unsaved picks, Yes saves and stays open if validation fails, No discards and closes,
    ''' and Cancel keeps the form open; with no unsaved picks the form closes without asking.
    ''' </summary>
    Private Sub frmMissingFeeds_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim idwResult As DialogResult
        Try
            If mbChangesMade Then
                idwResult = MessageBox.Show(mGlobal.GetLangString(32), mGlobal.gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If idwResult = System.Windows.Forms.DialogResult.Yes Then
                    If MapMisMatchingFeeds() Then
                        DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If
                ElseIf (idwResult = System.Windows.Forms.DialogResult.No) Then
                    DestroyCommonObjects()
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
    ''' Copies every row that has a chosen index into the import data and returns True (invalid)
    ''' only when no row has one. Example: with 3 rows and only the second picked, that row's
    ''' mapping is written, iErrCount ends at 2, the result is False and mbISAllfeedsMapped becomes
    ''' False.
    ''' </summary>
    Private Function IsInvalidToSave() As Boolean
        Dim iresult As Boolean = False
        Dim i, iIndex, iRowIndex, iErrCount As Integer
        Dim Value As String = ""
        iRowIndex = 0
        iErrCount = 0
        Try
            mbISAllfeedsMapped = True
            For i = 0 To grdFeedLibrary.Rows.Count - 1
                iresult = False
                ' Tag is the import-data index set in GetMisMatchFeeds, not the grid row number.
                iRowIndex = CInt(grdFeedLibrary.Rows(i).Tag)
                If grdFeedLibrary.Rows(i).Cells(miCol3_Index).EditedFormattedValue <> "" Then
                    iIndex = CInt(grdFeedLibrary.Rows(i).Cells(miCol3_Index).EditedFormattedValue())
                    If iresult = False Then
                        moImportData.FeedSourceID(iRowIndex, False) = CStr(grdFeedLibrary.Rows(i).Cells(miCol_ImpSourceID).Value)
                        ' The plant code stored for the imported feed is the mill ID of the chosen
                        ' master feed, not the imported plant code.
                        moImportData.PlantCode(iRowIndex, False) = moMasterFeeds.FeedMillID(iIndex)
                        moImportData.IsFeedNameAssignedToMisMatchCol(iRowIndex, False) = True
                        moImportData.FeedIndexAssignedToMisMatchCol(iRowIndex) = iIndex
                    End If
                Else
                    mbISAllfeedsMapped = False
                    iErrCount = iErrCount + 1
                    ' The error is raised only once the count of unmapped rows equals the row
                    ' count, that is, when every row is unmapped; partly mapped grids pass.
                    If iErrCount = grdFeedLibrary.Rows.Count Then
                        iresult = True
                        msErrorMsg = mGlobal.GetLangString(376)
                    End If
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            IsInvalidToSave = iresult
        End Try
    End Function

    ''' <summary>
    ''' Any click on a data row (header clicks have RowIndex -1) rebuilds the master table and opens
    ''' a single-select lookup; a confirmed pick fills that row's master columns and hidden index
    ''' and enables Accept.
    ''' </summary>
    Private Sub grdFeedLibrary_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdFeedLibrary.CellClick
        Dim ioDataSet As DataSet = Nothing
        Dim ioLookup As cLookup = Nothing
        Dim ioDataRow As DataRow = Nothing
        Try
            If e.RowIndex >= 0 Then
                ioDataSet = New DataSet
                If moMasterFeeds IsNot Nothing Then
                    GetDatatable()
                    ' A copy is passed because its columns are renamed to display captions below;
                    ' renaming the cached table would break the fixed column names GetDatatable
                    ' writes to on later clicks.
                    ioDataSet.Tables.Add(moDT_MasterFeeds.Copy())
                End If
                If ioDataSet IsNot Nothing Then
                    If ioDataSet.Tables(0).Rows.Count > 0 Then
                        '+++++++++++++++++++++++++++++++++++++
                        '--- Show Lookup for Feed Selection ---
                        '+++++++++++++++++++++++++++++++++++++
                        ioLookup = New cLookup
                        With ioLookup
                            .AllowMultiSelect = False
                            .Caption = mGlobal.GetLangString(697)
                            .DataSet = ioDataSet
                            .ShowSortingOptions = False
                            .FormIcon = Me
                            ' FeedIndex is hidden in the lookup but still returned, so the pick
                            ' can be stored as a master index.
                            .HiddenColumnName(0) = "FeedIndex"
                            ioDataSet.Tables(0).Columns("FeedName").ColumnName = mGlobal.GetLangString(8)
                            ioDataSet.Tables(0).Columns("SourceID").ColumnName = mGlobal.GetLangString(9)
                            ioDataSet.Tables(0).Columns("MillID").ColumnName = mGlobal.GetLangString(93)
                            .ShowSortedColumnLabel = True
                            .ShowLookup()
                            If Not .SelectedDataSet Is Nothing Then
                                ' Items are read by position in the table's column order
                                ' (FeedName, MillID, SourceID, FeedIndex); renaming captions does
                                ' not change that order.
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_FeedName).Value = .SelectedDataSet.Tables(0).Rows(0).Item(0)
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_MillID).Value = .SelectedDataSet.Tables(0).Rows(0).Item(1)
                                grdFeedLibrary.Rows(e.RowIndex).Cells(msCol_SourceId).Value = .SelectedDataSet.Tables(0).Rows(0).Item(2)
                                grdFeedLibrary.Rows(e.RowIndex).Cells(miCol3_Index).Value = .SelectedDataSet.Tables(0).Rows(0).Item(3)
                                mbChangesMade = True
                                btnAccept.Enabled = True
                            End If
                        End With
                    Else
                        MessageBox.Show(mGlobal.GetLangString(696), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(mGlobal.GetLangString(696), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Entering a read-only cell sends a Tab so that keyboard focus moves on to the next cell.
    ''' </summary>
    Private Sub grdFeedLibrary_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdFeedLibrary.CellEnter
        If Me.grdFeedLibrary.CurrentRow.Cells(e.ColumnIndex).ReadOnly Then
            SendKeys.Send("{tab}")
        End If
    End Sub
    ''' <summary>
    ''' Attaches HandleCombobox when a cell's editing control is a ComboBox; other editing controls
    ''' are ignored.
    ''' </summary>
    Private Sub grdFeedLibrary_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdFeedLibrary.EditingControlShowing
        Try


            Dim cb As ComboBox = TryCast(e.Control, ComboBox)

            If cb Is Nothing Then Return

            'only once.
            RemoveHandler cb.SelectedIndexChanged, AddressOf HandleCombobox
            AddHandler cb.SelectedIndexChanged, AddressOf HandleCombobox

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub HandleCombobox(sender As Object, e As EventArgs)
        Try
            ' The combobox's selected position, read through late binding, is stored as the row's
            ' FeedIndex.
            grdFeedLibrary.CurrentRow.Cells("FeedIndex").Value = sender.selectedIndex
            mbChangesMade = True
            btnAccept.Enabled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when validation passes; otherwise shows the message set by IsInvalidToSave and
    ''' returns False, which keeps the form open when called from FormClosing.
    ''' </summary>
    Private Function MapMisMatchingFeeds() As Boolean
        Dim iresult As Boolean = False

        Try
            If Not IsInvalidToSave() Then
                iresult = True
            Else
                iresult = False
                MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, mGlobal.gsMessageBox_Title)
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            MapMisMatchingFeeds = iresult
        End Try
    End Function
    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        Try
            ' After a successful save the changes flag is cleared, so closing the form afterwards
            ' does not ask again.
            If MapMisMatchingFeeds() Then
                btnAccept.Enabled = False
                mbActiveImport = True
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
            Me.Text = GetLangString(1048)
            grpMissingFeeds.Text = GetLangString(1062)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
