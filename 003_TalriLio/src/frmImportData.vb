' Lets the user import feed data from an XF1 or XML export, or feed prices from one of two CSV
' layouts, and transfer the results to mills chosen in a checked list. The grid has a fixed
' layout: five text columns, then a select-all checkbox column, then one checkbox column per
' checked mill. Row 0 is a frozen header row whose ticks fill whole columns, and feed rows start
' at 1. For XF1/XML, Load fills the grid from an import object, and Accept hands each ticked
' feed/mill pair to that object before running its mapping and import. For CSV, Load parses the
' file into a table, keeps only lines found in the master feedbank and pre-ticks their mills;
' Accept then converts each ticked price and saves it feed by feed. The last used files and the
' price unit are kept as config keys and offered again when a format is chosen.
Imports System.IO

Public Class frmImportData

#Region "Variable Declaration"
    Private moException As PriroZo.cException = Nothing
    ''' <summary>
    ''' Import object for the XF1/XML path. It is declared WithEvents so its progress event reaches
    ''' moImportData_ImportFeedData. Assigning a WithEvents field rewires its handlers, so the new
    ''' instances created by btnLoad_Click and ClearAll still report progress. The mismatch form and
    ''' Accept work on whichever instance is current.
    ''' </summary>
    Private WithEvents moImportData As LanriVex.cImportExportFeeds = Nothing
    Private moImportMatch As DataTable = Nothing
    ''' <summary>
    ''' Holds the text of the most recent failure from ValidateFile, the CSV checks or
    ''' ReadColumnNos_BMPriceImport. The caller shows it after the helper returns False, so a helper
    ''' must set it before returning False on a path that has a message.
    ''' </summary>
    Private msErrorMsg As String = ""
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    ''' <summary>
    ''' Default paths and price unit, read from config keys when a format is chosen and written back
    ''' on a successful Accept. Both CSV layouts read their own config key into the same CSV field,
    ''' so it holds the path for whichever CSV layout was chosen last.
    ''' </summary>
    Private msDefaultXF1MappingFile As String = ""
    Private msDefaultXMLMappingFile As String = ""
    Private msDefaultXF1ImportFile As String = ""
    Private msDefaultXF1PriceFile As String = ""
    Private msDefaultPriceUnit As String = ""
    Private msDefaultXMLImportFile As String = ""
    Private msDefaultCSVImportFile As String = ""

    ''' <summary>
    ''' Rows parsed from the selected CSV file, with string columns Plant, SourceID and Import
    ''' price. Each CSV check builds a new table. Loading into the grid replaces it with a copy
    ''' sorted on SourceID, so later loops over it see sorted order.
    ''' </summary>
    Private moDT_CSVData As DataTable = Nothing

    ''' <summary>
    ''' Master feedbank object, created again on each CSV load. Its FeedsDataTable becomes
    ''' moDT_MasterFeedDetails, and SaveFeedPrice writes prices back through it by feed index. It is
    ''' WithEvents so its status messages reach the status strip.
    ''' </summary>
    Private WithEvents moMasterFeeds As LanriVex.cFeed_Master = Nothing
    Private moDT_MasterFeedDetails As DataTable = Nothing
    ''' <summary>
    ''' Log settings used by the View Log button. Each run that sets up a log replaces it, so the
    ''' button shows the log of the last run that configured one.
    ''' </summary>
    Private moLog As LanriVex.cLogDetails = Nothing
    Private miPriceUnit As Integer
    Private icount As Integer = 0
    ''' <summary>
    ''' Maps a mill name (the list item text, also used as the column header) to the grid index of
    ''' that mill's checkbox column. chklstMills_SelectedIndexChanged keeps it in step as columns
    ''' are added or removed, and SetSelectedMillIDsForCSVImport uses it to find the column for a
    ''' CSV plant.
    ''' </summary>
    Private moDT_MillColumnDetails As DataTable = Nothing
    ''' <summary>
    ''' One row per grid row added from a CSV file, holding SourceID, MillID and the grid row index.
    ''' The loaders use it to skip a source/mill pair that already has a row.
    ''' SetSelectedMillIDsForCSVImport uses it to find the row to tick.
    ''' </summary>
    Private moDT_SourceIDDetails As DataTable = Nothing

    ''' <summary>
    ''' 1-based CSV column numbers for the second CSV layout, read from the column mapping text
    ''' file. Each is reduced by 1 to index the comma-split line.
    ''' </summary>
    Private miColNo_PlantCode As Integer = 0
    Private miColNo_IngCode As Integer = 0
    Private miColNo_Price As Integer = 0

    ''' <summary>
    ''' Mill master table, loaded on the first CheckMillPresent call and kept for the life of the
    ''' form. ClearAll does not reset it.
    ''' </summary>
    Private moData_Mills As DataTable = Nothing

    ''' <summary>
    ''' Names of the fixed grid columns. The CSV table and the SourceID filters reuse the same
    ''' strings as their column names.
    ''' </summary>
    Private Const msCol_SourceID As String = "SourceID"
    Private Const msCol_Plant As String = "Plant"
    Private Const msCol_FeedName As String = "FeedName"
    Private Const msCol_ImportPriceCSV As String = "Import price"

    ''' <summary>
    ''' Positions of the five fixed columns that AddColumnsToGrid adds in this order: 0 SourceID, 1
    ''' Plant, 2 FeedName, 3 Import price, 4 hidden Index. Index 5 is the select-all checkbox column
    ''' added with the first mill, and mill columns start at 6. Reordering the columns in
    ''' AddColumnsToGrid means changing these values as well.
    ''' </summary>
    Private Const miCol1_SourceId As Integer = 0
    Private Const miCol2_Plant As Integer = 1
    Private Const miCol3_FeedName As Integer = 2
    Private Const miCol2_PriceCSV As Integer = 3
    Private Const miCol3_Index As Integer = 4
    Private Const miCol4_All As Integer = 5
    ''' <summary>
    ''' Column count before any mill is chosen. chklstMills_SelectedIndexChanged adds the select-all
    ''' column only when the grid has exactly this many columns.
    ''' </summary>
    Private Const miFixedColCount As Integer = 5
    Private Const miNextColAfterFix As Integer = 6

    Private Const miForm_MinWidth = 630
    Private Const miForm_MinHeight = 655

    ''' <summary>
    ''' Name of the column mapping file for the second CSV layout. It is appended to
    ''' Application.StartupPath, hence the leading backslash.
    ''' </summary>
    Private Const msFileName_BMPriceImport As String = "\ColumnNoMapping_Import_CSV2.txt"

#End Region

#Region "Set Form Properties"

    ''' <summary>
    ''' Window settings, applied once from frmImportData_Load. The icon is taken from the main
    ''' screen form so both windows show the same one.
    ''' </summary>
    Private Sub SetFormProperties()
        Try
            'To handle the snap shot error, do not allow the form to load below the minimum size
            Me.MinimumSize = New Size(miForm_MinWidth, miForm_MinHeight)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.WindowState = FormWindowState.Maximized
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "Initialize Common Objects"
    ''' <summary>
    ''' Creates the error handler, the import object and the general helper. frmImportData_Load
    ''' calls this before its Try block because every other method's Catch calls moException.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException()
        moImportData = New LanriVex.cImportExportFeeds()
        moGlobalGen = New PriroZo.cGlobalGen()
    End Sub
#End Region

#Region "Set Button Status"
    ''' <summary>
    ''' Manage the controls status
    ''' </summary>
    ''' <param name="bSelectImportFile"></param>
    ''' <param name="bSelectMappingFile"></param>
    ''' <param name="bLoadFile"></param>
    ''' <param name="bClearAll"></param>
    ''' <param name="bImportData"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-oct-2011     created
    ''' 09-nov-2011     set the clear all & load button , makes the controls disavle/enable according to format selected 
    ''' </history>
    Private Sub SetButtonStatus(ByVal bSelectImportFile As Boolean, ByVal bSelectMappingFile As Boolean, ByVal bLoadFile As Boolean, _
                ByVal bClearAll As Boolean, ByVal bImportData As Boolean)
        ' The flags do not map one to one to buttons. bSelectMappingFile also drives the price
        ' file button and the price unit combo when XF1 is selected. The mapping button stays off
        ' for plain CSV, or while no import file is shown. The match checkbox follows bImportData
        ' only when an import file is shown; otherwise it is disabled.
        Try
            Me.btnSelectFile.Enabled = bSelectImportFile
            If optXF1.Checked Then
                Me.btnSelectPriceFile.Enabled = bSelectMappingFile
                Me.cboPriceUnit.Enabled = bSelectMappingFile
            Else
            End If
            If optCSV.Checked Then
                Me.btnSelectMappingFile.Enabled = False
            Else
                If Me.lblSelectedFile.Text = "" Then
                    Me.btnSelectMappingFile.Enabled = False
                Else
                    Me.btnSelectMappingFile.Enabled = bSelectMappingFile
                End If
            End If
            Me.btnLoad.Enabled = bLoadFile
            Me.btnClearAll.Enabled = bClearAll
            Me.btnAccept.Enabled = bImportData
            If Me.lblSelectedFile.Text <> "" Then
                Me.chkMatchedWithImportFile.Enabled = bImportData
            Else
                Me.chkMatchedWithImportFile.Enabled = False
            End If

            ' For XF1, a chosen price file is enough to load prices, so Load is switched on here
            ' even when the caller passed bLoadFile False. Example: price file shown, no import
            ' file, and SetButtonStatus(True, True, False, False, False) still leaves Load
            ' enabled.
            If optXF1.Checked Then
                If Me.lblSelectedPricefile.Text <> "" Then
                    Me.btnLoad.Enabled = True
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "Set Color Settings"
    ''' <summary>
    ''' Set the background color of the read only column other than blue
    ''' to grey.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 17-Jan-2011      Created
    ''' </history>
    Private Sub SetColorSettings()
        Dim oColorSetting As New PriroZo.cColorSetting
        Try
            ' Read-only styling is applied first, then the general grid colours. Every method that
            ' fills or extends the grid calls this afterwards.
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(Me.grdFeedsImported)
            oColorSetting.ApplyColorSetting_ForGrid(Me.grdFeedsImported)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
#Region "Add Columns To Grid"
    ''' <summary>
    ''' Adds the fixed columns to the grid according to the format selected.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddColumnsToGrid()
        Dim oCheckColumn As DataGridViewCheckBoxColumn
        Dim oTextColumn As DataGridViewTextBoxColumn = Nothing
        oCheckColumn = Nothing
        Try
            ' Clears every column, mill checkbox columns included. Callers run ClearAll first,
            ' which unchecks the mills and empties the column map; otherwise the mill list and
            ' moDT_MillColumnDetails would describe columns that no longer exist.
            grdFeedsImported.Columns.Clear()

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .HeaderText = GetLangString(9)
                .Name = msCol_SourceID
                .Width = 100
                .ReadOnly = True
            End With
            grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .HeaderText = GetLangString(195)
                .Name = msCol_Plant
                .Width = 100
                .ReadOnly = True
                ' Plant and FeedName are shown only for XF1 and XML. The CSV layouts fill SourceID
                ' and the Import price column instead, and that column is hidden for XF1/XML
                ' below.
                If optXF1.Checked Or optXML.Checked Then
                    .Visible = True
                Else
                    .Visible = False
                End If
            End With
            grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .HeaderText = GetLangString(8)
                .Name = msCol_FeedName
                .Width = 200
                .ReadOnly = True
                If optXF1.Checked Or optXML.Checked Then
                    .Visible = True
                Else
                    .Visible = False
                End If
            End With
            grdFeedsImported.Columns.Add(oTextColumn)
            ' Freezing FeedName keeps it and the columns to its left in place while the mill
            ' columns scroll sideways.
            oTextColumn.Frozen = True
            oTextColumn = Nothing

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .HeaderText = GetLangString(683)
                .Name = msCol_ImportPriceCSV
                .Width = 150
                .ReadOnly = True
                If optXF1.Checked Or optXML.Checked Then
                    .Visible = False
                Else
                    .Visible = True
                End If
            End With
            grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                ' Hidden Index column. btnLoad_Click and the mismatch handler store the feed's
                ' position in the import object here, and btnAccept_Click passes it back to
                ' AddMillToTransferFeed. It must stay at index miCol3_Index.
                .HeaderText = "Index"
                .Width = 50
                .Visible = False
            End With
            grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region
#Region "Select Setup"
    ''' <summary>
    ''' Selects the file by opening a dialog & adds the data to the properties
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-OCT-2011     Created
    ''' </history>
    Private Function SelectSetup() As Boolean
        Dim bStatus As Boolean
        Dim ofiledlg As New OpenFileDialog()
        Dim sFilePath As String = ""
        Dim nDialogResult As Integer
        bStatus = True
        Try

            ' Title and filter follow the selected format. Both CSV layouts accept .CSV and .TXT.
            If optXF1.Checked Then
                ofiledlg.Title() = GetLangString(199)
                ofiledlg.Filter = "XF1 Files(*.XF1)|*.XF1"
            ElseIf optXML.Checked Then
                ofiledlg.Title() = GetLangString(200)
                ofiledlg.Filter = "XML Files(*.XML)|*.XML"
            ElseIf optCSV.Checked Then
                ofiledlg.Title() = GetLangString(684)
                ofiledlg.Filter = "CSV Files|*.CSV;*.TXT"
            ElseIf optCSV_BMPrice.Checked Then
                ofiledlg.Title() = GetLangString(684)
                ofiledlg.Filter = "CSV Files|*.CSV;*.TXT"
            End If

            ' The dialog opens in the folder of the import file currently shown, if there is one.
            ofiledlg.InitialDirectory = GetFolderFromFilePath(Me.lblSelectedFile.Text)
            nDialogResult = ofiledlg.ShowDialog()
            If nDialogResult = Windows.Forms.DialogResult.OK Then
                sFilePath = Path.GetFullPath(ofiledlg.FileName)
                ofiledlg.Dispose()
                ' The extension is checked again because a name typed into the dialog can bypass
                ' the filter. A mismatch makes the function return False, but the path is still
                ' shown below, so the user sees what was picked.
                If optXF1.Checked Then
                    If Path.GetExtension(sFilePath).ToUpper <> ".XF1" Then
                        bStatus = False
                    End If
                ElseIf optXML.Checked Then
                    If Path.GetExtension(sFilePath).ToUpper <> ".XML" Then
                        bStatus = False
                    End If
                ElseIf optCSV.Checked Then
                    If Path.GetExtension(sFilePath).ToUpper <> ".CSV" And _
                        Path.GetExtension(sFilePath).ToUpper <> ".TXT" Then
                        bStatus = False
                    End If
                ElseIf optCSV_BMPrice.Checked Then
                    If Path.GetExtension(sFilePath).ToUpper <> ".CSV" And _
                        Path.GetExtension(sFilePath).ToUpper <> ".TXT" Then
                        bStatus = False
                    End If
                End If
                lblSelectedFile.Text = sFilePath
                ' A valid file enables Load at once for the CSV layouts. XF1/XML also need a
                ' mapping path; without one, Load stays off.
                If bStatus = True Then
                    If optCSV.Checked Or optCSV_BMPrice.Checked Then
                        SetButtonStatus(True, False, True, False, False)
                    Else
                        If lblMappingFile.Text.Trim <> "" Then
                            SetButtonStatus(True, True, True, False, False)
                        Else
                            SetButtonStatus(True, True, False, False, False)
                        End If
                    End If
                Else
                    SetButtonStatus(True, True, False, False, False)
                End If
            Else
                ' Cancelling clears the import file. For plain CSV the mapping label is cleared
                ' too and the mapping button stays off.
                lblSelectedFile.Text = ""
                If Not optCSV.Checked Then
                    SetButtonStatus(True, True, False, False, False)
                Else
                    'For the CSV option no need to select the mapping file
                    lblMappingFile.Text = ""
                    SetButtonStatus(True, False, False, False, False)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally, so the caller gets False only for a wrong
            ' extension. A cancelled dialog returns True with the file label emptied.
            SelectSetup = bStatus
        End Try
    End Function
#End Region
#Region "Select Input File"
    ''' <summary>
    ''' Select the input file.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Create
    ''' 18-Jan-2011  2. Clear the grid inside
    ''' </history>
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Try
            ' The grid is cleared whatever the dialog result, since any rows shown came from the
            ' previous file.
            If SelectSetup() = True Then

            Else
                MessageBox.Show(GetLangString(692), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.grdFeedsImported.Rows.Clear()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Load the Data to the Grid"
    ''' <summary>
    ''' Loads the data to the Grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' 16-Sep-2012     Checks for whether the feed has been imported/created other mapped to mill    
    ''' </history>
    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim nRowsCount As Integer = 1
        Dim nRowIndex As Integer
        Dim sFileName As String
        Dim sFilePath As String
        Dim sMappingFilePath As String = ""
        Dim nGridRowIndex As Integer = 0
        Try
            ' Plain CSV: parse and validate the file into moDT_CSVData, then match it against the
            ' master feedbank and fill the grid. If parsing fails, Load stays disabled until the
            ' file selection changes.
            If optCSV.Checked Then
                If CheckValidImportCSVFile(lblSelectedFile.Text) = True Then
                    If LoadCSVDataInGrid() = True Then
                        btnClearAll.Enabled = True
                    End If
                Else
                    btnLoad.Enabled = False
                    MessageBox.Show(msErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            ElseIf optCSV_BMPrice.Checked Then
                '03-oct-2013 as per the new user requirement 
                If CheckValidCSVFile_BMPriceImport(lblSelectedFile.Text) = True Then
                    ' Only reached when the file passed CheckValidCSVFile_BMPriceImport, so
                    ' moDT_CSVData already holds plant, code and price taken from the mapped
                    ' columns.
                    If LoadCSVDataInGrid_BMPriceImport() = True Then
                        btnClearAll.Enabled = True
                    End If
                Else
                    btnLoad.Enabled = False
                    MessageBox.Show(msErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                ' XF1/XML with an import file need a mapping file. Without an import file (the
                ' Else below), only prices are read from the XF1 price file.
                If lblSelectedFile.Text <> "" Then
                    If lblMappingFile.Text <> "" Then
                        ' A fresh import object for each load, so matches, mismatches and transfer
                        ' mills from an earlier load do not carry over. It also drops any setting
                        ' made on the old object, such as ChangeIngNameWithImportFile.
                        moImportData = Nothing
                        If moImportData Is Nothing Then
                            moImportData = New LanriVex.cImportExportFeeds
                        End If
                        sFileName = Path.GetFileName(lblSelectedFile.Text)
                        sFilePath = Path.GetDirectoryName(lblSelectedFile.Text)
                        With moImportData
                            .FileNameToImport = sFileName
                            .FilePathToImport = sFilePath

                            ' XF1 prices come from a separate price file. XML prices come from the
                            ' import file itself when chkImportPrice is ticked. In both cases the
                            ' combo index is passed as the pricing unit.
                            If optXF1.Checked Then
                                'XF1: No price
                                .ImportDataSource = LanriVex.mGlobal.ImportExportData.XF1
                                .PriceFileToRead = Me.lblSelectedPricefile.Text
                                .PricingUnit = cboPriceUnit.SelectedIndex
                            Else
                                'XMl: with price
                                .PricingUnit = cboPriceUnit.SelectedIndex
                                .ImportPriceFromXMLFile = chkImportPrice.Checked
                                .ImportDataSource = LanriVex.mGlobal.ImportExportData.XML
                            End If
                            If .ImportFeeds() = True Then
                                grdFeedsImported.Rows.Clear()
                                If .NoOfMatchingFeeds > 0 Then
                                    ' Row 0 is an empty frozen header row whose checkboxes fill
                                    ' whole mill columns (see grdFeedsImported_CellContentClick).
                                    ' Data rows start at 1, and nRowsCount tracks the next one.
                                    nGridRowIndex = Me.grdFeedsImported.Rows.Add()
                                    grdFeedsImported.Rows(nGridRowIndex).Frozen = True
                                    For nRowIndex = 0 To .NoOfMatchingFeeds - 1

                                        grdFeedsImported.Rows.Add()
                                        grdFeedsImported.Rows(nRowsCount).Cells(miCol1_SourceId).Value = .FeedSourceID(nRowIndex, True)
                                        grdFeedsImported.Rows(nRowsCount).Cells(miCol2_Plant).Value = .PlantCode(nRowIndex, True)
                                        grdFeedsImported.Rows(nRowsCount).Cells(miCol3_FeedName).Value = .FeedName(nRowIndex, True)

                                        ' Index is the grid row minus 1, which equals nRowIndex.
                                        ' Example: the first matching feed goes to row 1 with
                                        ' Index 0, and the tenth to row 10 with Index 9.
                                        ' btnAccept_Click reads this value to identify the feed in
                                        ' the import object.
                                        grdFeedsImported.Rows(nRowsCount).Cells(miCol3_Index).Value = grdFeedsImported.Rows(nRowsCount).Index - 1

                                        nRowsCount = nRowsCount + 1

                                    Next
                                End If
                                ' The mismatch link lets unmatched feeds be resolved in
                                ' frmMissingFeeds and added to the grid before Accept.
                                If .NoOfMisMatchingFeeds > 0 Then
                                    Me.lnklblMissMatch.Visible = True
                                Else
                                    Me.lnklblMissMatch.Visible = False
                                End If

                                SetColorSettings()
                                ' Duplicate mismatches are reported as information only; the grid
                                ' stays filled.
                                If moImportData.DuplicateMisMatchFound Then
                                    MessageBox.Show(moImportData.DuplicateMisMatchFeedMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                MessageBox.Show(.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End With

                    Else
                        MessageBox.Show(GetLangString(274), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' Price-only path with no import file. The import object reads prices from the
                    ' XF1 price file and reports its matching feeds the same way as a full import.
                    moImportData = Nothing
                    If moImportData Is Nothing Then
                        moImportData = New LanriVex.cImportExportFeeds
                    End If
                    With moImportData
                        If optXF1.Checked Then
                            'XF1: No price
                            .ImportDataSource = LanriVex.mGlobal.ImportExportData.XF1
                            .PriceFileToRead = Me.lblSelectedPricefile.Text
                            .PricingUnit = cboPriceUnit.SelectedIndex

                        End If

                        If .ImportFeedPrices() = True Then
                            grdFeedsImported.Rows.Clear()
                            If .NoOfMatchingFeeds > 0 Then
                                nGridRowIndex = Me.grdFeedsImported.Rows.Add()
                                grdFeedsImported.Rows(nGridRowIndex).Frozen = True
                                For nRowIndex = 0 To .NoOfMatchingFeeds - 1
                                    grdFeedsImported.Rows.Add()
                                    grdFeedsImported.Rows(nRowsCount).Cells(miCol1_SourceId).Value = .FeedSourceID(nRowIndex, True)
                                    grdFeedsImported.Rows(nRowsCount).Cells(miCol2_Plant).Value = .PlantCode(nRowIndex, True)
                                    grdFeedsImported.Rows(nRowsCount).Cells(miCol3_FeedName).Value = .FeedName(nRowIndex, True)

                                    grdFeedsImported.Rows(nRowsCount).Cells(miCol3_Index).Value = grdFeedsImported.Rows(nRowsCount).Index - 1
                                    nRowsCount = nRowsCount + 1
                                Next
                            End If
                            SetColorSettings()
                        Else
                            MessageBox.Show(.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End With
                End If


                ' After any XF1/XML load, Accept stays disabled until a mill cell is ticked, and
                ' Clear All becomes available.
                Me.SetButtonStatus(True, True, False, True, False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
#Region "Check/Uncheck the CheckBox"
    ''' <summary>
    ''' Check/Uncheck all the checkboxes on selecting the first checkboxin the row.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' 16-Sep-2012     Checks for whether the feed has been imported/created other mapped to mill    
    ''' </history>
    Private Sub grdFeedsImported_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedsImported.CellContentClick
        Dim bAllCheck As Boolean = False
        Try
            ' EditedFormattedValue is read instead of Value because the checkbox click is not
            ' committed yet, so Value still holds the state from before the click.
            If e.RowIndex = 0 Then
                ' Header row, select-all column: its state is copied to every mill column in every
                ' row, row 0 included. Ticking enables Accept; unticking disables it, since
                ' nothing is left ticked.
                If e.ColumnIndex = miCol4_All Then
                    If Me.grdFeedsImported.Rows(0).Cells(miCol4_All).EditedFormattedValue = True Then
                        For nCol = miCol4_All To Me.grdFeedsImported.Columns.Count - 1

                            grdFeedsImported.Rows(0).Cells(nCol).Value = True
                            For nRowIndex = 0 To Me.grdFeedsImported.Rows.Count - 1
                                grdFeedsImported.Rows(nRowIndex).Cells(nCol).Value = True
                                SetButtonStatus(True, True, False, True, True)
                            Next
                        Next
                    Else
                        For col = miCol4_All To Me.grdFeedsImported.Columns.Count - 1

                            grdFeedsImported.Rows(0).Cells(col).Value = False
                            For nRowIndex = 0 To Me.grdFeedsImported.Rows.Count - 1
                                grdFeedsImported.Rows(nRowIndex).Cells(col).Value = False
                                SetButtonStatus(True, True, False, True, False)
                            Next
                        Next

                    End If
                Else

                    ' Header row, one mill column: that checkbox is copied down the whole column.
                    ' After an untick, Accept stays on only if some other mill cell is still
                    ' ticked.
                    If Me.grdFeedsImported.Rows(0).Cells(e.ColumnIndex).EditedFormattedValue = True Then
                        For nRowIndex = 0 To Me.grdFeedsImported.Rows.Count - 1
                            grdFeedsImported.Rows(nRowIndex).Cells(e.ColumnIndex).Value = True
                            SetButtonStatus(True, True, False, True, True)
                        Next
                    Else
                        For nRowIndex = 0 To Me.grdFeedsImported.Rows.Count - 1
                            grdFeedsImported.Rows(nRowIndex).Cells(e.ColumnIndex).Value = False
                        Next
                        SetButtonStatus(True, True, False, True, Me.CheckAnyOtherMillSelected)
                    End If
                End If
            ElseIf e.RowIndex >= 1 Then
                ' Data row, select-all column: every mill column in the clicked row is ticked or
                ' unticked.
                If e.ColumnIndex = miCol4_All Then
                    If Me.grdFeedsImported.CurrentRow.Cells(miCol4_All).EditedFormattedValue = True Then
                        For nCol = miCol4_All To Me.grdFeedsImported.Columns.Count - 1

                            grdFeedsImported.CurrentRow.Cells(nCol).Value = True

                            SetButtonStatus(True, True, False, True, True)
                        Next
                    Else
                        For nCol = miCol4_All To Me.grdFeedsImported.Columns.Count - 1

                            grdFeedsImported.CurrentRow.Cells(nCol).Value = False

                        Next
                        SetButtonStatus(True, True, False, True, Me.CheckAnyOtherMillSelected)
                    End If

                ElseIf e.ColumnIndex > miCol4_All Then
                    ' Data row, single mill cell: the cell itself already toggles, so only the
                    ' Accept state is worked out again.
                    If Me.grdFeedsImported.CurrentRow.Cells(e.ColumnIndex).EditedFormattedValue = True Then
                        SetButtonStatus(True, True, False, True, True)
                    Else
                        SetButtonStatus(True, True, False, True, Me.CheckAnyOtherMillSelected)
                    End If
                End If
            End If
            ' Any change of ticks disables View Log, since the log shown would belong to an
            ' earlier run.
            btnViewLog.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
#Region "Check Is any other mill selected"

    ''' <summary>
    ''' Check is any other mill selected.if not mil is selected then the gray buttons will enable
    ''' </summary>
    ''' <param name="iRowIndexToCheck">it check all the rows if value is 0</param>
    ''' <param name="iColIndexToCheck">it check all the Cols if value is 0</param>
    ''' <returns></returns> 
    ''' <remarks></remarks> 
    ''' <history> 
    '''      1-OCT-2012      Created 
    ''' </history>
    Private Function CheckAnyOtherMillSelected(Optional ByVal iRowIndexToCheck As Integer = 0, Optional ByVal iColIndexToCheck As Integer = 0) As Boolean
        Dim bFlag As Boolean = False
        Dim bOtherMillSelected As Boolean = False
        Dim iTotalRow As Integer = 0
        Dim iTotalCol As Integer = 0
        Dim iRowIndex As Integer
        Dim iColIndex As Integer
        Try
            ' With the default 0 arguments, the scan covers data rows 1 to the last and columns
            ' from the select-all column to the last, and stops at the first ticked cell. Example:
            ' three data rows, mills at columns 6 and 7, and only row 2 column 7 ticked. The scan
            ' checks row 1 columns 5 to 7, then row 2 columns 5 to 7, and returns True.
            If iRowIndexToCheck = 0 Then
                iRowIndexToCheck = 1
                iTotalRow = Me.grdFeedsImported.RowCount - 1
            End If
            If iColIndexToCheck = 0 Then
                iColIndexToCheck = miCol4_All
                iTotalCol = Me.grdFeedsImported.ColumnCount - 1
            End If
            For iRowIndex = iRowIndexToCheck To iTotalRow
                For iColIndex = iColIndexToCheck To iTotalCol
                    ' EditedFormattedValue also counts a click still being committed, which
                    ' matters when this is called from the content click handler.
                    If Me.grdFeedsImported.Rows(iRowIndex).Cells(iColIndex).EditedFormattedValue = True Then
                        bOtherMillSelected = True
                        bFlag = True
                        Exit For
                    End If
                Next
                If bOtherMillSelected Then
                    Exit For
                End If

            Next
        Catch ex As Exception
            bFlag = False
            moException.HandleException(ex)
        Finally
            CheckAnyOtherMillSelected = bFlag
        End Try
    End Function
#End Region

#Region "Form Load Related Code"
    ''' <summary>
    ''' Code to be performed on form load.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Sub frmImportData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created outside the Try so the Catch below has a handler to call.
        InitializeCommonObjects()
        Try
            SetFormProperties()
            ' The mill list is filled before the grid columns exist. Mill columns are added only
            ' later, as mills get checked.
            FillMills(chklstMills, Nothing)
            AddColumnsToGrid()
            FillPricingUnit()
            LoadFromLangFile()
            Me.lblDisplayDate.Text = Date.Now
            Me.lnklblMissMatch.Visible = False
            SetButtonStatus(True, True, False, False, False)
            ' A stored default path is shown only if the file still exists; otherwise the label is
            ' left empty and Load stays disabled.
            GetKeyValueFromConfig("DefaultXF1MappingFile", msDefaultXF1MappingFile)
            GetKeyValueFromConfig("DefaultXMLMappingFile", msDefaultXMLMappingFile)
            If optXF1.Checked = True Then
                If File.Exists(msDefaultXF1MappingFile) Then
                    lblMappingFile.Text = msDefaultXF1MappingFile
                Else lblMappingFile.Text = ""
                End If
            Else
                If File.Exists(msDefaultXMLMappingFile) Then
                    lblMappingFile.Text = msDefaultXMLMappingFile
                Else lblMappingFile.Text = ""
                End If
            End If
            If optXF1.Checked = True Then
                GetKeyValueFromConfig("DefaultXF1ImportFile", msDefaultXF1ImportFile)
                If File.Exists(msDefaultXF1ImportFile) Then
                    lblSelectedFile.Text = msDefaultXF1ImportFile
                Else lblSelectedFile.Text = ""
                End If

                GetKeyValueFromConfig("DefaultXF1PriceFile", msDefaultXF1PriceFile)
                GetKeyValueFromConfig("DefaultPriceUnit", msDefaultPriceUnit)
                If File.Exists(msDefaultXF1PriceFile) Then
                    lblSelectedPricefile.Text = msDefaultXF1PriceFile
                Else lblSelectedPricefile.Text = ""
                End If

                If msDefaultPriceUnit <> "" Then
                    cboPriceUnit.Text = msDefaultPriceUnit
                End If
                ' For XF1, Load is enabled when the stored import path is non-empty together with
                ' a stored mapping or price path. Only non-empty text is tested here, not whether
                ' the files exist.
                If msDefaultXF1ImportFile.Trim <> "" Then
                    If msDefaultXF1MappingFile.Trim <> "" Then
                        SetButtonStatus(True, True, True, False, False)
                    ElseIf msDefaultXF1PriceFile <> "" Then
                        SetButtonStatus(True, True, True, False, False)
                    Else
                        SetButtonStatus(True, True, False, False, False)
                    End If
                End If

            Else
                GetKeyValueFromConfig("DefaultXMLImportFile", msDefaultXMLImportFile)
                If File.Exists(msDefaultXMLImportFile) Then lblSelectedFile.Text = msDefaultXMLImportFile Else lblSelectedFile.Text = ""

            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


#End Region
#Region "Display Feed Name"
    ''' <summary>
    ''' Display the results while adding feeds.
    ''' </summary>
    ''' <param name="sFeed">The name of the feed being imported.</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Sub moImportData_ImportFeedData(ByVal sFeed As String) Handles moImportData.ImportFeedData
        ' Raised by the import object for each feed. Refresh plus DoEvents repaints the status
        ' strip during a long import on the UI thread. DoEvents also lets other queued UI events
        ' run in the meantime.
        lblStatus.Text = sFeed
        oStatusStrip.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region
#Region "Show Selected Mills"
    ''' <summary>
    ''' Adds/Removes columns in the grid on the basis of the mill selected.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Sub chklstMills_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklstMills.SelectedIndexChanged
        Dim bIsMillAdded As Boolean = True
        Dim nMillCheckedState As CheckState
        Dim nMillSelectedIndex As Integer
        Dim nColCount As Integer
        Dim moNewColumn As DataGridViewCheckBoxColumn = Nothing
        Dim oNewrow As DataRow = Nothing
        Dim smillId As String = ""
        Dim dr() As DataRow = Nothing
        Try
            ' The column map is created on the first mill change, before any column work.
            If moDT_MillColumnDetails Is Nothing Then
                moDT_MillColumnDetails = New DataTable
                moDT_MillColumnDetails.Columns.Add("MillID", Type.GetType("System.String"))
                moDT_MillColumnDetails.Columns.Add("ColumnIndex", Type.GetType("System.Int16"))
            Else
            End If
            ' Acts on the item under the selection. Its check state decides whether a column is
            ' added or removed.
            If chklstMills.SelectedIndex <> -1 Then
                nMillSelectedIndex = chklstMills.SelectedIndex
                nMillCheckedState = chklstMills.GetItemCheckState(nMillSelectedIndex)
                If nMillCheckedState = CheckState.Checked Then
                    ' A mill is matched to a column by header text, so mill names must be unique
                    ' and must not equal a fixed column header.
                    For columnCount = 0 To grdFeedsImported.Columns.Count - 1
                        If grdFeedsImported.Columns(columnCount).HeaderText = chklstMills.Items(nMillSelectedIndex) Then
                            bIsMillAdded = False
                        End If
                    Next
                    If bIsMillAdded = True Then
                        ' The select-all column goes in before the first mill column, so mill
                        ' columns start at miNextColAfterFix.
                        If grdFeedsImported.Columns.Count = miFixedColCount Then
                            moNewColumn = New DataGridViewCheckBoxColumn()
                            With moNewColumn
                                .HeaderText = GetLangString(100)
                                .Width = 50
                            End With
                            grdFeedsImported.Columns.Add(moNewColumn)
                            moNewColumn = Nothing
                        End If
                        moNewColumn = New DataGridViewCheckBoxColumn()
                        With moNewColumn
                            ' The header is the mill name. btnAccept_Click and
                            ' ImportPriceUsingCSVFile read it back as the mill id when saving.
                            .HeaderText = chklstMills.Items(nMillSelectedIndex)
                            .Name = msCol_SourceID
                            .Width = 50
                        End With
                        grdFeedsImported.Columns.Add(moNewColumn)
                        moNewColumn = Nothing
                        '//-----------------------------------------
                        '// Add rows to the moDT_MillColumnDetails.
                        '//-----------------------------------------
                        oNewrow = moDT_MillColumnDetails.NewRow
                        oNewrow.Item("MillID") = chklstMills.Items(nMillSelectedIndex)
                        ' The column was just appended, so its index is ColumnCount minus 1.
                        ' Example: with the select-all column at 5 and one mill at 6, the next
                        ' mill is recorded as 7.
                        oNewrow.Item("ColumnIndex") = grdFeedsImported.ColumnCount - 1
                        moDT_MillColumnDetails.Rows.Add(oNewrow)
                        bIsMillAdded = False
                    End If
                    '//-----------------------------------------------------------
                    '//Set the check status of the mill when ever it is selected.
                    '//-----------------------------------------------------------
                    chklstMills.SetItemCheckState(nMillSelectedIndex, CheckState.Checked)
                Else
                    ' Unchecking removes the column whose header is the mill name. nColCount keeps
                    ' the removed index for the shift below.
                    For nColCount = 0 To grdFeedsImported.Columns.Count - 1
                        If grdFeedsImported.Columns(nColCount).HeaderText = chklstMills.Items(nMillSelectedIndex) Then
                            grdFeedsImported.Columns.RemoveAt(nColCount)
                            chklstMills.SetItemCheckState(nMillSelectedIndex, CheckState.Unchecked)
                            Exit For
                        End If
                    Next
                    ' The mill's entry in the column map is found by name and deleted.
                    ' AcceptChanges makes the deletion final before the loop below reads the rows.
                    smillId = "MillID=" & moGlobalGen.QuotedString(chklstMills.Items(nMillSelectedIndex), False)
                    '//getting all the rows in the dr with that millID
                    dr = moDT_MillColumnDetails.Select(smillId)
                    If Not dr Is Nothing Then
                        If dr.Length > 0 Then
                            dr(0).Delete()
                        End If
                    End If
                    moDT_MillColumnDetails.AcceptChanges()
                    '//--------------------------------------------------------------------------------------------------------------------
                    '// Decrement the column index in the moDT_MillColumnDetails for all the columns greater than the one currently selected.
                    '//--------------------------------------------------------------------------------------------------------------------
                    For Each oMillRow As DataRow In moDT_MillColumnDetails.Rows
                        ' Example: mills A, B and C at columns 6, 7 and 8. Unchecking B removes
                        ' column 7, C's entry drops from 8 to 7, and A stays at 6.
                        If moGlobalGen.CInt1("" & oMillRow.Item("ColumnIndex")) > nColCount Then
                            oMillRow.Item("ColumnIndex") = moGlobalGen.CInt1("" & oMillRow.Item("ColumnIndex")) - 1
                        End If
                    Next
                End If
            End If
            moDT_MillColumnDetails.AcceptChanges()
            ' For the CSV layouts the mill ticks are worked out again at once, so a newly checked
            ' mill is pre-ticked on the rows whose CSV line names it.
            If optCSV.Checked Or optCSV_BMPrice.Checked Then
                SetSelectedMillIDsForCSVImport()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            dr = Nothing
            oNewrow = Nothing
        End Try
    End Sub

#End Region
#Region "Validate Input File"
    ''' <summary>
    ''' Check if both file and mapping table are selected,open the file to validate file path & mapping table code.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Function ValidateFile() As Boolean
        Dim bStatus As Boolean = False
        Try
            ' An import path must point to an existing file. XF1/XML also need an existing mapping
            ' file; the CSV layouts need nothing more. With no import file, the check passes only
            ' for XF1 with a price file, which is the price-only case.
            If Not lblSelectedFile.Text = "" Then
                If File.Exists(lblSelectedFile.Text) Then
                    If optXF1.Checked Or optXML.Checked Then
                        If Not lblMappingFile.Text = "" Then
                            If File.Exists(lblMappingFile.Text) Then
                                bStatus = True
                            Else
                                bStatus = False
                                msErrorMsg = GetLangString(373) & lblMappingFile.Text
                            End If
                        Else
                            bStatus = False
                            msErrorMsg = GetLangString(274)
                        End If

                    Else
                        bStatus = True
                    End If
                Else
                    bStatus = False
                    msErrorMsg = GetLangString(374) & lblSelectedFile.Text

                End If
            Else
                ' Price-only case: only a non-empty price path is required here, not that the file
                ' exists.
                If lblSelectedPricefile.Text <> "" And optXF1.Checked Then
                    bStatus = True
                Else
                    bStatus = False
                    msErrorMsg = GetLangString(211)

                End If

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ValidateFile = bStatus
        End Try
    End Function
#End Region
#Region "Import Feeds"
    ''' <summary>
    ''' Import the selected file to the selected Mills.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim bStatus As Boolean = True
        Dim nCurrentRowIndex() As Integer
        Dim nColCount As Integer
        Dim nFeedIndex As Integer
        Dim nRowIndex As Integer
        Dim sFeedSourceId As String = ""
        Dim nMillId As Integer
        Dim bRowHasNoMatch As Boolean = False
        Dim nRowCount As Integer = 0

        Try
            btnViewLog.Enabled = False
            btnViewLog.Visible = False
            If optCSV.Checked Or optCSV_BMPrice.Checked Then
                ImportPriceUsingCSVFile()
            Else
                If ValidateFile() = True Then
                    ' Defaults are saved only after validation passes, so the config keeps the
                    ' last set of files that was actually accepted.
                    moImportData.FilePathToImport = Me.lblSelectedFile.Text
                    If optXF1.Checked Then
                        SaveKeyToConfig("DefaultXF1MappingFile", Me.lblMappingFile.Text)
                        msDefaultXF1MappingFile = Me.lblMappingFile.Text
                    Else
                        SaveKeyToConfig("DefaultXMLMappingFile", Me.lblMappingFile.Text)
                        msDefaultXMLMappingFile = Me.lblMappingFile.Text
                    End If
                    If optXF1.Checked = True Then
                        SaveKeyToConfig("DefaultXF1ImportFile", Me.lblSelectedFile.Text)
                        msDefaultXF1ImportFile = Me.lblSelectedFile.Text

                        SaveKeyToConfig("DefaultXF1PriceFile", Me.lblSelectedPricefile.Text)
                        msDefaultXF1PriceFile = Me.lblSelectedPricefile.Text

                        SaveKeyToConfig("DefaultPriceUnit", cboPriceUnit.Text)
                        msDefaultPriceUnit = Me.cboPriceUnit.Text

                    Else
                        SaveKeyToConfig("DefaultXMLImportFile", Me.lblSelectedFile.Text)
                        msDefaultXMLImportFile = Me.lblSelectedFile.Text
                    End If

                    ' A checkbox still in edit mode is committed first, so the loops below see the
                    ' last click.
                    If Me.grdFeedsImported.CurrentCell.IsInEditMode = True Then
                        Me.grdFeedsImported.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
                        Me.grdFeedsImported.EndEdit()
                    End If
                    ' One slot per grid row plus one, all set to -1. It is filled from the front
                    ' with the indices of grid rows whose transfer failed.
                    ReDim nCurrentRowIndex(grdFeedsImported.Rows.Count)
                    For nRowIndex = 0 To nCurrentRowIndex.Length - 1
                        nCurrentRowIndex(nRowIndex) = -1
                    Next

                    For nRowIndex = 1 To grdFeedsImported.RowCount - 1
                        ' Rows added from the mismatch form carry the Tag "NM"; rows from a load
                        ' have no tag. The tag decides the third argument passed to
                        ' AddMillToTransferFeed.
                        sFeedSourceId = Convert.ToString(grdFeedsImported.Rows(nRowIndex).Tag)
                        For nColCount = miCol4_All + 1 To grdFeedsImported.ColumnCount - 1
                            If grdFeedsImported.Rows(nRowIndex).Cells(nColCount).EditedFormattedValue = True Then
                                ' The hidden Index column holds the feed's position in the import
                                ' object's list. It is passed as the first argument, and the mill
                                ' name comes from the column header.
                                nFeedIndex = grdFeedsImported.Rows(nRowIndex).Cells(miCol3_Index).EditedFormattedValue
                                nMillId = moGlobalGen.CInt1(nFeedIndex)
                                If sFeedSourceId = "" Then
                                    bStatus = moImportData.AddMillToTransferFeed(nMillId, grdFeedsImported.Columns(nColCount).HeaderText, False)
                                    ' Only a failed add for an untagged row marks the row. The
                                    ' mismatch link is shown again so that feed can be resolved.
                                    If Not bStatus Then
                                        bRowHasNoMatch = True
                                        Me.lnklblMissMatch.Visible = True
                                        Me.lnklblMissMatch.Enabled = True
                                    End If
                                Else
                                    moImportData.AddMillToTransferFeed(nMillId, grdFeedsImported.Columns(nColCount).HeaderText, True)
                                End If
                            End If
                        Next
                        If bRowHasNoMatch Then
                            nCurrentRowIndex(nRowCount) = nRowIndex
                            nRowCount = nRowCount + 1
                            bRowHasNoMatch = False
                        End If
                    Next
                    If nCurrentRowIndex(0) >= 0 Then
                        ' Failed rows are removed from the bottom up so earlier indices stay
                        ' valid. Example: failures in rows 2 and 5 give [2, 5, -1, …]; row 5 is
                        ' removed first, then row 2.
                        For nRowIndex = nRowCount - 1 To 0 Step -1
                            If nCurrentRowIndex(nRowIndex) >= 0 Then
                                Me.grdFeedsImported.Rows.RemoveAt(nCurrentRowIndex(nRowIndex))
                            End If

                        Next
                    End If

                    ' With an import file, the mapping and import run now. Otherwise only the
                    ' prices already read from the price file are saved.
                    If lblSelectedFile.Text <> "" Then
                        RepeatMapIfContinueProcessOrShowLog()
                    Else
                        If moImportData.SaveImportedFeedPricesOnly = True Then
                        Else

                            SetButtonStatus(True, True, False, True, False)
                            msErrorMsg = moImportData.ErrorMessage
                            ' ShowLog is a shared flag set by the import class. It is reset after
                            ' use, so a later run shows View Log only if it sets the flag again.
                            If LanriVex.cImportExportFeeds.ShowLog Then

                                'msg for from where i am going 
                                moLog = New LanriVex.cLogDetails
                                'appends the log file
                                moLog.AppendToFile = True
                                ' app name 
                                moLog.ApplicationName = "JALNENEX"
                                ' import/export file name 
                                moLog.ImportExportFileName = Me.lblSelectedFile.Text
                                'process type 
                                'using enum 
                                moLog.AppProcessType = LanriVex.cLogDetails.ProcessType.Import
                                'called log file to store 
                                moLog.LogFileName = LanriVex.cInit.ApplicationPath & "\ImportFeeds.Log"
                                btnViewLog.Visible = True
                                btnViewLog.Enabled = True
                                LanriVex.cImportExportFeeds.ShowLog = False
                            End If

                            If msErrorMsg <> "" Then
                                MsgBox(msErrorMsg, vbCritical, gsMessageBox_Title)
                            End If

                        End If
                    End If

                    ' When any row was removed, every header-row tick from the select-all column
                    ' onward is cleared.
                    If nRowCount > 0 Then
                        For nColCount = miCol4_All To grdFeedsImported.ColumnCount - 1
                            If grdFeedsImported.Rows(0).Cells(nColCount).Value = True Then
                                grdFeedsImported.Rows(0).Cells(nColCount).Value = False
                            End If
                        Next
                    End If

                Else
                    MsgBox(msErrorMsg, vbCritical, gsMessageBox_Title)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            nCurrentRowIndex = Nothing
        End Try
    End Sub
#End Region
#Region "Repeat Map For Error"
    ''' <summary>
    ''' Repeat the mapping process if the user clicks the retry button on the error dialog.
    ''' </summary>
    ''' <remarks>Repeats the mapping process if the user selects TRY AGAIN button.
    ''' Creates the error log when data is not accepted.
    ''' </remarks>
    '''  <history>
    ''' 13-Oct-2011     Created
    ''' </history>
    Private Function RepeatMapIfContinueProcessOrShowLog() As Boolean
        Try
            ' The mapping file is handed to the import object just before the run, so a mapping
            ' file changed after Load is still used.
            moImportData.MappingFileName = Me.lblMappingFile.Text
            btnViewLog.Enabled = False
            btnViewLog.Visible = False
            ' The shared option values are reset to 0 before each run, so values left by an
            ' earlier run do not carry into this one.
            LanriVex.cImportExportFeeds.OptionSelected = 0
            LanriVex.cImportExportFeeds.OptionSelectedForNutrientMaxValueMsg = 0

            ' Success and failure both leave Accept disabled and Clear All enabled. On failure,
            ' the error text is shown and the import log is offered when the class flagged one.
            If moImportData.MapBrillComponentsToJALNENEXAndImport = True Then
                SetButtonStatus(True, True, False, True, False)
            Else

                SetButtonStatus(True, True, False, True, False)
                msErrorMsg = moImportData.ErrorMessage
                If LanriVex.cImportExportFeeds.ShowLog Then

                    'msg for from where i am going 
                    moLog = New LanriVex.cLogDetails
                    'appends the log file
                    moLog.AppendToFile = True
                    ' app name 
                    moLog.ApplicationName = "JALNENEX"
                    ' import/export file name 
                    moLog.ImportExportFileName = Me.lblSelectedFile.Text
                    'process type 
                    'using enum 
                    moLog.AppProcessType = LanriVex.cLogDetails.ProcessType.Import
                    'called log file to store 
                    moLog.LogFileName = LanriVex.cInit.ApplicationPath & "\ImportFeeds.Log"
                    btnViewLog.Visible = True
                    btnViewLog.Enabled = True
                    LanriVex.cImportExportFeeds.ShowLog = False
                End If

                If msErrorMsg <> "" Then
                    MsgBox(msErrorMsg, vbCritical, gsMessageBox_Title)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
#End Region
#Region "Destory Common Objects"
    ''' <summary>
    ''' Dsestroy the defined common objects
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 14-oct-2011    created
    ''' </history>
    Private Sub DestroyCommonObjects()
        Try
            ' Called from FormClosing to drop the form's tables and helper objects.
            If Not moDT_CSVData Is Nothing Then
                moDT_CSVData = Nothing
            End If


            If Not moDT_MasterFeedDetails Is Nothing Then
                moDT_MasterFeedDetails = Nothing
            End If

            If Not moDT_MillColumnDetails Is Nothing Then
                moDT_MillColumnDetails = Nothing
            End If

            If Not moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails = Nothing
            End If

            moException = Nothing
            moImportData = Nothing
            moGlobalGen = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region
#Region "Form Closing Related Code"
    ''' <summary>
    ''' Destory the form related objects
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 14-oct-2011    created
    ''' </history>
    Private Sub frmImportData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Call DestroyCommonObjects()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region
#Region "Display Mis Matched Feeds"
    ''' <summary>
    ''' Display the mismatched feeds
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011    created
    ''' </history>
    Private Sub lnklblMissMatch_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblMissMatch.LinkClicked
        Dim icurrentRowIndex As Integer = 0
        Dim bFlag As Boolean = False
        Dim grdrowindex As Integer = 0
        Dim frm As frmMissingFeeds
        Try
            frm = New frmMissingFeeds
            ' The mismatch form works on the same import object, so mappings made there are read
            ' back here through moImportData.
            frm.ImportData = moImportData

            ShowFormWithProperties(frm, False)
            ' With an empty grid, the header row is added before the first mismatch row, so data
            ' rows stay at index 1 and up.
            If grdFeedsImported.RowCount = 0 Then
                bFlag = True
            End If
            If frm.ActiveteImport = True Then
                For icurrentRowIndex = 0 To Me.moImportData.NoOfMisMatchingFeeds - 1
                    If moImportData.IsFeedNameAssignedToMisMatchCol(icurrentRowIndex, False) = True Then

                        If bFlag = True Then
                            grdrowindex = Me.grdFeedsImported.Rows.Add()
                            bFlag = False
                        End If
                        ' A feed already in the grid is updated in place, with grdrowindex set by
                        ' reference. Otherwise a new row tagged "NM" is added, and btnAccept_Click
                        ' treats it as a resolved mismatch.
                        If CheckIsMisMatchFeedAdded(moImportData.FeedSourceID(icurrentRowIndex, False), grdrowindex) = False Then
                            grdrowindex = Me.grdFeedsImported.Rows.Add()
                            grdFeedsImported.Rows(grdrowindex).Cells(miCol1_SourceId).Value = moImportData.FeedSourceID(icurrentRowIndex, False)
                            grdFeedsImported.Rows(grdrowindex).Tag = "NM" 'No Match
                        End If
                        grdFeedsImported.Rows(grdrowindex).Cells(miCol2_Plant).Value = moImportData.PlantCode(icurrentRowIndex, False)
                        grdFeedsImported.Rows(grdrowindex).Cells(miCol3_FeedName).Value = moImportData.FeedName(icurrentRowIndex, False)
                        ' Here Index comes from the import object's FeedIndex for the mismatch
                        ' entry, not from the row position as in btnLoad_Click.
                        grdFeedsImported.Rows(grdrowindex).Cells(miCol3_Index).Value = moImportData.FeedIndex(icurrentRowIndex, False)
                    End If
                Next
            End If
            ' The link is hidden only when the form reports that the missing feeds are mapped.
            If frm.IsMissingFeedsMapped = True Then
                lnklblMissMatch.Visible = False
            End If
            frm = Nothing
            SetColorSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region
#Region "Check  Is Mis Matched Feed Added"
    '''<summary>
    ''' It is used to Check the Added mis matched feeds are added to the grid or not.
    ''' </summary>
    ''' <param name="sSourceId">source id for the rows</param>
    ''' <param name="iGrdIndex">The cols index for source id </param>
    ''' <returns>returns true if added</returns> 
    ''' <remarks>Check the Added mis matched feeds are added to the grid or not.</remarks>
    '''  <history> 
    ''' 18-oct-2011
    ''' </history>

    Private Function CheckIsMisMatchFeedAdded(ByVal sSourceId As String, ByRef iGrdIndex As Integer) As Boolean
        Dim bFlag As Boolean = False
        Dim iRowIndex As Integer = 0
        Try
            ' Data rows from 1 are scanned, comparing the SourceID column as text. iGrdIndex
            ' changes only on a match, so on False the caller's value is left as it was.
            For iRowIndex = 1 To Me.grdFeedsImported.RowCount - 1
                If Convert.ToString(Me.grdFeedsImported.Rows(iRowIndex).Cells(miCol1_SourceId).Value) = sSourceId Then
                    bFlag = True
                    iGrdIndex = iRowIndex
                    Exit For
                Else
                    bFlag = False
                End If
            Next
        Catch ex As Exception
            bFlag = False
            moException.HandleException(ex)
        Finally
            CheckIsMisMatchFeedAdded = bFlag
        End Try
    End Function

#End Region
#Region "Setect Select Mapping File"
    ''' <summary>
    ''' Selects the mapping file
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011 2. Change filter name 3.Set properties of lblMappingFile.
    ''' </history>
    Private Sub SelectMappingFile()
        Dim ofiledlg As New OpenFileDialog()
        Dim sFilePath As String = ""
        Dim nDialogResult As Integer
        Try
            ' Mapping files use the .FBM extension. Cancelling clears the mapping path and leaves
            ' Load disabled.
            ofiledlg.Filter = "FBM Mapping Files (*.FBM)|*.FBM"
            ofiledlg.InitialDirectory = GetFolderFromFilePath(Me.lblMappingFile.Text)
            nDialogResult = ofiledlg.ShowDialog()
            If nDialogResult = Windows.Forms.DialogResult.OK Then
                sFilePath = Path.GetFullPath(ofiledlg.FileName)
                ofiledlg.Dispose()
                Me.lblMappingFile.Text = sFilePath
                SetButtonStatus(True, True, True, False, False)
            Else
                Me.lblMappingFile.Text = ""
                SetButtonStatus(True, True, False, False, False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Select Mapping File"
    ''' <summary>
    ''' Select the mapping file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011
    ''' </history>
    Private Sub btnSelectMappingFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectMappingFile.Click
        Call SelectMappingFile()
    End Sub

#End Region
#Region "Clear All"
    ''' <summary>
    ''' Clears all the datagrid and mappng file tables and resets the file.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 05-Nov-2011 Set LnkLblMiss Match false
    ''' 30-dec-2014   Now when clikc on clear all It will remove all the checkboxes for mills from grid.
    ''' </history>
    Private Sub ClearAll()
        Dim nCount As Integer = miNextColAfterFix
        Try
            Me.lblSelectedFile.Text = ""
            Me.lblMappingFile.Text = ""
            grdFeedsImported.Rows.Clear()
            ' A new import object drops all loaded results and transfer choices.
            moImportData = New LanriVex.cImportExportFeeds
            '//Decrement the check status of the mill.
            For iMillIndex As Integer = Me.chklstMills.CheckedItems.Count - 1 To 0 Step -1
                ' Checked items are walked from last to first because unchecking an item removes
                ' it from CheckedItems and CheckedIndices; going backwards keeps the remaining
                ' positions valid.
                Dim smill As String = "" & Me.chklstMills.CheckedItems.Item(iMillIndex)

                Me.chklstMills.SetItemCheckState(Me.chklstMills.CheckedIndices.Item(iMillIndex), CheckState.Unchecked)
                '//Remove the mill from the column of the grid.
                For iColIndex As Integer = Me.grdFeedsImported.ColumnCount - 1 To 0 Step -1
                    If Me.grdFeedsImported.Columns(iColIndex).HeaderText = smill Then
                        grdFeedsImported.Columns.RemoveAt(iColIndex)
                        Exit For
                    End If
                Next
                nCount = nCount - 1

            Next
            ' If only the select-all column is left after the fixed ones (six columns), it is
            ' removed too, returning the grid to its five fixed columns.
            If grdFeedsImported.Columns.Count = miCol4_All + 1 Then
                grdFeedsImported.Columns.RemoveAt(miCol4_All)
            End If
            lnklblMissMatch.Visible = False
            lblStatus.Text = ""
            oStatusStrip.Refresh()
            ' The mapping button is turned off here. The radio handlers that call ClearAll set the
            ' final button state afterwards.
            Me.SetButtonStatus(True, False, False, False, False)
            ' The column and source maps are emptied rather than discarded, so their columns
            ' remain for the next use.
            If Not moDT_MillColumnDetails Is Nothing Then
                moDT_MillColumnDetails.Rows.Clear()
            End If
            If Not moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails.Rows.Clear()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region
#Region "Clear All Button"
    ''' <summary>
    ''' Clear All Selected values.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011
    ''' </history>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Call Me.ClearAll()
    End Sub
#End Region
#Region "Grid Cell Enter Related Code"
    ''' <summary>
    ''' Focus the nect cell on enter.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011
    ''' </history>
    Private Sub grdFeedsImported_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedsImported.CellEnter
        ' Tab is sent for read-only columns, so keyboard focus skips on until it reaches an
        ' editable checkbox cell.
        If Me.grdFeedsImported.Columns(e.ColumnIndex).ReadOnly = True Then
            SendKeys.Send("{tab}")
        End If
    End Sub
#End Region
#Region " Grid Sort Related Code"
    ''' <summary>
    ''' Sort the grid data.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 18-oct-2011
    ''' </history>
    Private Sub grdFeedsImported_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles grdFeedsImported.SortCompare
        Try
            ' Any comparison involving row 0 is marked handled with the default SortResult of 0,
            ' so the built-in comparison is not applied to the header row.
            If e.RowIndex1 = 0 Then

                e.Handled = True
            End If
            If e.RowIndex2 = 0 Then

                e.Handled = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "XML Radio Button Changed"
    ''' <summary>
    ''' Handles the check \ not to check event for XML radiobutton
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 25-oct-2011
    ''' </history>
    Private Sub optXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXML.CheckedChanged
        ' CheckedChanged fires for the radio button being unchecked as well as the one being
        ' checked, so ClearAll runs on both. Only the Checked branch rebuilds the columns and
        ' panels.
        Me.lblSelectFile.Text = GetLangString(200)

        ClearAll()
        If optXML.Checked Then
            AddColumnsToGrid()
            Me.pnlImportPrice.Visible = True
            Me.pnlImportPrice.Enabled = True
            Me.pnlImportPrice.Top = Me.pnlPrice.Top
            Me.pnlMill.Top = 141
            Me.chkImportPrice.Checked = False
            Me.pnlPrice.Enabled = False
            Me.pnlPrice.Visible = False
            ' Clearing the combo selection raises cboPriceUnit_SelectedIndexChanged, which clears
            ' the grid rows as well.
            Me.cboPriceUnit.SelectedIndex = -1
            Me.lblSelectedPricefile.Text = ""


            GetKeyValueFromConfig("DefaultXMLImportFile", msDefaultXMLImportFile)
            ' The stored XML import path is shown as stored, without the existence check that
            ' frmImportData_Load applies.
            Me.lblSelectedFile.Text = msDefaultXMLImportFile
            Me.cboPriceUnit.Enabled = False
        End If
        btnViewLog.Visible = False
        Me.chkMatchedWithImportFile.Visible = True

        If optXF1.Checked Then
            Me.lblMappingFile.Text = Me.msDefaultXF1MappingFile
        Else
            Me.lblMappingFile.Text = Me.msDefaultXMLMappingFile
        End If

        If Me.lblMappingFile.Text <> "" And Me.lblSelectedFile.Text <> "" Then
            Me.btnLoad.Enabled = True
        End If
        If Me.lblSelectedFile.Text <> "" And Me.lblMappingFile.Text <> "" Then
            Me.SetButtonStatus(True, True, True, False, False)
        Else
            Me.SetButtonStatus(True, True, False, False, False)
        End If

    End Sub

#End Region
#Region "XF1 Radio Button Changed"
    ''' <summary>
    ''' Handles the check \ not to check event for XF1 radiobutton
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 25-oct-2011
    ''' </history>
    Private Sub optXF1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXF1.CheckedChanged
        ' Same pattern as optXML_CheckedChanged: clear everything, then, for the newly checked
        ' button, rebuild the columns, show the price panel and restore the stored XF1 paths and
        ' price unit.
        Me.lblSelectFile.Text = GetLangString(199)
        ClearAll()

        If optXF1.Checked Then
            AddColumnsToGrid()
            Me.pnlImportPrice.Visible = False
            Me.chkImportPrice.Checked = False
            Me.pnlPrice.Visible = True
            Me.pnlPrice.Enabled = True
            Me.pnlMill.Top = 141
            ' Index 1 is the same default that FillPricingUnit sets. A stored unit text read below
            ' replaces it when present.
            If Me.cboPriceUnit.Items.Count > 0 Then
                Me.cboPriceUnit.SelectedIndex = 1
            End If

            GetKeyValueFromConfig("DefaultXF1ImportFile", msDefaultXF1ImportFile)
            lblSelectedFile.Text = Me.msDefaultXF1ImportFile
            GetKeyValueFromConfig("DefaultXF1MappingFile", msDefaultXF1MappingFile)
            lblSelectedFile.Text = Me.msDefaultXF1ImportFile
            GetKeyValueFromConfig("DefaultXF1PriceFile", msDefaultXF1PriceFile)
            GetKeyValueFromConfig("DefaultPriceUnit", msDefaultPriceUnit)
            Me.lblSelectedPricefile.Text = Me.msDefaultXF1PriceFile
            If msDefaultPriceUnit <> "" Then
                cboPriceUnit.Text = msDefaultPriceUnit
            End If

        End If
        btnViewLog.Visible = False
        Me.chkMatchedWithImportFile.Visible = True

        If optXF1.Checked Then
            Me.lblMappingFile.Text = Me.msDefaultXF1MappingFile
        Else
            Me.lblMappingFile.Text = Me.msDefaultXMLMappingFile
        End If

        ' Load is enabled with an import file plus a mapping file, or with a price file alone,
        ' matching the two XF1 paths in btnLoad_Click.
        If Me.lblSelectedFile.Text <> "" And Me.lblMappingFile.Text <> "" Then
            Me.SetButtonStatus(True, True, True, False, False)
        Else
            If Me.lblSelectedPricefile.Text <> "" Then
                Me.SetButtonStatus(True, True, True, False, False)
            Else
                Me.SetButtonStatus(True, True, False, False, False)
            End If
        End If

    End Sub

#End Region
#Region "Form Resize Related Code"
    ''' <summary>
    ''' Always bring the form in the center of the screen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 28-DEC-2011     Created
    ''' </history>

    Private Sub frmImportData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        StartPosition = FormStartPosition.CenterScreen
    End Sub
#End Region

#Region "Select Price File"
    ''' <summary>
    ''' Selects the price file
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 19-oct-2011  Created
    ''' </history>
    Private Sub btnSelectPriceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPriceFile.Click
        Dim oOpenFiledlg As New OpenFileDialog()
        Dim sFilePath As String = ""
        Dim nDialogResult As Integer
        Try
            ' Price files share the .XF1 extension with XF1 import files.
            oOpenFiledlg.Title() = GetLangString(555)
            oOpenFiledlg.Filter = "XF1 Files(*.XF1)|*.XF1"

            oOpenFiledlg.InitialDirectory = GetFolderFromFilePath(Me.lblSelectedPricefile.Text)
            nDialogResult = oOpenFiledlg.ShowDialog()
            If nDialogResult = Windows.Forms.DialogResult.OK Then
                sFilePath = Path.GetFullPath(oOpenFiledlg.FileName)
                oOpenFiledlg.Dispose()
                Me.lblSelectedPricefile.Text = sFilePath
                ' The flag passed here asks for Load only when a mapping file is shown, but
                ' SetButtonStatus still enables Load for a chosen price file in XF1 mode.
                If Me.lblMappingFile.Text <> "" Then
                    SetButtonStatus(True, True, True, False, False)
                Else
                    SetButtonStatus(True, True, False, False, False)
                End If
            Else
                Me.lblSelectedPricefile.Text = ""
                If Me.lblMappingFile.Text <> "" Then
                    SetButtonStatus(True, True, True, False, False)
                Else
                    SetButtonStatus(True, True, False, False, False)
                End If
            End If
            Me.grdFeedsImported.Rows.Clear()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oOpenFiledlg = Nothing
        End Try
    End Sub

#End Region
#Region "Fill Pricing Unit"
    ''' <summary>
    ''' FUnction to Fill up the Price unit from XML.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 19-oct-2011
    ''' 17-Jan-2011     Added Default selection of UK
    ''' </history>
    Private Sub FillPricingUnit()

        Try
            ' Item order matters: SaveFeedPrice passes the selected index straight to
            ' ConvertImportedPrice as the pricing unit, so reordering these items changes which
            ' conversion is applied.
            Me.cboPriceUnit.Items.Clear()

            Me.cboPriceUnit.Items.Add(GetLangString(557)) '$ / lb
            Me.cboPriceUnit.Items.Add(GetLangString(558)) '$ / 100 lb
            Me.cboPriceUnit.Items.Add(GetLangString(559)) '$ / US ton
            Me.cboPriceUnit.Items.Add(GetLangString(560)) '$ / kg
            Me.cboPriceUnit.Items.Add(GetLangString(561)) '$ / 100 kg
            Me.cboPriceUnit.Items.Add(GetLangString(562)) '$ / metric ton

            ' Setting the index raises cboPriceUnit_SelectedIndexChanged, which clears the grid
            ' rows.
            Me.cboPriceUnit.SelectedIndex = 1
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
#Region "Import Price From XML FILE"
    ''' <summary>
    ''' It imports the Price from XML file or not according to this,
    ''' the price unit are enable or disable.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history> 
    ''' 19-oct-2011 3.Set Words.
    ''' </history>
    Private Sub chkImportPrice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImportPrice.CheckedChanged
        ' For XML, the unit combo is usable only when prices are imported from the file. Unticking
        ' clears the selection, which also clears the grid through
        ' cboPriceUnit_SelectedIndexChanged.
        If chkImportPrice.Checked Then
            Me.cboPriceUnit.Enabled = True
            If Me.cboPriceUnit.Items.Count > 0 Then
                Me.cboPriceUnit.SelectedIndex = 1
            End If
        Else
            Me.cboPriceUnit.Enabled = False
            Me.cboPriceUnit.SelectedIndex = -1

        End If
    End Sub

#End Region

#Region "Change Ingredient Name With Importfile"
    ''' <summary>
    ''' This subroutine Change "moImportData.ChangeIngNameWithImportFile " 
    ''' as per checked state of chkMatchedWithImportFile(Checkbox) 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history> 
    '''  21-Dec-2011     Created
    ''' </history>
    Private Sub chkMatchedWithImportFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMatchedWithImportFile.Click
        Try
            ' The property is the inverse of the box: ticked means names are not changed. It is
            ' set only on the current import object, which btnLoad_Click and ClearAll replace.
            If chkMatchedWithImportFile.Checked Then
                moImportData.ChangeIngNameWithImportFile = False
            Else
                moImportData.ChangeIngNameWithImportFile = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Handles the check  event for CSV radiobutton
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks> 1. _MiddleBarPrice.csv
    ''' <history>
    ''' 21-May-11     Created
    ''' 18-oct-2011   Set the captions as global property
    ''' 02-nov-2011  Enable the load button 
    ''' </history>
    Private Sub optCSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCSV.CheckedChanged
        ' Sets up the plain CSV layout: price column shown, plant and feed name hidden, no mapping
        ' file, and the match checkbox hidden.
        Me.lblSelectFile.Text = GetLangString(684) ' "Select CSV file"
        ClearAll()


        If optCSV.Checked Then
            AddColumnsToGrid()
            Me.pnlImportPrice.Visible = False
            Me.chkImportPrice.Checked = False
            Me.pnlPrice.Visible = True
            Me.pnlPrice.Enabled = True
            Me.pnlMill.Top = Me.pnlPrice.Top

            Me.cboPriceUnit.Enabled = True
            If Me.cboPriceUnit.Items.Count > 0 Then
                Me.cboPriceUnit.SelectedIndex = 1
            End If
            btnViewLog.Visible = True
            Call SetButtonStatus(True, False, False, False, False)


            ' The stored CSV path is reused only if the file still exists, and then Load is
            ' enabled directly.
            GetKeyValueFromConfig("DefaultCSVImportFile", msDefaultCSVImportFile)
            If File.Exists(msDefaultCSVImportFile) = True Then
                lblSelectedFile.Text = msDefaultCSVImportFile
                btnLoad.Enabled = True
            Else

                lblSelectedFile.Text = ""
            End If

            GetKeyValueFromConfig("DefaultPriceUnit", msDefaultPriceUnit)
            If msDefaultPriceUnit <> "" Then
                cboPriceUnit.Text = msDefaultPriceUnit
            End If
            btnViewLog.Enabled = False
            Me.chkMatchedWithImportFile.Visible = False
        End If

    End Sub
#Region "Load CSV File Data in Grid"
    ''' <summary>
    ''' It checks wheter CSV FIle is valid or not.
    ''' </summary>
    ''' <param name="sFilePath">File path of the file results true if valid else false</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                31-Jan-2012
    '''       01-Jan-2012            set msErrorMsg for not valid CSV files
    ''' </history>
    Private Function CheckValidImportCSVFile(ByVal sFilePath As String) As Boolean
        Dim bIsDataPresent As Boolean = False
        Dim bIsProperCSVFile As Boolean = True
        Dim sPath As StreamReader = Nothing
        Dim smessage As String = ""
        Dim sImportFileName As String = ""
        Dim nHasStartingQuote As Boolean = False
        Dim sLine() As String
        Dim oNewRow As DataRow
        Try
            If Not sFilePath = "" Then
                ' Only .CSV and .TXT files are parsed; any other extension returns False.
                If Path.GetExtension(sFilePath).ToUpper = ".CSV" Or Path.GetExtension(sFilePath).ToUpper = ".TXT" Then
                    moDT_CSVData = New DataTable
                    moDT_CSVData.Columns.Add(msCol_Plant, Type.GetType("System.String"))
                    moDT_CSVData.Columns.Add(msCol_SourceID, Type.GetType("System.String"))
                    moDT_CSVData.Columns.Add(msCol_ImportPriceCSV, Type.GetType("System.String"))
                    ' A file that cannot be opened for reading is reported as in use; see
                    ' IsFileLocked.
                    If IsFileLocked(sFilePath) = False Then
                        sPath = New StreamReader(sFilePath)
                        ' Each non-empty line must have exactly three comma fields: plant, source
                        ' id and price. The first line that differs stops reading and fails the
                        ' whole file, and a line with an empty plant is skipped. Example:
                        ' P1,F100,12.5 becomes one row; P1,F100 fails the file.
                        Do While sPath.Peek <> -1

                            smessage = sPath.ReadLine
                            'Checks whether the data is valid CSV file or not;
                            'the condition on sline avoids an Object reference not set to an instance of an object error
                            bIsDataPresent = False
                            If Not smessage = "" Then
                                sLine = smessage.Split(",")
                                If sLine.Length = 3 Then
                                    If sLine(0).Length > 0 Then
                                        bIsDataPresent = True
                                    End If
                                Else
                                    bIsDataPresent = False
                                    bIsProperCSVFile = False
                                    msErrorMsg = GetLangString(692) & ":-" & sFilePath
                                    Exit Do
                                End If
                                If bIsDataPresent Then
                                    ' A source id field containing a double quote loses its first
                                    ' and last characters, so a quoted F100 becomes F100.
                                    If sLine(1).Contains(Chr(34)) Then
                                        nHasStartingQuote = True
                                    Else
                                        nHasStartingQuote = False
                                    End If
                                    If nHasStartingQuote Then
                                        sLine(1) = sLine(1).Remove(sLine(1).Length - 1)
                                        sLine(1) = sLine(1).Remove(0, 1)
                                    End If
                                    If sLine.Length = 3 Then
                                        oNewRow = moDT_CSVData.NewRow()
                                        oNewRow(msCol_Plant) = sLine(0)
                                        oNewRow(msCol_SourceID) = sLine(1)
                                        oNewRow(msCol_ImportPriceCSV) = sLine(2)
                                        moDT_CSVData.Rows.Add(oNewRow)
                                    End If
                                End If
                            End If
                        Loop
                    Else
                        bIsProperCSVFile = False
                        msErrorMsg = sFilePath & " " & GetLangString(705) ' is being used by another process, Can not proceed Further
                    End If
                Else
                    bIsProperCSVFile = False
                End If
            End If

        Catch ex As Exception
            bIsProperCSVFile = False
            msErrorMsg = GetLangString(692) & ":-" & sFilePath
            moException.HandleException(ex)
        Finally
            If Not sPath Is Nothing Then
                ' The reader is closed in Finally, so the file is released even when parsing
                ' throws.
                sPath.Close()
            End If
            CheckValidImportCSVFile = bIsProperCSVFile
        End Try
    End Function
    ''' <summary>
    ''' Check if the file is loked.
    ''' </summary>
    ''' <param name="sFile">file to be checked</param>
    ''' <returns>true if file is locked</returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       31-Jan-2012     Created
    ''' </history>
    Private Function IsFileLocked(ByVal sFile As String) As Boolean
        Dim bFileIsLoked As Boolean = True
        Dim oInput As FileStream = Nothing
        Try
            If File.Exists(sFile) Then
                ' The file is opened for reading only, sharing reads. A file held open for writing
                ' by another process counts as locked. A missing file counts as not locked.
                oInput = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                oInput.Dispose()
            Else
                bFileIsLoked = False
            End If

            ' Reached only when the open succeeded or the file is missing; both count as not
            ' locked.
            bFileIsLoked = False
        Catch ex As Exception
            bFileIsLoked = True
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Note: Never reset the Error object (i.e. do not put that here).  
            '   
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Finally
            If Not oInput Is Nothing Then
                oInput.Close()
            End If
            oInput = Nothing
            GC.Collect()
            IsFileLocked = bFileIsLoked
        End Try
    End Function

#End Region
#Region "Show Feed Data in Grid"
    ''' <summary>
    ''' shows data in grid of selected CSV file.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                31-Jan-2012
    ''' </history>
    Private Function LoadCSVDataInGrid() As Boolean
        Dim bStatus As Boolean
        Dim moData_ImportCSVFile As DataTable = Nothing
        Dim moDv As DataView
        Dim dr() As DataRow = Nothing
        Dim nGridRowInex As Integer
        Dim nGridAddedRowIndex As Integer
        Dim nGridMillsNameRowIndex As Integer
        Dim nRowIndexImportCSVFile As Integer
        Dim sSourceId As String = ""
        Dim moDR As DataRow = Nothing
        Dim sMillId As String = ""
        Dim sMillIDToFindCol As String

        bStatus = False
        moData_ImportCSVFile = Nothing
        nGridRowInex = 1
        nGridAddedRowIndex = 0
        nRowIndexImportCSVFile = 1
        nGridMillsNameRowIndex = 0
        sMillIDToFindCol = ""
        moDR = Nothing
        moDv = Nothing
        Try
            ' The source map is created once and emptied on later loads. It records which
            ' source/mill pairs already have a grid row.
            If moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails = New DataTable
                moDT_SourceIDDetails.Columns.Add("RowIndex", Type.GetType("System.Int32"))
                moDT_SourceIDDetails.Columns.Add(msCol_SourceID)
                moDT_SourceIDDetails.Columns.Add("IsFeedAdded")
                moDT_SourceIDDetails.Columns.Add("MillID")
            Else
                moDT_SourceIDDetails.Rows.Clear()
            End If
            grdFeedsImported.Rows.Clear()
            ' The master feedbank feeds are read again on every load. If that read fails,
            ' moDT_MasterFeedDetails keeps whatever it held before.
            moMasterFeeds = New LanriVex.cFeed_Master
            If Not moMasterFeeds Is Nothing Then

                moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank

                If moMasterFeeds.GetFeedDetails = True Then

                    moDT_MasterFeedDetails = moMasterFeeds.FeedsDataTable
                End If
            End If
            ' At least one CSV source id must exist in the master feedbank for any mill. Otherwise
            ' an error is shown and Load is disabled.
            If CheckAtLeastOnefeedPresentInMFB() = True Then
                bStatus = True
                grdFeedsImported.Rows.Clear()
                If Not moDT_CSVData Is Nothing Then
                    If moDT_CSVData.Rows.Count > 0 Then
                        moDv = moDT_CSVData.DefaultView
                        ' Sorting on SourceID replaces moDT_CSVData with a sorted copy, so the
                        ' grid lists feeds in source id order and later loops see the same order.
                        ' The sort is on text: F10 comes before F9.
                        moDv.Sort = msCol_SourceID
                        moDT_CSVData = moDv.ToTable
                        For nRowsCount = 0 To moDT_CSVData.Rows.Count - 1
                            '//getting source ID from locdetails which are fetched from CSV FIle
                            sSourceId = moDT_CSVData.Rows(nRowsCount).Item(msCol_SourceID)
                            sMillId = moDT_CSVData.Rows(nRowsCount).Item(msCol_Plant)
                            ' A CSV line is shown only if the master feedbank has that source id
                            ' for that mill. The second filter then skips a pair that already has
                            ' a row. Example: two lines P1,F100 give one grid row, priced from
                            ' whichever comes first in the sorted table; P1,F100 and P2,F100 give
                            ' two rows.
                            sMillIDToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceId, False) & " AND mill_id=" & _
                                        moGlobalGen.QuotedString(sMillId, False)
                            If Not moDT_MasterFeedDetails Is Nothing Then
                                dr = moDT_MasterFeedDetails.Select(sMillIDToFindCol)
                                If Not dr Is Nothing Then
                                    If dr.Length > 0 Then
                                        '/// get rows details
                                        sMillIDToFindCol = "SourceID=" & moGlobalGen.QuotedString(sSourceId, False) & " AND MillID =" & moGlobalGen.QuotedString(sMillId, False)
                                        '//getting all the rows in the dr with that id which are selected i.e matching moIngredients.FeedSourceID(nRowIndex)
                                        dr = Me.moDT_SourceIDDetails.Select(sMillIDToFindCol)
                                        If Not dr Is Nothing Then
                                            If dr.Length = 0 Then
                                                ' The header row 0 is added before the first data
                                                ' row, so nGridRowInex, which starts at 1, matches
                                                ' the row just added.
                                                If Me.grdFeedsImported.RowCount = 0 Then
                                                    nGridMillsNameRowIndex = Me.grdFeedsImported.Rows.Add()
                                                    grdFeedsImported.Rows(nGridMillsNameRowIndex).Frozen = True
                                                End If
                                                'Dont Add Data for Feeds which have no matching data in import file
                                                grdFeedsImported.Rows.Add()
                                                '' adding data grids
                                                grdFeedsImported.Rows(nGridRowInex).Cells(msCol_SourceID).Value() = "" & sSourceId
                                                'This columns is static and added at designer
                                                grdFeedsImported.Rows(nGridRowInex).Cells(miCol2_PriceCSV).Value() = "" & moDT_CSVData.Rows(nRowsCount).Item(msCol_ImportPriceCSV)
                                                moDR = moDT_SourceIDDetails.NewRow
                                                moDR.Item("SourceId") = sSourceId
                                                moDR.Item("RowIndex") = nGridRowInex
                                                moDR.Item("IsFeedAdded") = "Y"
                                                moDR.Item("MillID") = sMillId
                                                moDT_SourceIDDetails.Rows.Add(moDR)
                                                nGridRowInex += 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' An empty grid after the loop means no CSV line matched a feed/mill pair
                        ' in the master feedbank.
                        If grdFeedsImported.RowCount = 0 Then
                            MessageBox.Show(GetLangString(703) & Space(1) & GetLangString(704) & vbCrLf & GetLangString(693), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            bStatus = False
                            btnLoad.Enabled = False
                        Else
                            ' Mill cells are pre-ticked for rows whose mill is already checked in
                            ' the list.
                            SetSelectedMillIDsForCSVImport()
                        End If
                    End If
                End If
            Else
                MessageBox.Show(GetLangString(689) & Space(1) & GetLangString(688) & vbCrLf & GetLangString(693), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                bStatus = False
                btnLoad.Enabled = False
            End If

            SetColorSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moDR = Nothing
            LoadCSVDataInGrid = bStatus
        End Try
    End Function

#End Region
#Region "Set Mill Ids for CSV import feeds"
    ''' <summary>
    ''' Sets mill id and updates the gris
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                23-Feb-2012
    ''' </history>
    Private Sub SetSelectedMillIDsForCSVImport()
        Dim sMillid As String = ""
        Dim ColmnNo As Integer = 0
        Dim nRowIndex As Integer = 0
        Dim sMillIdToFindCol As String = ""
        Dim sSourceID As String = ""
        Dim drAvailable() As DataRow = Nothing
        Try
            ' Accept is disabled first and turned on only if at least one cell gets ticked. A CSV
            ' row's cell is ticked only when three lookups all succeed: the feed/mill pair exists
            ' in the master feedbank, the mill has a grid column (it is checked in the list), and
            ' the pair has a grid row.
            If Not Me.moDT_MillColumnDetails Is Nothing Then
                If Not moDT_CSVData Is Nothing Then
                    btnAccept.Enabled = False
                    For Each dr As DataRow In moDT_CSVData.Rows
                        ColmnNo = -1
                        nRowIndex = -1
                        sMillid = "" & dr(msCol_Plant)
                        sSourceID = "" & dr(msCol_SourceID)
                        sMillIdToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceID, False) & " AND mill_id=" & moGlobalGen.QuotedString(sMillid, False)
                        drAvailable = moDT_MasterFeedDetails.Select(sMillIdToFindCol)
                        If drAvailable.Length > 0 Then
                            sMillIdToFindCol = "MillID=" & moGlobalGen.QuotedString(sMillid, False)
                            drAvailable = moDT_MillColumnDetails.Select(sMillIdToFindCol)

                            If drAvailable.Length > 0 Then
                                ' Example: for CSV line P1,F100, mill P1 is mapped to column 6 and
                                ' the pair P1/F100 to grid row 3, so cell (3, 6) is ticked.
                                ColmnNo = moGlobalGen.CInt1("" & drAvailable(0).Item("ColumnIndex"))
                                sMillIdToFindCol = "SourceID=" & moGlobalGen.QuotedString(sSourceID, False) & "AND MillID=" & moGlobalGen.QuotedString(sMillid, False)
                                drAvailable = Me.moDT_SourceIDDetails.Select(sMillIdToFindCol)
                                If drAvailable.Length > 0 Then
                                    nRowIndex = moGlobalGen.CInt1("" & drAvailable(0).Item("RowIndex"))
                                End If
                            End If
                            If Not ColmnNo = -1 And Not nRowIndex = -1 Then
                                Me.grdFeedsImported.Rows.Item(nRowIndex).Cells(ColmnNo).Value = True
                                btnAccept.Enabled = True
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Check Atleast one feed present for CSFIle in MFB"
    ''' <summary>
    ''' Check wheter atleast one of the feed entered in CSV files
    ''' is present in the MFB
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                02-Feb-2012
    ''' </history>
    Private Function CheckAtLeastOnefeedPresentInMFB() As Boolean
        Dim drAvailable() As DataRow = Nothing
        Dim sMillIdToFindCol As String
        Dim sSourceId As String = ""
        Dim bStatus As Boolean = False
        Try
            If Not Me.moDT_CSVData Is Nothing Then
                If moDT_CSVData.Rows.Count > 0 Then
                    ' Stops at the first CSV source id found in the master feedbank for any mill.
                    ' Returns False when either table is missing or the CSV table is empty.
                    For nRowsCount = 0 To moDT_CSVData.Rows.Count - 1
                        '//getting source ID from locdetails which are fetched from CSV FIle
                        sSourceId = moDT_CSVData.Rows(nRowsCount).Item(msCol_SourceID)
                        sMillIdToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceId, False)
                        If Not moDT_MasterFeedDetails Is Nothing Then
                            drAvailable = moDT_MasterFeedDetails.Select(sMillIdToFindCol)
                            If Not drAvailable Is Nothing Then
                                If drAvailable.Length > 0 Then
                                    bStatus = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            bStatus = False
            moException.HandleException(ex)
        Finally
            CheckAtLeastOnefeedPresentInMFB = bStatus
        End Try
    End Function

#End Region
#Region "Save Feed Price From CSV FIle"
    ''' <summary>
    ''' Saves Price of the feeds from csv file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                31-Jan-2012
    ''' </history>
    Private Function ImportPriceUsingCSVFile() As Boolean
        Dim bStatus As Boolean = False
        Dim sMillId As String = ""
        Dim sFeedSourceId As String = ""
        Dim sImportPriceRaw As String = ""
        Dim dPrice As Double = 0
        Dim bFoundfeed As Boolean = False
        Dim nColCount As Integer
        Dim nRowIndex As Integer


        Try
            ' A fresh log that overwrites the previous one (AppendToFile False). It is written
            ' only for prices that could not be saved.
            moLog = New LanriVex.cLogDetails
            moLog.AppendToFile = False
            moLog.ApplicationName = GetLangString(1)
            moLog.ImportExportFileName = Me.lblSelectedFile.Text
            moLog.AppProcessType = LanriVex.cLogDetails.ProcessType.Import
            moLog.LogFileName = Application.StartupPath & "\ImportPriceLog"
            ' The stored default path key differs between the two CSV layouts. The price unit key
            ' is shared with the XF1 path.
            If ValidateFile() = True Then
                If optCSV.Checked Then
                    SaveKeyToConfig("DefaultCSVImportFile", Me.lblSelectedFile.Text)
                Else
                    SaveKeyToConfig("Default_CSVFormat2_ImportFile", Me.lblSelectedFile.Text)
                End If
                Me.msDefaultCSVImportFile = Me.lblSelectedFile.Text
                SaveKeyToConfig("DefaultPriceUnit", cboPriceUnit.Text)
                Me.msDefaultPriceUnit = Me.cboPriceUnit.Text

                If Me.grdFeedsImported.CurrentCell.IsInEditMode = True Then
                    Me.grdFeedsImported.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
                    Me.grdFeedsImported.EndEdit()
                End If
                ' Each ticked mill cell in a data row (rows from 1, columns after the select-all
                ' column) saves one price. The mill id is the column header, the source id comes
                ' from column 0 and the price from the Import price column.
                For nRowIndex = 1 To grdFeedsImported.RowCount - 1
                    sImportPriceRaw = Convert.ToString(grdFeedsImported.Rows(nRowIndex).Tag)
                    For nColCount = miCol4_All + 1 To grdFeedsImported.ColumnCount - 1
                        If grdFeedsImported.Rows(nRowIndex).Cells(nColCount).EditedFormattedValue = True Then
                            sMillId = "" & grdFeedsImported.Columns(nColCount).HeaderText
                            sFeedSourceId = "" & Me.grdFeedsImported.Rows.Item(nRowIndex).Cells(miCol1_SourceId).Value
                            With System.Globalization.CultureInfo.CurrentCulture.NumberFormat

                                ' The price text is treated as using '.' as the decimal point.
                                ' When the current culture uses ',', the point is swapped before
                                ' conversion, so 12.5 becomes 12,5; with '.' the text is converted
                                ' as is.
                                Dim sSeperator As String = .NumberDecimalSeparator
                                If sSeperator = "." Then
                                    dPrice = moGlobalGen.CDbl1("" & grdFeedsImported.Rows.Item(nRowIndex).Cells(miCol2_PriceCSV).Value)
                                ElseIf sSeperator = "," Then
                                    dPrice = moGlobalGen.CDbl1("" & grdFeedsImported.Rows.Item(nRowIndex).Cells(miCol2_PriceCSV).Value.ToString.Replace(".", ","))
                                End If

                            End With
                            ' A failed save writes one log line naming the source id and mill, and
                            ' flags the run. The log is opened and closed for each line.
                            If SaveFeedPrice(sFeedSourceId, sMillId, dPrice) = True Then
                                'Saved Succesfully
                            Else
                                moLog.OpenLogFile()
                                moLog.WriteLineIntoLogfile(GetLangString(685) & Space(1) & sFeedSourceId & Space(1) & GetLangString(686) & Space(1) & sMillId, False)
                                moLog.CloseLogFile()
                                bFoundfeed = True
                            End If
                        End If
                    Next
                Next
            End If
            ' Accept is disabled after the run whether or not anything was saved. A new Load
            ' re-enables it through SetSelectedMillIDsForCSVImport.
            btnAccept.Enabled = False
            If bFoundfeed = True Then
                MessageBox.Show(GetLangString(687), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.btnViewLog.Enabled = True
                btnViewLog.Visible = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' It saves the price of particular feeds.
    ''' </summary>
    ''' <param name="sSourceId">Source id for feed to be saved or updated</param>
    ''' <param name="sMillId">Mill id of Mill</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    ''' Created                27-Jan-2012
    ''' </history>
    Private Function SaveFeedPrice(ByVal sSourceId As String, ByVal sMillId As String, ByVal nPrice As Double) As Boolean
        Dim bStatus As Boolean = False
        Dim sMillIdToFindCol As String = ""
        Dim nRowIndex As Integer = 0
        Dim drAvailable() As DataRow = Nothing
        Try
            ' Finds the master row for the source id and mill. Its FeedIndex column is the index
            ' used on the master feed object. The price is converted from the selected unit before
            ' it is set.
            If moDT_MasterFeedDetails.Rows.Count > 0 Then
                sMillIdToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceId, False) & " AND Mill_ID=" & moGlobalGen.QuotedString("" & sMillId, False)
                drAvailable = moDT_MasterFeedDetails.Select(sMillIdToFindCol)
                If Not drAvailable Is Nothing Then
                    If drAvailable.Length > 0 Then
                        ' Each call sets one feed's fields and then calls SaveFeedDetails, so a
                        ' run saves once per ticked cell.
                        nRowIndex = drAvailable(0).Item("FeedIndex")
                        moMasterFeeds.IsFeedEdited(nRowIndex) = True

                        moMasterFeeds.FeedPrice(nRowIndex) = ConvertImportedPrice(nPrice, moGlobalGen.CInt1("" & Me.cboPriceUnit.SelectedIndex))
                        moMasterFeeds.SkipUnitConversion = True
                        moMasterFeeds.PriceLastEditedOn(nRowIndex) = Now.Date
                        ' Only the second CSV layout also stamps the feed's general last-edited
                        ' date; both layouts stamp the price date.
                        If Me.optCSV_BMPrice.Checked Then
                            moMasterFeeds.LastEditedOn(nRowIndex) = Now.Date
                        End If
                        moMasterFeeds.ImportOnlyPrices = True
                        bStatus = moMasterFeeds.SaveFeedDetails()
                        If bStatus = True Then
                            'save succesfully
                        Else
                            'error in saving
                        End If
                    Else
                        'mill not found in the MFB
                        'log this info
                        bStatus = False
                    End If
                End If
            End If

        Catch ex As Exception
            bStatus = False
            moException.HandleException(ex)
        Finally
            SaveFeedPrice = bStatus
        End Try
    End Function
    ''' <summary>
    ''' Converts the imported price according to the selected pricing unit
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                28-Jan-2012
    '''       06-Sep-2018            Added conversion for BM formulation price from dollar/tonne to cents/kg
    ''' </history>
    Public Function ConvertImportedPrice(ByVal nPrice As Single, ByVal uPricingUnit As LanriVex.mGlobal.PricingUnit) As Single
        Const psLbsInTon As Single = 2000
        Const psKGInTon As Double = 0.907
        Dim nConversionFactor As Single = 0.0
        Dim iPriceConversionFactor As Single = 0.0
        Try
            ' A zero price, or a unit outside the six cases, returns 0. Each case rescales the
            ' price to the basis of the per-tonne case, which passes it through unchanged.
            If nPrice <> 0 Then
                Select Case uPricingUnit
                    Case LanriVex.mGlobal.PricingUnit.Unit_PerLb
                        ' Per lb: multiplied by 2000, then divided by 0.907. Example: 0.10 per lb
                        ' gives 200, then about 220.5.
                        iPriceConversionFactor = nPrice * psLbsInTon / psKGInTon
                    Case LanriVex.mGlobal.PricingUnit.Unit_Per100Lb
                        ' Per 100 lb: divided by 100 first, then handled as per lb. Example: 10
                        ' per 100 lb gives 0.10, then about 220.5.
                        iPriceConversionFactor = nPrice / 100 * psLbsInTon / psKGInTon
                    Case LanriVex.mGlobal.PricingUnit.Unit_PerTon
                        ' Per US ton: only the division by 0.907. Example: 200 gives about 220.5.
                        iPriceConversionFactor = nPrice / psKGInTon
                    Case LanriVex.mGlobal.PricingUnit.Unit_PerKg
                        nConversionFactor = 1000
                        ' Per kg: multiplied by 1000. Example: 0.25 per kg gives 250.
                        iPriceConversionFactor = nPrice * nConversionFactor
                    Case LanriVex.mGlobal.PricingUnit.Unit_Per100Kg
                        nConversionFactor = 1000
                        ' Per 100 kg: divided by 100, then multiplied by 1000, a net factor of 10.
                        ' Example: 25 per 100 kg gives 250.
                        iPriceConversionFactor = nPrice / 100 * nConversionFactor
                    Case LanriVex.mGlobal.PricingUnit.Unit_PerTonne
                        nConversionFactor = 1
                        iPriceConversionFactor = nPrice * nConversionFactor

                End Select
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The Double passed in by SaveFeedPrice is narrowed to Single, so the result carries
            ' Single precision.
            ConvertImportedPrice = iPriceConversionFactor
        End Try
    End Function
#End Region
#Region "View Log Related Subs"

    ''' <summary>
    ''' It shows the Logfile Carated 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click
        Try
            ' Shows the log configured by the last run that set moLog.
            moLog.ShowLogFile()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region


#Region "Display Feed Name"
    ''' <summary>
    ''' Display the results while adding feeds.
    ''' </summary>
    ''' <param name="sFeed">The name of the feed being imported.</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 13-Oct-2011  Created
    ''' </history>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sFeed As String) Handles moMasterFeeds.DisplayMessage
        ' Status messages from the master feedbank object while it reads or saves, repainted at
        ' once in the same way as moImportData_ImportFeedData.
        lblStatus.Text = sFeed
        oStatusStrip.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

#Region "Read column numbers ' BMPriceImport()"
    ''' <summary>
    ''' It reads the columns numbers of CSVFiles to import the price
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                03-oct-2013
    ''' </history>
    Private Function ReadColumnNos_BMPriceImport() As Boolean
        Dim sFilename As String = ""
        Dim bOK As Boolean = False
        Dim oFile As FileStream = Nothing
        Dim oTextFile As StreamReader = Nothing
        Dim sTextLine As String = ""
        Dim sFields() As String = Nothing
        Dim bIsFound As Boolean = False
        Dim sMissingCols As String = ""
        Try
            ' The mapping file sits next to the executable. Each line is key;value. Example:
            ' Price_ColumnNo;7 sets miColNo_Price to 7, so the price is read from the seventh
            ' comma field.
            sFilename = Application.StartupPath & msFileName_BMPriceImport
            'Process if it is able to find the file
            If File.Exists(sFilename) Then
                oFile = New FileStream(sFilename, FileMode.Open, FileAccess.Read)
                If Not oFile Is Nothing Then
                    oTextFile = New StreamReader(oFile)
                    If Not oTextFile Is Nothing Then
                        If oTextFile.EndOfStream = False Then
                            Do While Not oTextFile.EndOfStream
                                'Read a line of text
                                sTextLine = oTextFile.ReadLine()
                                'Parse the line of text into fields
                                sFields = sTextLine.Split(";")
                                If sFields.Length > 0 Then
                                    'Asssign fields to different variables
                                    bIsFound = False
                                    ' Only the three known keys are accepted. Any other key is
                                    ' added to sMissingCols and fails the whole read, with that
                                    ' list in the message. A known key with nothing after ';'
                                    ' throws, and the Catch returns False. A key that never
                                    ' appears leaves its field at its earlier value, which is 0
                                    ' before the first read.
                                    Select Case sFields(0)
                                        Case "PlantCode_ColumnNo"
                                            miColNo_PlantCode = moGlobalGen.CInt1(sFields(1))
                                            bIsFound = True
                                        Case "IngCode_ColumnNo"
                                            miColNo_IngCode = moGlobalGen.CInt1(sFields(1))
                                            bIsFound = True
                                        Case "Price_ColumnNo"
                                            miColNo_Price = moGlobalGen.CInt1(sFields(1))
                                            bIsFound = True

                                    End Select
                                    If bIsFound = False Then
                                        If sMissingCols = "" Then
                                            sMissingCols = sFields(0)
                                        Else
                                            sMissingCols = sMissingCols & ", " & sFields(0)
                                        End If

                                    End If
                                End If
                            Loop
                            ' Success means every line had a known key. An empty file has already
                            ' failed above with the general invalid-file message.
                            If sMissingCols = "" Then
                                bOK = True
                            Else
                                'if anyone column number is missing then return false
                                bOK = False
                                msErrorMsg = GetLangString(729) & " : " & sMissingCols
                            End If

                        Else
                            bOK = False
                            msErrorMsg = GetLangString(692)
                        End If

                    Else
                        bOK = False
                        msErrorMsg = GetLangString(727)
                    End If
                Else
                    bOK = False
                    msErrorMsg = GetLangString(727)
                End If
            Else
                bOK = False
                msErrorMsg = GetLangString(568) & vbCrLf & sFilename
            End If

        Catch ex As Exception
            bOK = False
            moException.HandleException(ex)
        Finally
            sFilename = ""
            sFields = Nothing
            sTextLine = ""

            If Not oTextFile Is Nothing Then
                oTextFile.Close()
                oTextFile = Nothing
            End If

            If Not oFile Is Nothing Then
                oFile.Close()
                oFile = Nothing
            End If
            ReadColumnNos_BMPriceImport = bOK
        End Try

    End Function
#End Region
#Region "Checks Valid CSV for Import - BMPriceImport"
    ''' <summary>
    ''' It checks wheter CSV FIle is valid or not.
    ''' </summary>
    ''' <param name="sFilePath">File path of the file results true if valid else false</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                03-oct-2013
    ''' </history>
    Private Function CheckValidCSVFile_BMPriceImport(ByVal sFilePath As String) As Boolean
        Dim bIsDataPresent As Boolean = False
        Dim bIsProperCSVFile As Boolean = True
        Dim sPath As StreamReader = Nothing
        Dim smessage As String = ""
        Dim sImportFileName As String = ""
        Dim nHasStartingQuote As Boolean = False
        Dim sLine() As String = Nothing
        Dim oNewRow As DataRow = Nothing
        Try
            If Not sFilePath = "" Then
                ' Same checks as CheckValidImportCSVFile, except that column positions come from
                ' the mapping file, which is read only after the lock check passes.
                If Path.GetExtension(sFilePath).ToUpper = ".CSV" Or Path.GetExtension(sFilePath).ToUpper = ".TXT" Then
                    moDT_CSVData = New DataTable
                    moDT_CSVData.Columns.Add(msCol_Plant, Type.GetType("System.String"))
                    moDT_CSVData.Columns.Add(msCol_SourceID, Type.GetType("System.String"))
                    moDT_CSVData.Columns.Add(msCol_ImportPriceCSV, Type.GetType("System.String"))
                    If IsFileLocked(sFilePath) = False Then
                        'Read Column Nos
                        If ReadColumnNos_BMPriceImport() = True Then
                            sPath = New StreamReader(sFilePath)
                            Do While sPath.Peek <> -1

                                smessage = sPath.ReadLine
                                'Checks whether the data is valid CSV file or not;
                                'the condition on sline avoids an Object reference not set to an instance of an object error
                                bIsDataPresent = False
                                If Not smessage = "" Then
                                    sLine = smessage.Split(",")
                                    'if CSV is same for Import Price then the array must have at least 7 columns
                                    If sLine.Length >= 7 Then
                                        bIsDataPresent = True
                                    Else
                                        bIsDataPresent = False
                                        bIsProperCSVFile = False
                                        msErrorMsg = GetLangString(692) & ":-" & sFilePath
                                        Exit Do
                                    End If

                                    If bIsDataPresent Then
                                        ' Column numbers are 1-based, hence the minus 1. Example:
                                        ' PlantCode_ColumnNo 2 and IngCode_ColumnNo 4 read fields
                                        ' 1 and 3 of the split line, and quotes are stripped from
                                        ' both when present.
                                        If sLine(miColNo_PlantCode - 1).Contains(Chr(34)) Then
                                            nHasStartingQuote = True
                                        Else
                                            nHasStartingQuote = False
                                        End If
                                        If nHasStartingQuote Then
                                            sLine(miColNo_PlantCode - 1) = sLine(miColNo_PlantCode - 1).Remove(sLine(miColNo_PlantCode - 1).Length - 1)
                                            sLine(miColNo_PlantCode - 1) = sLine(miColNo_PlantCode - 1).Remove(0, 1)
                                        End If

                                        If sLine(miColNo_IngCode - 1).Contains(Chr(34)) Then
                                            nHasStartingQuote = True
                                        Else
                                            nHasStartingQuote = False
                                        End If
                                        If nHasStartingQuote Then
                                            sLine(miColNo_IngCode - 1) = sLine(miColNo_IngCode - 1).Remove(sLine(miColNo_IngCode - 1).Length - 1)
                                            sLine(miColNo_IngCode - 1) = sLine(miColNo_IngCode - 1).Remove(0, 1)
                                        End If

                                        If sLine.Length >= 7 Then
                                            oNewRow = moDT_CSVData.NewRow()
                                            ' Only plant, ingredient code and price are kept. The
                                            ' rows then go through the same grid loading rules as
                                            ' plain CSV, apart from the mill check in
                                            ' LoadCSVDataInGrid_BMPriceImport.
                                            oNewRow(msCol_Plant) = sLine(miColNo_PlantCode - 1)
                                            oNewRow(msCol_SourceID) = sLine(miColNo_IngCode - 1)
                                            oNewRow(msCol_ImportPriceCSV) = sLine(miColNo_Price - 1)
                                            moDT_CSVData.Rows.Add(oNewRow)
                                        End If
                                    End If
                                End If
                            Loop
                        Else
                            'dont move foraward as invalid cvs file
                            bIsProperCSVFile = False
                        End If
                    Else
                        bIsProperCSVFile = False
                        msErrorMsg = sFilePath & " " & GetLangString(705) ' is being used by another process, Can not proceed Further
                    End If
                Else
                    bIsProperCSVFile = False
                End If
            End If

        Catch ex As Exception
            bIsProperCSVFile = False
            msErrorMsg = GetLangString(692) & ":-" & sFilePath
            moException.HandleException(ex)
        Finally
            If Not sPath Is Nothing Then
                sPath.Close()
            End If
            CheckValidCSVFile_BMPriceImport = bIsProperCSVFile
        End Try
    End Function
#End Region

#Region "Load CSV file for Import - BMPriceImport"
    ''' <summary>
    ''' shows data in grid of selected CSV file.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                31-Jan-2012
    ''' </history>
    Private Function LoadCSVDataInGrid_BMPriceImport() As Boolean
        Dim bStatus As Boolean
        Dim moData_ImportCSVFile As DataTable = Nothing
        Dim moDv As DataView
        Dim dr() As DataRow = Nothing
        Dim nGridRowInex As Integer
        Dim nGridAddedRowIndex As Integer
        Dim nGridMillsNameRowIndex As Integer
        Dim nRowIndexImportCSVFile As Integer
        Dim sSourceId As String = ""
        Dim moDR As DataRow = Nothing
        Dim sMillId As String = ""
        Dim sMillIDToFindCol As String
        Dim bIsMIPresentInMaster As Boolean = False

        bStatus = False
        moData_ImportCSVFile = Nothing
        nGridRowInex = 1
        nGridAddedRowIndex = 0
        nRowIndexImportCSVFile = 1
        nGridMillsNameRowIndex = 0
        sMillIDToFindCol = ""
        moDR = Nothing
        moDv = Nothing
        Try
            If moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails = New DataTable
                moDT_SourceIDDetails.Columns.Add("RowIndex", Type.GetType("System.Int32"))
                moDT_SourceIDDetails.Columns.Add(msCol_SourceID)
                moDT_SourceIDDetails.Columns.Add("IsFeedAdded")
                moDT_SourceIDDetails.Columns.Add("MillID")
            Else
                moDT_SourceIDDetails.Rows.Clear()
            End If
            grdFeedsImported.Rows.Clear()
            moMasterFeeds = New LanriVex.cFeed_Master
            If Not moMasterFeeds Is Nothing Then

                moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank

                If moMasterFeeds.GetFeedDetails = True Then

                    moDT_MasterFeedDetails = moMasterFeeds.FeedsDataTable
                End If
            End If
            If CheckAtLeastOnefeedPresentInMFB() = True Then
                bStatus = True
                grdFeedsImported.Rows.Clear()
                If Not moDT_CSVData Is Nothing Then
                    If moDT_CSVData.Rows.Count > 0 Then
                        moDv = moDT_CSVData.DefaultView
                        moDv.Sort = msCol_SourceID
                        moDT_CSVData = moDv.ToTable
                        'Loop through each row of CSV
                        For nRowsCount = 0 To moDT_CSVData.Rows.Count - 1
                            '//getting source ID from locdetails which are fetched from CSV FIle
                            sSourceId = moDT_CSVData.Rows(nRowsCount).Item(msCol_SourceID)
                            sMillId = moDT_CSVData.Rows(nRowsCount).Item(msCol_Plant)
                            ' When the plant is a known mill, the master feedbank match must be
                            ' for that mill. For an unknown plant, any mill's record with that
                            ' source id is enough, so the line still gets a grid row.
                            bIsMIPresentInMaster = CheckMillPresent(sMillId)
                            If bIsMIPresentInMaster = True Then
                                sMillIDToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceId, False) & " AND mill_id=" & moGlobalGen.QuotedString(sMillId, False)
                            Else
                                sMillIDToFindCol = "SourceID=" & moGlobalGen.QuotedString("" & sSourceId, False)
                            End If


                            If Not moDT_MasterFeedDetails Is Nothing Then
                                dr = moDT_MasterFeedDetails.Select(sMillIDToFindCol)
                                If Not dr Is Nothing Then
                                    If dr.Length > 0 Then
                                        '/// get rows details
                                        sMillIDToFindCol = "SourceID=" & moGlobalGen.QuotedString(sSourceId, False) & " AND MillID =" & moGlobalGen.QuotedString(sMillId, False)
                                        '//getting all the rows in the dr with that id which are selected i.e matching moIngredients.FeedSourceID(nRowIndex)
                                        dr = Me.moDT_SourceIDDetails.Select(sMillIDToFindCol)
                                        ' The source map is still keyed by source id and plant, so
                                        ' duplicates are judged per plant in both cases.
                                        If Not dr Is Nothing Then
                                            'Add datrrows if not present
                                            If dr.Length = 0 Then
                                                'Add header
                                                If Me.grdFeedsImported.RowCount = 0 Then
                                                    nGridMillsNameRowIndex = Me.grdFeedsImported.Rows.Add()
                                                    grdFeedsImported.Rows(nGridMillsNameRowIndex).Frozen = True
                                                End If
                                                'Dont Add Data for Feeds which have no matching data in import file
                                                grdFeedsImported.Rows.Add()
                                                '' adding data grids
                                                grdFeedsImported.Rows.Item(nGridRowInex).Cells(msCol_SourceID).Value = "" & sSourceId
                                                'This column is static and added at designer
                                                grdFeedsImported.Rows(nGridRowInex).Cells(miCol2_PriceCSV).Value() = "" & moDT_CSVData.Rows(nRowsCount).Item(msCol_ImportPriceCSV)
                                                moDR = moDT_SourceIDDetails.NewRow
                                                moDR.Item("SourceId") = sSourceId
                                                moDR.Item("RowIndex") = nGridRowInex
                                                moDR.Item("IsFeedAdded") = "Y"
                                                moDR.Item("MillID") = sMillId
                                                moDT_SourceIDDetails.Rows.Add(moDR)
                                                nGridRowInex += 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' An empty grid after the loop means no line matched; Load is disabled, as
                        ' for plain CSV.
                        If grdFeedsImported.RowCount = 0 Then
                            MessageBox.Show(GetLangString(703) & Space(1) & GetLangString(704) & vbCrLf & GetLangString(693), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            bStatus = False
                            btnLoad.Enabled = False
                        Else
                            SetSelectedMillIDsForCSVImport()
                        End If
                    End If
                End If
            Else
                MessageBox.Show(GetLangString(689) & Space(1) & GetLangString(688) & vbCrLf & GetLangString(693), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                bStatus = False
                btnLoad.Enabled = False
            End If

            SetColorSettings()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moDR = Nothing
            LoadCSVDataInGrid_BMPriceImport = bStatus
        End Try
    End Function
#End Region
#Region " optCSV_BMPrice_CheckedChanged"
    ''' <summary>
    ''' Handles the check  event for CSV radiobutton
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks> 
    ''' <history>
    '''       Created                02-Oct-2013
    ''' </history>
    Private Sub optCSV_BMPrice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCSV_BMPrice.CheckedChanged
        ' Like optCSV_CheckedChanged, but the stored default path has its own config key, read
        ' into the same msDefaultCSVImportFile field.
        Try
            Me.lblSelectFile.Text = GetLangString(728)
            ClearAll()


            If Me.optCSV_BMPrice.Checked Then
                AddColumnsToGrid()
                Me.pnlImportPrice.Visible = False
                Me.chkImportPrice.Checked = False
                Me.pnlPrice.Visible = True
                Me.pnlPrice.Enabled = True
                Me.pnlMill.Top = Me.pnlPrice.Top

                Me.cboPriceUnit.Enabled = True
                If Me.cboPriceUnit.Items.Count > 0 Then
                    Me.cboPriceUnit.SelectedIndex = 1
                End If
                btnViewLog.Visible = True
                Call SetButtonStatus(True, False, False, False, False)

                GetKeyValueFromConfig("Default_CSVFormat2_ImportFile", msDefaultCSVImportFile)
                If File.Exists(msDefaultCSVImportFile) = True Then
                    lblSelectedFile.Text = msDefaultCSVImportFile
                    btnLoad.Enabled = True
                Else

                    lblSelectedFile.Text = ""
                End If

                GetKeyValueFromConfig("DefaultPriceUnit", msDefaultPriceUnit)
                If msDefaultPriceUnit <> "" Then
                    cboPriceUnit.Text = msDefaultPriceUnit
                End If
                btnViewLog.Enabled = False
                Me.chkMatchedWithImportFile.Visible = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Check Mill Present"
    ''' <summary>
    ''' Checks whether the Millis present in the master feedbank.
    ''' </summary>
    ''' <param name="sMillId">Mill id to be searched in the master database</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    '''       Created                03-Oct-2013
    ''' </history>
    Private Function CheckMillPresent(ByVal sMillId As String) As Boolean
        Dim bStatus As Boolean = False
        Dim oMill As LanriVex.cMill = Nothing
        Dim drAvailable() As DataRow = Nothing
        Try
            ' The mill list is read once and cached. If the read fails, nothing is cached, the
            ' result is False, and the next call tries again.
            If moData_Mills Is Nothing Then
                oMill = New LanriVex.cMill
                If Not oMill Is Nothing Then
                    If oMill.GetMills(True) = True Then
                        moData_Mills = oMill.MillData
                    End If
                End If
            End If
            If Not moData_Mills Is Nothing Then
                ' Exact match on Mill_ID against the plant text taken from the CSV.
                drAvailable = moData_Mills.Select("Mill_ID=" & moGlobalGen.QuotedString(sMillId, False))
                If drAvailable.Length > 0 Then
                    bStatus = True
                Else
                    bStatus = False
                End If
            End If

        Catch ex As Exception
            bStatus = False
            moException.HandleException(ex)
        Finally
            drAvailable = Nothing
            oMill = Nothing
            CheckMillPresent = bStatus
        End Try
    End Function
#End Region
#Region "Price Unit CHanged "
    ''' <summary>
    ''' It clears the grid as Price is shown after Load and if PRice Unit is changed 
    ''' to import them in different units then grid Should be cleared
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboPriceUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPriceUnit.SelectedIndexChanged
        ' Code that sets SelectedIndex also raises this event: the radio handlers, chkImportPrice
        ' and FillPricingUnit. Those calls clear the rows too, header row included, and the next
        ' Load adds them back.
        grdFeedsImported.Rows.Clear()
    End Sub
#End Region
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLangFile()
        Try
            ' Captions come from numeric text ids in the language file. The window title and the
            ' imported-data group share id 231.
            Me.Text = GetLangString(231)
            grpSelectFormat.Text = GetLangString(1041)
            lblSelectMappingFile.Text = GetLangString(1052)
            lblMills.Text = GetLangString(226)
            btnLoad.Text = GetLangString(1053)
            lblImportPriceFromXML.Text = GetLangString(1054)
            lblSelectPrice.Text = GetLangString(555)
            lblSelectType.Text = GetLangString(1042)
            grpImportedData.Text = GetLangString(231)
            chkMatchedWithImportFile.Text = GetLangString(1055)
            lblTransferToMills.Text = GetLangString(1056)
            lnklblMissMatch.Text = GetLangString(1048)
            lblImportedFeeds.Text = GetLangString(1057)
            lblDate.Text = GetLangString(214)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
