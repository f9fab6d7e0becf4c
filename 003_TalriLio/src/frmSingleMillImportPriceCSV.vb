' Imports a feed price list for one mill from a CSV or TXT file and writes the prices into the
' master feedbank. The user picks a file, then Load reads a column-number mapping file and parses
' the CSV into a table. Load keeps only feeds that exist in the master feedbank for the selected
' mill and lists them in the grid. Accept converts each ticked price to a per-metric-ton figure
' and saves it through the master feed object, using the checkbox column's header text as the mill
' id. Row 0 of the grid is a frozen select-all row, so data rows start at index 1. Load must run
' before Accept, because Load creates the master feed object and the feed table that saving relies
' on.
Imports LanriVex
Imports PriroZo

Public Class frmSingleMillImportPriceCSV

#Region "Global Variables"

    '*** Global and Common Objects for This Form
    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' Rebuilt by FillMills on each call, with one Mill_ID column and one row per mill.
    ''' </summary>
    Private moMills As DataTable = Nothing
    ''' <summary>
    ''' Parsed CSV rows, stored as strings in the Plant, FeedName and Import price columns;
    ''' recreated by CheckValidImportCSVFile and replaced by a name-sorted copy in
    ''' LoadCSVDataInGrid.
    ''' </summary>
    Private moDT_SingleMillCSVData As DataTable = Nothing

    ''' <summary>
    ''' One row per feed placed in the grid, holding its grid row index and mill, so that a feed and
    ''' mill pair is listed only once.
    ''' </summary>
    Private moDT_SourceIDDetails As DataTable = Nothing
    ''' <summary>
    ''' Error text set by the validation steps and shown by btnLoad_Click when validation fails.
    ''' </summary>
    Private msErrorMsg As String = ""
    ''' <summary>
    ''' Created in LoadCSVDataInGrid and then used by SaveFeedPrice and ImportPriceUsingCSVFile;
    ''' WithEvents lets its DisplayMessage event update the status label while saving.
    ''' </summary>
    Private WithEvents moMasterFeeds As cFeed_Master = Nothing
    ''' <summary>
    ''' Feed table from the master feedbank; filters on its Name, Mill_ID and FeedIndex columns link
    ''' CSV rows to feed indexes inside moMasterFeeds.
    ''' </summary>
    Private moDT_MasterFeedDetails As DataTable = Nothing

    Private moLog As cLogDetails = Nothing
    Private miPriceUnit As Integer

    'Variables used to store column numbers of SingleMillPriceImport file.
    Private miColNo_Mill As Integer = 0
    ''' <summary>
    ''' Column numbers are 1-based as written in the mapping file, so the CSV field index is one
    ''' less; for example, 2 selects split field 1.
    ''' </summary>
    Private miColNo_Feed As Integer = 0
    Private miColNo_Price As Integer = 0

    ''' <summary>
    ''' Position of the default mill in the mill list, set by GetDefaultMill; stays 0 when no mill
    ''' is flagged as default, and matches the combo because FillMills adds items in the order
    ''' GetMills returns them.
    ''' </summary>
    Private miDefaultMillIndex As Integer = 0

    Private Const msCol_SourceID As String = "SourceID"
    Private Const msCol_Plant As String = "Plant"
    Private Const msCol_FeedName As String = "FeedName"
    ''' <summary>
    ''' Column name used in the master feed table, while msCol_FeedName names the column in the CSV
    ''' and tracking tables.
    ''' </summary>
    Private Const msCol_NameFeed As String = "Name"
    Private Const msCol_ImportPriceCSV As String = "Import price"

    Private Const miForm_MinWidth As Integer = 701
    Private Const miForm_MinHeight As Integer = 562
    ''' <summary>
    ''' Grid column indexes: 1 is the editable import price column and 3 is the mill checkbox column
    ''' that cboMills_SelectedIndexChanged appends after the three text columns.
    ''' </summary>
    Private Const miCol_Price As Integer = 1
    Private Const miCol_SelectedMill As Integer = 3
    Private Const miCol_FixedMills As Integer = 4

    'File to store Feed price CSV column numbers.
    Private Const msFileName_SingleMillPriceImport As String = "\ColumnNoMapping_SingleMillImportPrice.txt"

#End Region

#Region "Common Functions"

    Private Sub SetFormProperties()
        Try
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

    Private Sub InitializeCommonObjects()
        ' These objects must exist before anything else runs, since every Catch block reports
        ' through moException; the Load handler calls this first, outside its Try.
        moException = New cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    Private Sub FillPricingUnit()
        Try
            cboPriceUnit.Items.Clear()
            ' Units are added in the order of the PricingUnit values handled by
            ' ConvertImportedPrice (0 per lb through 5 per metric ton), because SaveFeedPrice
            ' passes the selected index straight through as the unit.
            cboPriceUnit.Items.Add(mGlobal.GetLangString(557)) '$ / lb
            cboPriceUnit.Items.Add(mGlobal.GetLangString(558)) '$ / 100 lb
            cboPriceUnit.Items.Add(mGlobal.GetLangString(559)) '$ / US ton
            cboPriceUnit.Items.Add(mGlobal.GetLangString(560)) '$ / kg
            cboPriceUnit.Items.Add(mGlobal.GetLangString(561)) '$ / 100 kg
            cboPriceUnit.Items.Add(mGlobal.GetLangString(562)) '$ / metric ton
            ' Index 1 starts the form on the per-100-lb unit.
            cboPriceUnit.SelectedIndex = 1

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the mill list into the given combo box and into moMills, and returns True only when
    ''' the mill lookup succeeds; passing Nothing fills only the table.
    ''' </summary>
    Private Function FillMills(ByRef oCheckList As ComboBox) As Boolean

        Dim oMills As cMill = Nothing
        Dim lCount As Integer = 0
        Dim oRow As DataRow = Nothing

        FillMills = False
        lCount = 0
        Dim bAddIntoChecklist As Boolean = True
        Try
            If Not oCheckList Is Nothing Then
                ' Clearing the items drops the current selection, so callers reselect the default
                ' mill afterwards.
                oCheckList.Items.Clear()
            Else
                bAddIntoChecklist = False
            End If

            moMills = New DataTable
            oMills = New cMill

            ' When the lookup fails, moMills stays an empty table with no columns and the combo
            ' stays empty.
            If oMills.GetMills(True) Then
                moMills.Columns.Add("Mill_ID")

                For lCount = 0 To oMills.NoOfMills - 1

                    oRow = moMills.NewRow
                    oRow("Mill_ID") = oMills.MillID(lCount)
                    If bAddIntoChecklist Then oCheckList.Items.Add(oMills.MillID(lCount))
                    moMills.Rows.Add(oRow)

                Next lCount
                FillMills = True
            Else
            End If

        Catch ex As Exception
            FillMills = False
            moException.HandleException(ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Single place that sets Select File, Load, Clear All and Accept; the form uses (True, False,
    ''' False, False) before a file is chosen, (True, True, False, False) once one is, and (False,
    ''' False, True, False) after a successful load.
    ''' </summary>
    Private Sub SetButtonStatus(ByVal bSelectImportFile As Boolean, ByVal bLoadFile As Boolean, ByVal bClearAll As Boolean, ByVal bImportData As Boolean)
        Try
            btnSelectFile.Enabled = bSelectImportFile
            btnLoad.Enabled = bLoadFile
            btnClearAll.Enabled = bClearAll
            btnAccept.Enabled = bImportData
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the open-file dialog and, for an accepted CSV or TXT path, stores the path in
    ''' lblSelectedFile and enables Load. Returns False only when the extension check rejects the
    ''' file; a cancelled dialog still returns True but leaves only Select File enabled.
    ''' </summary>
    Private Function SelectSetup()
        Dim oOpenFileDialog As New Windows.Forms.OpenFileDialog
        Dim lCount As Integer = 0
        Dim sFilePath As String = ""
        Dim bFileOK As Boolean = True

        Try
            oOpenFileDialog.Title = mGlobal.GetLangString(684)                     'Select File To Import. 
            oOpenFileDialog.Filter = "CSV Files|*.CSV;*.TXT"
            ' Starts the dialog in the folder of the previously selected file.
            oOpenFileDialog.InitialDirectory = mGlobal.GetFolderFromFilePath(lblSelectedFile.Text)

            ' lCount holds the DialogResult value here, which is compared against OK below.
            lCount = oOpenFileDialog.ShowDialog
            If lCount = Windows.Forms.DialogResult.OK Then
                sFilePath = IO.Path.GetFullPath(oOpenFileDialog.FileName)
                oOpenFileDialog.Dispose()
                ' A typed file name is not limited by the filter, so the extension is checked
                ' again; ToUpper makes the check case-insensitive.
                If IO.Path.GetExtension(sFilePath).ToUpper <> ".CSV" And IO.Path.GetExtension(sFilePath).ToUpper <> ".TXT" Then
                    bFileOK = False
                End If

                If bFileOK Then
                    lblSelectedFile.Text = sFilePath
                    SetButtonStatus(True, True, False, False)
                End If
            Else
                SetButtonStatus(True, False, False, False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SelectSetup = bFileOK
        End Try
    End Function

    ''' <summary>
    ''' Builds the three text columns at indexes 0 to 2; the mill checkbox column is appended later
    ''' at index 3, which is why this must run before a mill is selected.
    ''' </summary>
    Private Sub AddColumnsToGrid()

        Dim oColumn As DataGridViewTextBoxColumn = Nothing

        Try

            grdFeedPriceImported.Columns.Clear()

            oColumn = New DataGridViewTextBoxColumn
            With oColumn
                .HeaderText = mGlobal.GetLangString(8)                  '*** 8 for Feed Name.
                .Name = msCol_FeedName
                .Width = 200
                .ReadOnly = True
            End With
            Call grdFeedPriceImported.Columns.Add(oColumn)
            ' Freezing the feed name column keeps it visible when the grid scrolls sideways.
            oColumn.Frozen = True
            oColumn = Nothing

            oColumn = New DataGridViewTextBoxColumn()
            With oColumn
                .HeaderText = mGlobal.GetLangString(683)                '*** 683 for import price from CSV.
                .Name = msCol_ImportPriceCSV
                .Width = 150
                .ReadOnly = False
            End With
            Call grdFeedPriceImported.Columns.Add(oColumn)
            oColumn = Nothing

            ' Hidden column at index 2; with it in place, the checkbox column appended later lands
            ' at index 3, the value of miCol_SelectedMill.
            oColumn = New DataGridViewTextBoxColumn()
            With oColumn
                .HeaderText = "Index"
                .Width = 50
                .Visible = False
            End With
            Call grdFeedPriceImported.Columns.Add(oColumn)
            oColumn = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads the mapping file from the application folder, where each line is key;value. For
    ''' example, the line Price_ColumnNo;3 sets miColNo_Price to 3, so the price is taken from the
    ''' third comma-separated field. Returns False and sets msErrorMsg when the file is missing or
    ''' empty or contains an unrecognised key.
    ''' </summary>
    Private Function ReadColumnNos_SingleMillPriceImport() As Boolean

        Dim bFilesri As Boolean = False
        Dim oFstream As IO.FileStream = Nothing
        Dim oReader As IO.StreamReader = Nothing
        Dim sFileName As String = ""
        Dim sLineRead As String = ""
        Dim sArrLineRead() As String = Nothing
        Dim bNeeded As Boolean = False
        Dim sErrColumnsNotFound As String = ""

        ReadColumnNos_SingleMillPriceImport = False

        Try
            sFileName = Application.StartupPath & msFileName_SingleMillPriceImport

            'Open the text file.
            If IO.File.Exists(sFileName) Then
                oFstream = New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read)
                If Not oFstream Is Nothing Then
                    'Open stream reader for text file.
                    oReader = New IO.StreamReader(oFstream)
                    If Not oReader Is Nothing Then
                        'Following loop will be skipped in case the file is empty.
                        If Not oReader.EndOfStream Then
                            'Read each line in text file.
                            Do While Not oReader.EndOfStream
                                sLineRead = oReader.ReadLine
                                ' Split always returns at least one element, so every line reaches
                                ' the key check.
                                sArrLineRead = sLineRead.Split(CChar(";"))
                                'Check no of params in line read.
                                If sArrLineRead.Length > 0 Then
                                    bNeeded = False
                                    Select Case sArrLineRead(0)
                                        Case "IngName_ColumnNo"
                                            miColNo_Feed = moGlobalGen.CInt1(sArrLineRead(1))
                                            bNeeded = True
                                        Case "Price_ColumnNo"
                                            miColNo_Price = moGlobalGen.CInt1(sArrLineRead(1))
                                            bNeeded = True
                                    End Select

                                    ' Any key other than the two recognised ones is collected into
                                    ' a comma-separated list for the error message; a key that is
                                    ' absent from the file is not reported and leaves its column
                                    ' number at its earlier value.
                                    If bNeeded = False Then
                                        If sErrColumnsNotFound = "" Then
                                            sErrColumnsNotFound = sArrLineRead(0)
                                        Else
                                            sErrColumnsNotFound = sErrColumnsNotFound & ", " & sArrLineRead(0)
                                        End If
                                    End If
                                End If
                            Loop

                            'All columns nos. should be there in the file.
                            If sErrColumnsNotFound = "" Then
                                ReadColumnNos_SingleMillPriceImport = True

                            Else
                                ReadColumnNos_SingleMillPriceImport = False
                                msErrorMsg = mGlobal.GetLangString(729) & " : " & sErrColumnsNotFound
                            End If
                        Else
                            'File is blank.
                            ReadColumnNos_SingleMillPriceImport = False
                            msErrorMsg = mGlobal.GetLangString(692)                                 '*** Columns are not selected properly as per the defined ColumnNoMapping file.
                        End If
                    Else
                        'Reader &/or file stream is empty.
                        ReadColumnNos_SingleMillPriceImport = False
                        msErrorMsg = mGlobal.GetLangString(727)                                     '*** Corrupt file.
                    End If
                Else
                    ReadColumnNos_SingleMillPriceImport = False
                    msErrorMsg = mGlobal.GetLangString(727)                                         '*** Corrupt file.
                End If
            Else
                'Files not found.
                ReadColumnNos_SingleMillPriceImport = False
                msErrorMsg = mGlobal.GetLangString(568) & vbCrLf & sFileName             '*** File does not exist. Please check ....
            End If

        Catch ex As Exception
            ReadColumnNos_SingleMillPriceImport = False
            moException.HandleException(ex)

        Finally
            ' The reader is closed before its underlying stream, and both are released on every
            ' path, including after an exception.
            sFileName = ""
            sArrLineRead = Nothing
            sLineRead = ""

            'Close reader.
            If Not oReader Is Nothing Then
                oReader.Close()
                oReader = Nothing
            End If
            'Close the file stream.
            If Not oFstream Is Nothing Then
                oFstream.Close()
                oFstream = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Validates the selected file and parses it into moDT_SingleMillCSVData. Returns True only if
    ''' the mapping file reads cleanly and every non-empty line has at least two fields and a
    ''' numeric price. A line with fewer fields stops reading at once; a non-numeric price makes the
    ''' result False, but reading continues and that line is not added.
    ''' </summary>
    Private Function CheckValidImportCSVFile(ByVal sFilePath As String) As Boolean

        Dim oSR As IO.StreamReader = Nothing
        Dim oRow As DataRow = Nothing
        Dim bIsOk As Boolean = True
        Dim sErrMsg As String = ""
        Dim bHasQuote As Boolean = False
        Dim sLine As String = ""
        Dim bHasError As Boolean = False
        Dim sArrReadLine() As String = Nothing

        Try
            If sFilePath <> "" Then
                If IO.Path.GetExtension(sFilePath).ToUpper = ".CSV" Or IO.Path.GetExtension(sFilePath).ToUpper = ".TXT" Then
                    ' The table is recreated on each call, so rows parsed earlier are discarded
                    ' even when validation fails.
                    moDT_SingleMillCSVData = New DataTable
                    moDT_SingleMillCSVData.Columns.Add(msCol_Plant, Type.GetType("System.String"))
                    moDT_SingleMillCSVData.Columns.Add(msCol_FeedName, Type.GetType("System.String"))
                    moDT_SingleMillCSVData.Columns.Add(msCol_ImportPriceCSV, Type.GetType("System.String"))

                    'Check for valid file name cross checks with ColumnNo.
                    If Not IsFileLocked(sFilePath) Then
                        bIsOk = ReadColumnNos_SingleMillPriceImport()

                        'Read csv file and validate.
                        If bIsOk Then
                            oSR = New IO.StreamReader(sFilePath)

                            ' Peek returns -1 at the end of the stream, so each line is read once.
                            Do While oSR.Peek <> -1

                                sLine = oSR.ReadLine()
                                bHasError = False

                                ' Blank lines are skipped and do not affect the result.
                                If sLine <> "" Then
                                    sArrReadLine = sLine.Split(CChar(","))

                                    ' At least two fields are required on every line, whichever
                                    ' column numbers the mapping file names; in this method
                                    ' bHasError = True marks a usable record.
                                    If sArrReadLine.Length >= 2 Then
                                        bHasError = True 'Valid record.
                                    Else
                                        bHasError = False
                                        bIsOk = False
                                        msErrorMsg = mGlobal.GetLangString(692) & ":-" & sFilePath             '*** Columns are not selected properly as per the defined ColumnNoMapping file
                                        ' Jumps past the loop to PROC_EXIT, so no further lines
                                        ' are read and the result is False.
                                        GoTo PROC_EXIT
                                    End If

                                    If bHasError Then
                                        'Check if a feed name has a comman in the name
                                        If sArrReadLine(miColNo_Feed - 1).Contains("""") Then
                                            bHasQuote = True
                                        Else
                                            bHasQuote = False
                                        End If
                                        If bHasQuote = True Then
                                            sArrReadLine(miColNo_Feed - 1) = sArrReadLine(miColNo_Feed - 1).Remove(sArrReadLine(miColNo_Feed - 1).Length - 1)
                                            sArrReadLine(miColNo_Feed - 1) = sArrReadLine(miColNo_Feed - 1).Remove(0, 1)
                                        End If

                                        'Check if the price is numeric.
                                        sArrReadLine(miColNo_Price - 1) = sArrReadLine(miColNo_Price - 1).Replace(cProgramSettings.Currency, "")
                                        ' The currency symbol from program settings has just been
                                        ' stripped, so with a $ setting the field $12.50 becomes
                                        ' 12.50 and passes IsNumeric.
                                        If IsNumeric(sArrReadLine(miColNo_Price - 1)) Then
                                            bHasError = True
                                        Else
                                            bHasError = False
                                            bIsOk = False
                                            msErrorMsg = sFilePath & " " & mGlobal.GetLangString(772)     '*** skipped due to invalid data - price not numeric
                                        End If

                                        'Added row to datatable if critical values are present.
                                        If bHasError Then
                                            If sArrReadLine.Length >= 2 Then
                                                oRow = moDT_SingleMillCSVData.NewRow()
                                                ' Every row is tagged with the mill selected in
                                                ' cboMills, which LoadCSVDataInGrid later matches
                                                ' against mill_id in the master feedbank.
                                                oRow(msCol_Plant) = cboMills.SelectedItem
                                                oRow(msCol_FeedName) = sArrReadLine(miColNo_Feed - 1).Trim
                                                ' The price is kept as trimmed text; it is converted
                                                ' to a number only at import time.
                                                oRow(msCol_ImportPriceCSV) = sArrReadLine(miColNo_Price - 1).Trim
                                                moDT_SingleMillCSVData.Rows.Add(oRow)
                                            End If
                                        Else
                                            bIsOk = False
                                            msErrorMsg = sFilePath & " " & mGlobal.GetLangString(772)     '*** skipped due to invalid data - price not numeric
                                        End If
                                    End If
                                End If
                            Loop

' Target of the GoTo for a short line; the reader is still closed in Finally.
PROC_EXIT:
                        Else
                            bIsOk = False
                            msErrorMsg = msErrorMsg
                        End If
                    Else
                        bIsOk = False
                        msErrorMsg = sFilePath & " " & mGlobal.GetLangString(705)               '*** file is being used in another process.
                    End If
                Else
                    bIsOk = False
                End If
            End If

            ' Exit Function still runs Finally, which assigns the return value from bIsOk.
            Exit Function

        Catch ex As Exception
            bIsOk = False
            msErrorMsg = mGlobal.GetLangString(692) & ":-" & sFilePath
            moException.HandleException(ex)

        Finally
            If Not oSR Is Nothing Then
                oSR.Close()
                oSR = Nothing
            End If

            ' Setting the return value here means every path, including the exception path,
            ' reports bIsOk.
            CheckValidImportCSVFile = bIsOk
        End Try

    End Function

    ''' <summary>
    ''' Probes by opening the file for reading, sharing reads. A file held open for writing by
    ''' another process counts as locked. A missing file reports as not locked.
    ''' </summary>
    Private Function IsFileLocked(ByVal sFile As String) As Boolean
        Dim bIsLocked As Boolean = True
        Dim oFs As IO.FileStream = Nothing

        Try
            If IO.File.Exists(sFile) Then
                ' Opening with FileShare.Read fails if another process has the file open for
                ' writing; the exception lands in the Catch and reports the file as locked.
                oFs = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                oFs.Close()
                oFs.Dispose()

            Else
                bIsLocked = False
            End If

            ' Reached after a successful probe or for a missing file, so both cases report not
            ' locked.
            bIsLocked = False
        Catch ex As Exception
            bIsLocked = True
        Finally
            If Not oFs Is Nothing Then
                oFs.Close()
            End If
            oFs = Nothing
            GC.Collect()
            IsFileLocked = bIsLocked
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as any CSV feed name matches a Name in the master feed table, across
    ''' all mills. LoadCSVDataInGrid uses this to reject a file with no known feeds before it builds
    ''' the grid.
    ''' </summary>
    Private Function CheckAtLeastOnefeedPresentInMFB() As Boolean

        Dim bFoundRecord As Boolean = False
        Dim lCount As Integer = 0
        Dim sCriteria As String = ""
        Dim aryDataRows() As DataRow = Nothing
        Dim sName As String = ""

        CheckAtLeastOnefeedPresentInMFB = False

        Try

            If Not moDT_SingleMillCSVData Is Nothing AndAlso moDT_SingleMillCSVData.Rows.Count > 0 Then
                For lCount = 0 To moDT_SingleMillCSVData.Rows.Count - 1
                    sName = moDT_SingleMillCSVData.Rows(lCount)(msCol_FeedName).ToString.Trim
                    ' "" & sName turns Nothing into an empty string before it is quoted for the
                    ' DataTable filter.
                    sCriteria = msCol_NameFeed & "=" & moGlobalGen.QuotedString("" & sName, False)

                    If Not moDT_MasterFeedDetails Is Nothing Then
                        aryDataRows = moDT_MasterFeedDetails.Select(sCriteria)
                        If Not aryDataRows Is Nothing Then
                            If aryDataRows.Length > 0 Then
                                bFoundRecord = True
                                Exit For        'Exit for loop only if at least one feed is found into MFB.
                            End If
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckAtLeastOnefeedPresentInMFB = bFoundRecord
        End Try

    End Function

    ''' <summary>
    ''' Loads the master feedbank, then lists each CSV feed that exists in it for its mill, with its
    ''' CSV price, once per feed and mill pair. Grid row 0 is added first and frozen as the
    ''' select-all row, and each feed after it gets the next row index, which is recorded in
    ''' moDT_SourceIDDetails. Returns True when at least one feed matched by name; on the failure
    ''' paths it shows a message and disables Load.
    ''' </summary>
    Private Function LoadCSVDataInGrid() As Boolean
        Dim aryDR() As DataRow = Nothing
        Dim bIsOK As Boolean = False
        Dim nCurrentRowNum As Integer = 1
        Dim dr As DataRow = Nothing
        Dim oView As DataView = Nothing

        Dim dtTemp As DataTable = Nothing
        Dim sMill As String = ""
        Dim sFeedName As String = ""
        Dim sCriteria As String = ""
        Dim nFeedIndex As Integer = 0
        Dim nRow As Integer = 1
        Dim nMillRecordCount As Integer = 0

        LoadCSVDataInGrid = False

        Try
            If cboMills.Text <> "" Then
                ' The tracking table is created on first use and only emptied after that, so it
                ' keeps the columns the duplicate filter below needs.
                If moDT_SourceIDDetails Is Nothing Then
                    moDT_SourceIDDetails = New DataTable
                    moDT_SourceIDDetails.Columns.Add("RowIndex", Type.GetType("System.Int32"))
                    moDT_SourceIDDetails.Columns.Add(msCol_FeedName)
                    moDT_SourceIDDetails.Columns.Add("IsFeedAdded")
                    moDT_SourceIDDetails.Columns.Add("MillID")
                Else
                    moDT_SourceIDDetails.Rows.Clear()
                End If

                grdFeedPriceImported.Rows.Clear()

                ' A new master feed object replaces any earlier one, so prices saved later go
                ' through the feeds loaded here.
                moMasterFeeds = New cFeed_Master
                If Not moMasterFeeds Is Nothing Then
                    moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                    ' If loading fails, moDT_MasterFeedDetails keeps its earlier table, or Nothing
                    ' on a first load, in which case the presence check below finds no feed.
                    If moMasterFeeds.GetFeedDetails Then
                        moDT_MasterFeedDetails = moMasterFeeds.FeedsDataTable
                    End If
                End If

                If CheckAtLeastOnefeedPresentInMFB() Then
                    bIsOK = True
                    grdFeedPriceImported.Rows.Clear()
                    If Not moDT_SingleMillCSVData Is Nothing Then
                        If moDT_SingleMillCSVData.Rows.Count > 0 Then
                            oView = moDT_SingleMillCSVData.DefaultView
                            ' Sorting by feed name and replacing the table with ToTable lists
                            ' feeds alphabetically; the row indexes below follow this sorted
                            ' order.
                            oView.Sort = msCol_FeedName
                            moDT_SingleMillCSVData = oView.ToTable

                            For nFeedIndex = 0 To moDT_SingleMillCSVData.Rows.Count - 1
                                sFeedName = moDT_SingleMillCSVData.Rows(nFeedIndex)(msCol_FeedName)
                                sMill = moDT_SingleMillCSVData.Rows(nFeedIndex)(msCol_Plant)

                                ' This filter matches both name and mill, so a feed known only
                                ' under another mill is skipped here even though it passed the
                                ' name-only check.
                                sCriteria = msCol_NameFeed & "=" & moGlobalGen.QuotedString("" & sFeedName, False) & " AND mill_id=" & moGlobalGen.QuotedString(sMill, False)
                                If Not moDT_MasterFeedDetails Is Nothing Then     'Selecting feed only from currently selected Mill.
                                    aryDR = moDT_MasterFeedDetails.Select(sCriteria)

                                    If Not aryDR Is Nothing Then
                                        If aryDR.Length > 0 Then    'Check whether at least one record is returned or not from company master feedbnk.
                                            ' This second filter runs on the tracking table, whose
                                            ' columns are FeedName and MillID rather than Name and
                                            ' mill_id.
                                            sCriteria = msCol_FeedName & "=" & moGlobalGen.QuotedString(sFeedName, False) & " AND MillID =" & moGlobalGen.QuotedString(sMill, False)

                                            'If feed is present into MFB, then check whether it is already seleccted or not.
                                            aryDR = moDT_SourceIDDetails.Select(sCriteria)
                                            If Not aryDR Is Nothing Then
                                                ' An empty result means this feed and mill pair is
                                                ' not yet in the grid, so a repeated CSV line is
                                                ' shown only once; for example, two Corn lines for
                                                ' the same mill give one grid row.
                                                If aryDR.Length = 0 Then
                                                    ' The first matching feed creates row 0, which is
                                                    ' frozen and used only for its checkbox, the
                                                    ' select-all control handled in CellContentClick.
                                                    If grdFeedPriceImported.RowCount = 0 Then
                                                        nRow = grdFeedPriceImported.Rows.Add()
                                                        grdFeedPriceImported.Rows.Item(nRow).Frozen = True
                                                    End If

                                                    ' nCurrentRowNum starts at 1 and advances only when
                                                    ' a row is added, so it always equals the index of
                                                    ' the row just added.
                                                    grdFeedPriceImported.Rows.Add()
                                                    grdFeedPriceImported.Rows(nCurrentRowNum).Cells(msCol_FeedName).Value = "" & sFeedName
                                                    grdFeedPriceImported.Rows(nCurrentRowNum).Cells(msCol_ImportPriceCSV).Value = "" & moDT_SingleMillCSVData.Rows(nFeedIndex)(msCol_ImportPriceCSV)

                                                    'Storing feed name and row index in table stats(this will help to populate fix and calc prices).
                                                    dr = moDT_SourceIDDetails.NewRow()
                                                    dr(msCol_FeedName) = sFeedName
                                                    dr("RowIndex") = nCurrentRowNum
                                                    dr("IsFeedAdded") = "Y"
                                                    dr("MillID") = sMill
                                                    moDT_SourceIDDetails.Rows.Add(dr)

                                                    nCurrentRowNum = nCurrentRowNum + 1
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' RowCount is still 0 when no feed matched its mill, because row 0 is
                            ' created only together with the first feed.
                            If grdFeedPriceImported.RowCount = 0 Then
                                MessageBox.Show(mGlobal.GetLangString(770) & Space(1) & mGlobal.GetLangString(704) & vbCrLf & mGlobal.GetLangString(693), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                bIsOK = False
                                btnLoad.Enabled = False
                            Else
                                ' After a load only Clear All is enabled; Accept becomes available
                                ' once a checkbox is ticked.
                                SetButtonStatus(False, False, True, False)
                            End If
                        End If
                    End If

                Else
                    MessageBox.Show(mGlobal.GetLangString(771) & Space(1) & mGlobal.GetLangString(688) & vbCrLf & mGlobal.GetLangString(693), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    bIsOK = False
                    btnLoad.Enabled = False
                End If

                ' Colours are reapplied after every load attempt, including one that added no
                ' rows.
                Call SetColorSettings()
            Else
                MessageBox.Show(mGlobal.GetLangString(337), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                bIsOK = False
                btnLoad.Enabled = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            dr = Nothing
            LoadCSVDataInGrid = bIsOK
        End Try
    End Function

    Private Sub SetColorSettings()

        Dim oColorSetting As cColorSetting = New cColorSetting

        Try
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdFeedPriceImported)
            oColorSetting.ApplyColorSetting_ForGrid(grdFeedPriceImported)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' For each ticked data row, takes the feed name, the import price and the checkbox column's
    ''' header, and SaveFeedPrice stores the converted price in moMasterFeeds; rows that fail are
    ''' written to the log. A single SaveFeedDetails call then writes all marked prices. A message
    ''' and the View Log button appear when any row failed.
    ''' </summary>
    Private Function ImportPriceUsingCSVFile() As Boolean

        Dim lIndex As Integer = 0
        Dim nPrice As Double = 0
        Dim sColumnHeader As String = ""
        Dim sFeedName As String = ""
        Dim sFeedID As String = ""
        Dim bFeedPriceSuccessfullySavedIntoDB As Boolean = False
        Dim bSaveIntoMasterFeeds As Boolean = False

        Try
            moLog = New cLogDetails

            ' The log file is SingleMillImportPriceLog in the application folder, and it is opened
            ' and closed around each failure line.
            moLog.AppendToFile = False
            moLog.ApplicationName = mGlobal.GetLangString(1)                                                                '*** Set Application Name.
            moLog.ImportExportFileName = lblSelectedFile.Text                                                               '*** Import File Path.
            moLog.AppProcessType = cLogDetails.ProcessType.Other                                                '*** Processing Start
            moLog.LogFileName = Application.StartupPath & "\" & "SingleMillImportPriceLog"                                  '*** Set Log File Name.

            'Force Grid to Commit any Edits Possibly Done.
            If grdFeedPriceImported.CurrentCell.IsInEditMode Then
                grdFeedPriceImported.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
                grdFeedPriceImported.EndEdit()
            End If

            ' Starts at 1 to skip the select-all row at index 0.
            For lIndex = 1 To grdFeedPriceImported.RowCount - 1

                sFeedID = Convert.ToString(grdFeedPriceImported.Rows(lIndex).Tag)

                ' EditedFormattedValue reads the checkbox state including any uncommitted edit.
                If grdFeedPriceImported.Rows(lIndex).Cells(miCol_SelectedMill).EditedFormattedValue = True Then
                    ' The header text equals the mill shown in cboMills, set by
                    ' cboMills_SelectedIndexChanged, and is passed to SaveFeedPrice as the mill
                    ' id.
                    sColumnHeader = "" & grdFeedPriceImported.Columns(miCol_SelectedMill).HeaderText
                    sFeedName = "" & grdFeedPriceImported.Rows(lIndex).Cells(msCol_FeedName).Value.ToString.Trim

                    Dim oNFInfo As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
                    Dim sThousandSeparator As String = oNFInfo.NumberDecimalSeparator

                    ' sThousandSeparator holds the culture's decimal separator; when that
                    ' separator is a comma, dots in the price text are replaced, so 12.5 becomes
                    ' 12,5 before CDbl1 parses it.
                    If sThousandSeparator = "." Then
                        nPrice = moGlobalGen.CDbl1("" & grdFeedPriceImported.Rows(lIndex).Cells(miCol_Price).Value)
                    ElseIf sThousandSeparator = "," Then
                        nPrice = moGlobalGen.CDbl1("" & grdFeedPriceImported.Rows(lIndex).Cells(miCol_Price).Value.ToString.Replace(".", ","))
                    End If
                    oNFInfo = Nothing

                    bFeedPriceSuccessfullySavedIntoDB = SaveFeedPrice(sFeedName, sColumnHeader, nPrice)
                    If bFeedPriceSuccessfullySavedIntoDB Then
                    Else
                        moLog.OpenLogFile()
                        Call moLog.WriteLineIntoLogfile(mGlobal.GetLangString(8) & Space(1) & sFeedName & Space(1) & mGlobal.GetLangString(686) & _
                                                        Space(1) & sColumnHeader, False)     '*** 686 =  cannot be stored in the Database.

                        moLog.CloseLogFile()
                        bSaveIntoMasterFeeds = True
                    End If
                End If
            Next
            ' ImportOnlyPrices is set before the single save that writes every feed SaveFeedPrice
            ' marked as edited.
            moMasterFeeds.ImportOnlyPrices = True
            If moMasterFeeds.SaveFeedDetails Then
                lblStatus.Text = mGlobal.GetLangString(780)
                bFeedPriceSuccessfullySavedIntoDB = True
            Else
                bFeedPriceSuccessfullySavedIntoDB = False
            End If
            ' Accept is disabled after a run; ticking a checkbox enables it again through
            ' CellContentClick.
            btnAccept.Enabled = False

            ' bSaveIntoMasterFeeds becomes True only when at least one row failed in
            ' SaveFeedPrice, which is when the log has lines to show.
            If bSaveIntoMasterFeeds Then
                MessageBox.Show(mGlobal.GetLangString(687), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                btnViewLog.Enabled = True
                btnViewLog.Visible = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Looks up the feed by name and mill in moDT_MasterFeedDetails, then updates that feed inside
    ''' moMasterFeeds through its FeedIndex: it marks the feed edited, stores the price converted to
    ''' per metric ton and stamps today's date. Nothing is written to the database here;
    ''' ImportPriceUsingCSVFile saves all edits afterwards. Returns False when no row matches.
    ''' </summary>
    Private Function SaveFeedPrice(ByVal sFeedName As String, ByVal sMillId As String, ByVal nPrice As Double) As Boolean

        Dim sCriteria As String = ""
        Dim aryDR() As DataRow = Nothing
        Dim bFeedPriceSuccessfullySavedIntoDB As Boolean = False
        Dim lCount As Integer = 0
        Dim nFeedIndex As Integer = 0

        Try
            If moDT_MasterFeedDetails.Rows.Count > 0 Then
                sCriteria = "Name=" & moGlobalGen.QuotedString("" & sFeedName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString("" & sMillId, False)
                aryDR = moDT_MasterFeedDetails.Select(sCriteria)

                If Not aryDR Is Nothing Then
                    If aryDR.Length > 0 Then
                        ' Only the first match is used when several rows share the name and mill.
                        nFeedIndex = aryDR(0)("FeedIndex")
                        moMasterFeeds.IsFeedEdited(nFeedIndex) = True
                        ' The combo's selected index is passed as the PricingUnit, which relies on
                        ' FillPricingUnit adding units in enum order.
                        moMasterFeeds.FeedPrice(nFeedIndex) = ConvertImportedPrice(nPrice, moGlobalGen.CInt1("" & cboPriceUnit.SelectedIndex))
                        ' The stored price is already per metric ton, so the feed object is told
                        ' to skip its own unit conversion.
                        moMasterFeeds.SkipUnitConversion = True
                        moMasterFeeds.PriceLastEditedOn(nFeedIndex) = Now.Date
                        bFeedPriceSuccessfullySavedIntoDB = True
                    Else
                        bFeedPriceSuccessfullySavedIntoDB = False
                    End If
                End If
            End If

        Catch ex As Exception
            bFeedPriceSuccessfullySavedIntoDB = False
            moException.HandleException(ex)
        Finally
            SaveFeedPrice = bFeedPriceSuccessfullySavedIntoDB
        End Try

    End Function

    ''' <summary>
    ''' Converts a price in the selected unit to a per-metric-ton value, using 2000 lb per US ton
    ''' and 0.907 metric tons per US ton. For example, 0.10 per lb gives 0.10 × 2000 / 0.907 ≈
    ''' 220.51, and 10 per 100 lb gives the same 220.51. Likewise, 0.20 per kg and 20 per 100 kg
    ''' both give 200. A zero price or an unhandled unit returns 0.
    ''' </summary>
    Public Function ConvertImportedPrice(ByVal nPrice As Single, ByVal uPricingUnit As LanriVex.mGlobal.PricingUnit) As Single

        Dim nFactor As Single = 0
        Dim nVal As Single = 0

        ' The arithmetic is in Single, so the Double price passed by SaveFeedPrice is narrowed on
        ' entry.
        ConvertImportedPrice = 0

        Try
            If nPrice <> 0 Then
                Select Case uPricingUnit
                    Case LanriVex.mGlobal.PricingUnit.Unit_PerLb        '== 0
                        nVal = nPrice * 2000 / 0.907

                    Case LanriVex.mGlobal.PricingUnit.Unit_Per100Lb     '== 1  = MT / 100kg  
                        nVal = (nPrice / 100) * 2000 / 0.907

                    Case LanriVex.mGlobal.PricingUnit.Unit_PerTon        '== 2
                        ' A per-US-ton price divided by 0.907 gives the per-metric-ton price; for
                        ' example, 200 becomes about 220.51.
                        nVal = nPrice / 0.907

                    Case LanriVex.mGlobal.PricingUnit.Unit_PerKg        '== 3
                        nFactor = 1000
                        nVal = nPrice * nFactor

                    Case LanriVex.mGlobal.PricingUnit.Unit_Per100Kg     '== 4 = LT / 100 lb
                        nFactor = 1000
                        nVal = (nPrice / 100) * nFactor

                    Case LanriVex.mGlobal.PricingUnit.Unit_PerTonne       '== 5
                        nFactor = 1
                        nVal = nPrice * nFactor

                End Select
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ConvertImportedPrice = nVal
        End Try

    End Function

    ''' <summary>
    ''' Drops the form's references to its tables and helper objects when the form closes.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        Try
            If Not moDT_SingleMillCSVData Is Nothing Then
                moDT_SingleMillCSVData = Nothing
            End If

            If Not moDT_MasterFeedDetails Is Nothing Then
                moDT_MasterFeedDetails = Nothing
            End If

            If Not moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails = Nothing
            End If

            moException = Nothing
            moMills = Nothing
            moGlobalGen = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Resets the screen to its starting state: clears the file path, reloads the mill list,
    ''' empties the grid and both tables, and enables only Select File. Reloading the mills drops
    ''' the selection, so the default mill is selected again, which raises
    ''' cboMills_SelectedIndexChanged to rename the checkbox column.
    ''' </summary>
    Private Sub ClearAll()
        Try
            lblSelectedFile.Text = ""
            Call FillMills(cboMills)
            grdFeedPriceImported.Rows.Clear()

            If Not moDT_SingleMillCSVData Is Nothing Then
                moDT_SingleMillCSVData.Rows.Clear()
            End If

            If Not moDT_SourceIDDetails Is Nothing Then
                moDT_SourceIDDetails.Rows.Clear()
            End If
            oStatusStrip.Text = ""
            SetButtonStatus(True, False, False, False)
            ' When the current index differs from the default, it is left as it is; otherwise, or
            ' when nothing is selected, the default index is set.
            If cboMills.SelectedIndex <> -1 Then
                If cboMills.SelectedIndex <> miDefaultMillIndex Then
                Else
                    cboMills.SelectedIndex = miDefaultMillIndex
                End If
            Else
                cboMills.SelectedIndex = miDefaultMillIndex
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Scans the mills for the first one flagged as default and records its position in
    ''' miDefaultMillIndex; returns its id, or an empty string when no mill is flagged or the lookup
    ''' fails.
    ''' </summary>
    Private Function GetDefaultMill() As String

        Dim oMill As cMill = Nothing
        Dim lIndex As Integer = 0
        Dim sMillId As String = ""

        Try
            oMill = New cMill()

            If oMill.GetMills(True) Then

                For lIndex = 0 To oMill.NoOfMills - 1
                    If oMill.IsMillSetAsDefault(lIndex) Then
                        sMillId = oMill.MillID(lIndex)
                        miDefaultMillIndex = lIndex
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            sMillId = ""
        Finally
            GetDefaultMill = sMillId
        End Try

    End Function

#End Region

#Region "Form and Control Events"

    Private Sub frmSingleMillImportPriceCSV_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            DestroyCommonObjects()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub frmSingleMillImportPriceCSV_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ImeModeChanged

    End Sub

    ''' <summary>
    ''' Sets up the form in an order the grid depends on: the three text columns are added before
    ''' the default mill is selected. Selecting the mill raises cboMills_SelectedIndexChanged, which
    ''' appends the mill checkbox column at index 3.
    ''' </summary>
    Private Sub SingleMillImportPriceCSV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            SetFormProperties()
            Call FillMills(cboMills)
            Call FillPricingUnit()
            LoadFromLangFile()
            AddColumnsToGrid()
            lblDisplayDate.Text = DateTime.Now
            ' Only the miDefaultMillIndex side effect is used here; the returned id is ignored.
            GetDefaultMill()
            ' After FillMills the combo has no selection, so the -1 branch selects the default
            ' mill.
            If cboMills.SelectedIndex <> -1 Then
                If cboMills.SelectedIndex <> miDefaultMillIndex Then
                Else
                    cboMills.SelectedIndex = miDefaultMillIndex
                End If
            Else
                cboMills.SelectedIndex = miDefaultMillIndex
            End If
            SetButtonStatus(True, False, False, False)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shows the column-mapping error text when SelectSetup rejects the file's extension; the grid
    ''' is emptied whatever the outcome.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        If Not SelectSetup() Then
            MessageBox.Show(mGlobal.GetLangString(692), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        grdFeedPriceImported.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Validates and parses the file before building the grid; when validation fails, Load is
    ''' disabled until another file or mill is chosen.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click

        'Check whether selected csv file is proper or not.
        btnViewLog.Enabled = False
        ' The log button stays hidden until an import records failures.
        btnViewLog.Visible = False

        If CheckValidImportCSVFile(lblSelectedFile.Text) Then

            'Read entire csv file and load it to grid
            If LoadCSVDataInGrid() Then
                btnClearAll.Enabled = True
            End If

        Else
            btnLoad.Enabled = False
            MessageBox.Show(msErrorMsg, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' The return value is not used; results are reported through the status label, a message box
    ''' and the log.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Call ImportPriceUsingCSVFile()
    End Sub

    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click
        Try
            ' moLog is created by an import, and the button is shown only after an import logged
            ' failures.
            moLog.ShowLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the checkbox column in step with the chosen mill. On the first selection it appends a
    ''' checkbox column at index 3; after that it only renames that column's header, which
    ''' ImportPriceUsingCSVFile uses as the mill id. Changing the mill discards loaded rows, so the
    ''' file must be loaded again for the new mill.
    ''' </summary>
    Private Sub cboMills_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMills.SelectedIndexChanged
        Dim oColumn As DataGridViewCheckBoxColumn = Nothing

        oColumn = New DataGridViewCheckBoxColumn
        With oColumn
            .HeaderText = cboMills.Text
            .Width = 50
        End With

        ' Four columns means the checkbox column already exists, so the new column object is not
        ' added.
        If grdFeedPriceImported.ColumnCount = 4 Then
            grdFeedPriceImported.Columns(miCol_SelectedMill).HeaderText = cboMills.Text
        Else
            Call grdFeedPriceImported.Columns.Add(oColumn)
        End If

        grdFeedPriceImported.Rows.Clear()

        If Not moDT_SingleMillCSVData Is Nothing Then
            moDT_SingleMillCSVData.Rows.Clear()
        End If

        If Not moDT_SourceIDDetails Is Nothing Then
            moDT_SourceIDDetails.Rows.Clear()
        End If
        oColumn = Nothing

        ' Load is enabled only when a file path has already been chosen.
        If lblSelectedFile.Text <> "" Then
            SetButtonStatus(True, True, False, False)
        Else
            SetButtonStatus(True, False, False, False)
        End If

    End Sub

    ''' <summary>
    ''' Handles clicks in the mill checkbox column. Ticking row 0 ticks every row and enables
    ''' Accept, and unticking it clears every row and disables Accept. For a data row, ticking
    ''' enables Accept, and unticking disables it only when no data row is left ticked.
    ''' </summary>
    Private Sub grdFeedPriceImported_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedPriceImported.CellContentClick
        Dim nColumnIndex As Integer
        Dim lCount As Integer
        Dim lRowCount As Integer
        Dim nEachRowLoopItment As Integer = 0

        Try
            If e.RowIndex = 0 Then
                nColumnIndex = e.ColumnIndex
                If nColumnIndex = miCol_SelectedMill Then
                    ' EditedFormattedValue gives the new state during the click, before the edit
                    ' is committed.
                    If grdFeedPriceImported.Rows(0).Cells(miCol_SelectedMill).EditedFormattedValue = True Then
                        ' Loops from column 3 to the last column, which is the single checkbox
                        ' column created by cboMills_SelectedIndexChanged.
                        For lCount = miCol_SelectedMill To grdFeedPriceImported.Columns.Count - 1
                            grdFeedPriceImported.Rows(0).Cells(lCount).Value = True
                            For lRowCount = 0 To grdFeedPriceImported.Rows.Count - 1
                                grdFeedPriceImported.Rows(lRowCount).Cells(lCount).Value = True
                                SetButtonStatus(True, False, True, True)
                            Next
                        Next
                    Else
                        For lCount = miCol_SelectedMill To grdFeedPriceImported.Columns.Count - 1
                            grdFeedPriceImported.Rows(0).Cells(lCount).Value = False
                            For lRowCount = 0 To grdFeedPriceImported.Rows.Count - 1
                                grdFeedPriceImported.Rows(lRowCount).Cells(lCount).Value = False
                                SetButtonStatus(True, False, True, False)
                            Next
                        Next
                    End If
                End If
            Else
                nColumnIndex = e.ColumnIndex
                If nColumnIndex = miCol_SelectedMill Then
                    If grdFeedPriceImported.Rows(e.RowIndex).Cells(miCol_SelectedMill).EditedFormattedValue = True Then
                        SetButtonStatus(True, False, True, True)
                    Else
                        ' Counts unticked data rows from index 1; for example, with three data
                        ' rows Rows.Count is 4, so Accept is disabled only when the count reaches
                        ' 3.
                        For lCount = 1 To grdFeedPriceImported.Rows.Count - 1
                            If grdFeedPriceImported.Rows(lCount).Cells(nColumnIndex).EditedFormattedValue = False Then
                                nEachRowLoopItment = nEachRowLoopItment + 1
                            End If
                        Next

                        If nEachRowLoopItment = grdFeedPriceImported.Rows.Count - 1 Then
                            SetButtonStatus(True, False, True, False)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows progress text from the master feed object; DoEvents lets the label repaint while the
    ''' save keeps the UI thread busy.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sFeed As String) Handles moMasterFeeds.DisplayMessage
        lblStatus.Text = sFeed
        oStatusStrip.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Call ClearAll()
    End Sub

    ''' <summary>
    ''' Marks any comparison involving row 0 as handled, so the grid's default comparison is not
    ''' applied to the select-all row.
    ''' </summary>
    Private Sub grdFeedPriceImported_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles grdFeedPriceImported.SortCompare
        Try
            If e.RowIndex1 = 0 Then e.Handled = True
            If e.RowIndex2 = 0 Then e.Handled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLangFile()
        Try
            Me.Text = GetLangString(1)
            grpImportedData.Text = GetLangString(1)
            lblSelectedMill.Text = GetLangString(1070)
            lblImportedFeeds.Text = GetLangString(1057)
            lblDate.Text = GetLangString(214)
            grpSelectFormat.Text = GetLangString(660)
            lblPriceUnit.Text = GetLangString(1049)
            lblSelectMill.Text = GetLangString(1010)
            btnLoad.Text = GetLangString(1053)
            lblSelectFile.Text = GetLangString(684)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
