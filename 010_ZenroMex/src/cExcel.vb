' Exports the tables of a DataSet into one worksheet of a new Excel workbook driven through COM
' automation, then shows Excel, saves the sheet to a file, or both. A caller sets ExcelExportPath,
' Overwrite and the LangNames entries, then calls SendDataToExcel, which first runs
' ValidateSendToExcel. That check starts Excel through InitExcel, so the application, workbook and
' sheet fields are filled before any data is written. Each table is copied into an object array,
' written in one assignment below the previous table, and the run ends in ShowExcel or, for
' save-only, EndExcel.
Imports System.IO

Public Class cExcel
    ''' <summary>
    ''' Receives every caught exception; its WriteToLog flag decides whether messages point the user
    ''' to a log file.
    ''' </summary>
    Private moException As New cException
    ''' <summary>
    ''' Last failure text, set by validation, initialisation and export errors and read through
    ''' ErrorMessage.
    ''' </summary>
    Private msErrorMsg As String
    Private msExcelExportPath As String
    Private mbOverWriteFile As Boolean
    Private moExcelApp As Excel.Application
    Private moWorkBook As Excel.Workbook
    Private moWorkSheet As Excel.Worksheet
    ''' <summary>
    ''' Header labels for the language columns: index 0 replaces the header of column 2 and index 1
    ''' that of column 3.
    ''' </summary>
    Private msLangNames() As String


    ''' <summary>
    ''' SaveOnly and ShowAndSave both require a file path; ShowOnly and ShowAndSave both end with
    ''' Excel made visible.
    ''' </summary>
    Enum EnumExcelExportOptions
        ShowOnly = 1
        SaveOnly = 2
        ShowAndSave = 3
    End Enum

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return (msErrorMsg)
        End Get
    End Property

    Public Property ExcelExportPath() As String
        Get
            Return (msExcelExportPath)
        End Get
        Set(ByVal Value As String)
            msExcelExportPath = Value
        End Set
    End Property
    Public Property Overwrite() As String
        Get
            Return (mbOverWriteFile)
        End Get
        Set(ByVal Value As String)
            mbOverWriteFile = Value
        End Set
    End Property
    Public WriteOnly Property LangNames(ByVal iColIdx As Integer) As String
        Set(ByVal Value As String)
            ' ReDim Preserve sizes the array to exactly iColIdx, so setting index 1 and then index
            ' 0 shrinks it to one element; set 0 before 1.
            ReDim Preserve msLangNames(iColIdx)
            msLangNames(iColIdx) = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns True only when Excel started and, for a saving option, the path is set and either
    ''' free or an existing file that may be overwritten and is not read-only.
    ''' </summary>
    Private Function ValidateSendToExcel(ByVal uExportOption As EnumExcelExportOptions) As Boolean
        Try
            Dim bSaveOption As Boolean
            ValidateSendToExcel = True

            If (uExportOption = EnumExcelExportOptions.SaveOnly) Or _
                (uExportOption = EnumExcelExportOptions.ShowAndSave) Then
                bSaveOption = True
            Else
                bSaveOption = False
            End If

            ' Excel is started here, before the path checks, so a passing result also means the
            ' application, workbook and sheet fields are ready for writing.
            ValidateSendToExcel = InitExcel()

            If (ValidateSendToExcel) Then
                If (bSaveOption And msExcelExportPath = "") Then
                    ValidateSendToExcel = False
                    msErrorMsg = "Export file path not set."
                End If
            End If

            If (ValidateSendToExcel) Then
                If (bSaveOption And System.IO.File.Exists(msExcelExportPath)) Then
                    If (Not mbOverWriteFile) Then
                        ValidateSendToExcel = False
                        msErrorMsg = "'" & msExcelExportPath & "' Alreadys exists."
                    Else
                        ' The masked attribute value is nonzero only when the read-only flag is
                        ' set, and a nonzero value converts to True.
                        If (System.IO.File.GetAttributes(msExcelExportPath) And IO.FileAttributes.ReadOnly) Then
                            msErrorMsg = "Please check attributes of '" & msExcelExportPath & "'"
                            ValidateSendToExcel = False
                        End If
                    End If
                End If
            End If
        Catch excExcep As Exception
            ValidateSendToExcel = False
            msErrorMsg = "Error occurred in ValidateSendToExcel."
            If (moException.WriteToLog) Then
                msErrorMsg += " See log file for details."
            End If
            moException.HandleException(excExcep)
        End Try
    End Function
    ''' <summary>
    ''' With the default end indices of 1, a start such as (2, 3) is not exceeded, so only that
    ''' single cell C2 changes.
    ''' </summary>
    Public WriteOnly Property RangeBold(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, _
     Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Boolean

        Set(ByVal Value As Boolean)
            Dim rngCell As Excel.Range
            Try
                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    rngCell = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                      moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    rngCell.Font.Bold = Value
                Else
                    rngCell = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    rngCell.Font.Bold = Value
                End If
            Catch excExcep As Exception
                moException.HandleException(excExcep)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Codes not listed leave the initial empty string, which the Finally block returns.
    ''' </summary>
    Public Function GetLanguageName(ByVal sLangId As String) As String
        Dim sLngName As String = ""
        Try
            Select Case sLangId
                Case "ENG"
                    sLngName = "English"
                Case "SPN"
                    sLngName = "Spanish"
                Case "POR"
                    sLngName = "Portuguese"
                Case "ITA"
                    sLngName = "Italian"
                Case "FRE"
                    sLngName = "French"
                Case "GER"
                    sLngName = "German"
                Case "RUS"
                    sLngName = "Russian"
                Case "CHI"
                    sLngName = "Chinese"
                Case "JAP"
                    sLngName = "Japanese"
                Case "POL"
                    sLngName = "Polish"
                Case "TRK"
                    sLngName = "Turkish"
                Case "KOR"
                    sLngName = "Korean"
                Case "THI"
                    sLngName = "Thai"
                Case "VIE"
                    sLngName = "Vietnamese"
            End Select

        Catch excExcep As Exception
            moException.HandleException(excExcep)
        Finally
            GetLanguageName = sLngName
        End Try
    End Function
    Public Function SendDataToExcel(ByVal oDataSet As DataSet, _
    ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, _
    Optional ByVal uExportOption As EnumExcelExportOptions = EnumExcelExportOptions.ShowOnly, _
    Optional ByVal bPrintColumnName As Boolean = False, _
    Optional ByVal bColumnAutoFit As Boolean = False, _
    Optional ByVal bApplyDataType As Boolean = False) _
    As Boolean
        Dim sCellAddress As String = String.Empty
        Dim sEndCellAddress As String
        Dim sStartCellAddress As String
        Dim sAlphabets As String
        Dim sAlphaUpperAddr As String
        Dim iAlphaUpperAddrLen As Integer
        Dim iAddrLastIdx As Integer
        Dim oDataTable As DataTable
        Dim iRow As Integer
        Dim iCol As Integer
        Dim oDataRange As Excel.Range
        Dim oColRange As Excel.Range
        Dim oCurRange As Excel.Range
        Dim iColCount As Integer
        Dim oTextArray(,) As Object
        Dim iStartDataRow As Integer
        Dim iTextDtRow As Integer
        Dim aiAryDtColPos() As Integer
        Dim iAryDtColCnt As Integer
        Dim aiAryDtColIdx() As Integer
        Dim iStartLangRow As Integer
        Dim iStartLangCol As Integer

        ' Column letters are picked from this string by position, so the two-letter logic below
        ' works in base 26.
        sAlphaUpperAddr = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        iAlphaUpperAddrLen = sAlphaUpperAddr.Length

        ' indicates what need to be printed in row namely Language Name and Dialect
        iStartLangRow = 2
        ' Column index 3 holds the second language; it is skipped entirely when msLangNames(1) is
        ' empty.
        iStartLangCol = 3


        Try
            SendDataToExcel = ValidateSendToExcel(uExportOption)

            If SendDataToExcel Then
                ' each Table represnts one sheet
                For Each oDataTable In oDataSet.Tables

                    ' initialize array for add print on Excel
                    ReDim oTextArray(oDataTable.Rows.Count, oDataTable.Columns.Count)
                    iTextDtRow = 0
                    ' first row of table represents Header name (i.e Text, Record Number, RECORD_TEXT)

                    ' Each table collects its own string columns, from an empty list.
                    iAryDtColCnt = 0
                    ' An upper bound of -1 gives an empty array, so Length is 0 until a string
                    ' column is found.
                    ReDim aiAryDtColPos(-1)

                    If bPrintColumnName Then
                        ' one col of Excel
                        For iCol = 0 To oDataTable.Columns.Count - 1
                            ' And does not short-circuit, so msLangNames(1) is read on every
                            ' column and LangNames(1) must be set before any export.
                            If iCol = iStartLangCol And msLangNames(1) = "" Then
                                Continue For
                            End If

                            ' Ordinary headers get five trailing spaces, widening them when
                            ' columns are auto-fitted.
                            oTextArray(iTextDtRow, iCol) = "" & oDataTable.Columns.Item(iCol).ColumnName & Space(5)


                            If (iCol = iStartLangRow) Then
                                oTextArray(iTextDtRow, iCol) = "" & msLangNames(0)
                            ElseIf (iCol = iStartLangCol) Then
                                oTextArray(iTextDtRow, iCol) = "" & msLangNames(1)
                            End If
                        Next

                        ' start print on next row
                        iTextDtRow = iTextDtRow + 1
                    End If

                    ' apply datatype to scientific , customized number text
                    If bApplyDataType Then
                        For iCol = 0 To oDataTable.Columns.Count - 1
                            If iCol = iStartLangCol And msLangNames(1) = "" Then
                                Continue For
                            End If

                            ' look only for string datatype
                            If oDataTable.Columns.Item(iCol).DataType.ToString = "System.String" Then
                                ReDim Preserve aiAryDtColPos(iAryDtColCnt)
                                ' Positions are stored 1-based because Range.Columns, used below,
                                ' counts from 1 within the target range.
                                aiAryDtColPos(iAryDtColCnt) = iCol + 1
                                iAryDtColCnt = iAryDtColCnt + 1
                            End If
                        Next

                    End If

                    ' loop for printing rows
                    For iRow = 0 To oDataTable.Rows.Count - 1
                        ' loop fo prining cols
                        For iCol = 0 To oDataTable.Columns.Count - 1
                            If iCol = iStartLangCol And msLangNames(1) = "" Then
                                Continue For
                            Else
                                ' Prefixing "" turns each value, including DBNull, into a string
                                ' before it is written.
                                oTextArray(iTextDtRow, iCol) = "" & oDataTable.Rows.Item(iRow).ItemArray(iCol)
                            End If
                        Next
                        ' start print on Next row
                        iTextDtRow = iTextDtRow + 1
                    Next


                    ' A second letter is needed only when the last column passes Z, that is, when
                    ' columns plus start column minus 1 exceed 26.
                    If oDataTable.Columns.Count + iStartColIndex - 1 > iAlphaUpperAddrLen Then
                        ' Only two-letter addresses are built. For 30 columns from A, (29 \ 26) - 1 = 0
                        ' gives "A" and 29 Mod 26 = 3 gives "D", so the last column is "AD". This
                        ' holds up to 702 columns ("ZZ").
                        sCellAddress = sAlphaUpperAddr.Substring(((oDataTable.Columns.Count + iStartColIndex - 2) \ iAlphaUpperAddrLen) - 1, 1)
                    End If

                    ' adds AA  or AB  for excess number of cols
                    sCellAddress = sCellAddress & sAlphaUpperAddr.Substring((oDataTable.Columns.Count + iStartColIndex - 2) Mod iAlphaUpperAddrLen, 1)

                    'used mod operator to compute col addr i.e A....'AB'....'AC...


                    ' builds cell address mentioned 1 to start row data from
                    sStartCellAddress = Chr(64 + iStartColIndex)
                    ' With start row 1, start column 1, 3 columns and 5 rows this gives "A1:C6": 6
                    ' rows, covering header plus data. Chr(64 + n) gives a single letter, so the
                    ' start column must be 1 to 26.
                    sEndCellAddress = String.Format(sStartCellAddress & iStartRowIndex & ":{0}{1}", sCellAddress, oDataTable.Rows.Count + iStartRowIndex)
                    ' The first row is bolded across this many columns below, with or without data types.
                    iColCount = oDataTable.Columns.Count

                    If bApplyDataType Then
                        ' set DataType of cell to Text so that 0 is not omitted at the start of sting
                        If aiAryDtColPos.Length > 0 Then
                            ' The range spans every table column, so the 1-based positions in
                            ' aiAryDtColPos line up with the string columns.
                            oCurRange = moWorkSheet.Range(sEndCellAddress).Columns
                            iColCount = oCurRange.Count
                            For iAryDtColCnt = 0 To aiAryDtColPos.Length - 1
                                oColRange = oCurRange.Columns(aiAryDtColPos(iAryDtColCnt))

                                ' Text format set before the values are assigned keeps strings
                                ' such as "007" from becoming numbers.
                                oColRange.NumberFormat = "@" ' to change the format to Text - useful for prerservation of 0 before any nember
                                ReleaseObject(oColRange)
                            Next
                            ' release the contained obj
                            ReleaseObject(oCurRange)
                        End If
                    End If

                    ' The whole table goes to Excel in one COM call instead of one call per cell.
                    moWorkSheet.Range(sEndCellAddress).Value2 = oTextArray

                    Erase oTextArray

                    ' reset of cell address to be empty
                    sCellAddress = ""
                    ' start printing on next table below this one (since first row will have header name)
                    iStartRowIndex = iStartRowIndex + oDataTable.Rows.Count
                    ' if first row has table name then reserve it and start printing from second row
                    If bPrintColumnName Then
                        iStartRowIndex = iStartRowIndex + 1
                    End If
                Next

                ' bolds the first row
                oDataRange = moWorkSheet.Range(moWorkSheet.Cells(1, 1), moWorkSheet.Cells(1, iColCount))
                oDataRange.Font.Bold = True
            End If
            If bColumnAutoFit Then
                ' Fetch entire range (or) get data range
                oCurRange = moWorkSheet.UsedRange.Columns
                iColCount = oCurRange.Count
                ' from first col to last col fetch each col object
                For iCol = 1 To iColCount
                    oColRange = oCurRange.Columns(iCol)
                    ' auto fit the column
                    oColRange.AutoFit()
                    ReleaseObject(oColRange)
                Next

                ' release the contained obj
                ReleaseObject(oCurRange)
            End If

            ' release dataset
            oDataSet = Nothing

            If SendDataToExcel And ((uExportOption = EnumExcelExportOptions.SaveOnly) Or _
                (uExportOption = EnumExcelExportOptions.ShowAndSave)) Then
                ' The existing file is removed first; validation already required Overwrite for
                ' this case.
                If System.IO.File.Exists(msExcelExportPath) Then
                    System.IO.File.Delete(msExcelExportPath)
                End If
                ' DisplayAlerts was turned off in InitExcel, so SaveAs shows no prompts.
                moWorkSheet.SaveAs(msExcelExportPath)
            End If

            If (uExportOption = EnumExcelExportOptions.ShowAndSave) Or _
                (uExportOption = EnumExcelExportOptions.ShowOnly) Then
                ShowExcel()
            ElseIf (uExportOption = EnumExcelExportOptions.SaveOnly) Then
                ' Save-only leaves no visible window, so the workbook is closed and Excel quit.
                EndExcel()
            End If

        Catch excExcep As Exception
            SendDataToExcel = False
            msErrorMsg = "Error occurred in SendDataToExcel."
            If (moException.WriteToLog) Then
                msErrorMsg += "See log file for details."
            End If
            moException.HandleException(excExcep)
            ' The failed export is neither shown nor saved, so the hidden Excel it started is quit.
            If Not moExcelApp Is Nothing Then
                moExcelApp.Quit()
                moExcelApp = Nothing
            End If

        End Try
    End Function
    ''' <summary>
    ''' ByRef lets the Finally block clear the caller's variable even when releasing the COM object
    ''' fails.
    ''' </summary>
    Private Sub ReleaseObject(ByRef oExcelObject As Object)
        Try
            ' call this to relelase the excel created objects
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcelObject)
        Catch excExcep As Exception
            moException.HandleException(excExcep)

        Finally
            ' marriying the obj with value nolonger exists
            oExcelObject = Nothing
        End Try
    End Sub

    Public Function ShowExcel() As Boolean
        Try
            If Not moExcelApp Is Nothing Then
                moExcelApp.Visible = True
                moExcelApp.WindowState = Excel.XlWindowState.xlMaximized

                ShowExcel = True
            Else
                ShowExcel = False
                msErrorMsg = "Excel not initialized."
            End If
            ' Forces collection of released runtime wrappers so Excel references drop promptly.
            GC.Collect()
        Catch excExcep As Exception
            ShowExcel = False
            ' Makes the exception handler show its message for this failure.
            moException.ShowMessage = True
            moException.HandleException(excExcep)
        End Try
    End Function
    Private Function InitExcel() As Boolean
        Try
            Dim iSheetIdx As Integer
            moExcelApp = New Excel.Application
            moExcelApp.DisplayAlerts = False
            moWorkBook = moExcelApp.Workbooks.Add

            'since I want only one sheet will delete multiples sheets added by default by application
            iSheetIdx = moWorkBook.Sheets.Count
            ' The count is read again after each delete, so sheets are removed from the last one
            ' down until a single sheet is left.
            Do While (iSheetIdx > 1)
                moWorkSheet = moWorkBook.Sheets.Item(iSheetIdx)
                moWorkSheet.Delete()
                iSheetIdx = moWorkBook.Sheets.Count
            Loop

            ' After the loop iSheetIdx is 1, so the sole remaining sheet becomes the export
            ' target.
            moWorkSheet = moWorkBook.Sheets.Item(iSheetIdx)
            InitExcel = True
        Catch excExcep As Exception
            InitExcel = False
            msErrorMsg = "Error occurred in initializing excel."
            If (moException.WriteToLog) Then
                msErrorMsg += " See log file for details."
            End If
            moException.HandleException(excExcep)
        End Try
    End Function
    ''' <summary>
    ''' Must run after InitExcel; it drops references from sheet to application so Excel can exit.
    ''' </summary>
    Private Sub EndExcel()

        moWorkSheet = Nothing
        moWorkBook.Close()
        moWorkBook = Nothing

        moExcelApp.Quit()
        moExcelApp = Nothing
        ' to release all the com exceptions release all the created references
        GC.Collect()

    End Sub

End Class
