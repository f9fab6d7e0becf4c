' Drives Excel through COM interop to build reports: InitExcel starts a hidden Excel with a
' one-sheet workbook, the cell, range, formula and page members write values and formatting into
' the current worksheet, and ShowExcel, a save through the DataSet overload of SendDataToExcel, or
' EndExcel ends the session. Most members work on the shared moExcelApp, moWorkBook and
' moWorkSheet fields, so InitExcel, called directly or through that SendDataToExcel overload, must
' run before them. While Excel is in use the thread culture is switched to en-US and the previous
' culture is kept in fields, to be put back by EndExcel, ShowExcel(True) or the helpers that start
' their own temporary Excel. Most failures go to a cException handler and often leave a localized
' message in ErrorMessage instead of propagating. FastExport and FastImport move data between
' arrays, tab-separated text files and existing workbooks.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports System.Globalization


''' <summary>
''' ComClass exposes the class to COM clients under a class, interface and events GUID; the three
''' constants below repeat the same values, so changing one means changing it in both places.
''' </summary>
<Microsoft.VisualBasic.ComClass("8A73C3BC-3476-4b17-ADE6-E265FDF4B845", "64A7C6B7-D1AF-469b-A7C4-7B7E9CF20D3C", "5445A921-7C13-4cfe-A8CC-EE9DB1E3B4C1")> Public Class cExcelClass

#Region "COM GUIDs"
    Public Const ClassId As String = "8A73C3BC-3476-4b17-ADE6-E265FDF4B845"
    Public Const InterfaceId As String = "64A7C6B7-D1AF-469b-A7C4-7B7E9CF20D3C"
    Public Const EventsId As String = "5445A921-7C13-4cfe-A8CC-EE9DB1E3B4C1"
#End Region

    Public Delegate Sub ShowStatusEventHandler(ByRef sStatus As String)
    ''' <summary>
    ''' Raised once per cell while the DataSet overload of SendDataToExcel fills its array, with
    ''' text giving the 1-based row and column, so a handler sees progress for every single value
    ''' written.
    ''' </summary>
    Public Event ShowStatus As ShowStatusEventHandler

    ''' <summary>
    ''' Last localized failure text, set from GetLangString by InitExcel, ShowExcel, the export
    ''' validation, the DataSet export and FastImport, and read through ErrorMessage; nothing clears
    ''' it on success, so it can still hold an earlier message.
    ''' </summary>
    Private msErrorMsg As String

    'UPGRADE_NOTE: Object moException may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Private moException As New cException

    ' Range detail Structure 
    Private Structure RangeDetails
        Friend oRange As Excel.Range
        Friend oRangeBorderStyle As Microsoft.Office.Interop.Excel.Border
        Friend RangeFormat As Byte
        Friend oRnageForeColor As System.Drawing.Color
        Friend oRangeBackColor As System.Drawing.Color
        Friend oRangeAlignment As Byte
        Friend oRangeValue As Object
    End Structure

    ''' <summary>
    ''' Sized to one element by the constructor and grown by one with ReDim Preserve on each
    ''' AddRange call, so its length is the number of AddRange calls plus one.
    ''' </summary>
    Private moRangeInfo() As RangeDetails


    ' Excel Constants
    Private mnLeftMargin As Single
    ''' <summary>
    ''' Page margins in inches (constructor defaults 0.75 left and right, 1 top and bottom);
    ''' SetDefaultSettings multiplies them by 72 to get the points PageSetup expects, so 0.75
    ''' becomes 54 points.
    ''' </summary>
    Private mnRightMargin As Single
    Private mnTopMargin As Single
    Private mnBottomMargin As Single
    ''' <summary>
    ''' Holds only xlPortrait or xlLandscape, because the Orientation setter maps every other value
    ''' to portrait.
    ''' </summary>
    Private miOrientation As Microsoft.Office.Interop.Excel.XlPageOrientation

    ' XLS objects
    Private moExcelApp As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Set by InitExcel; moWorkSheet is the sheet every cell, range, formula and page method writes
    ''' to, and the XlsWorkSheet setter can point it at another sheet.
    ''' </summary>
    Private moWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Private moWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    ''' <summary>
    ''' Filled from the worksheet's PageSetup by SetDefaultSettings after margins and orientation
    ''' have been applied.
    ''' </summary>
    Private moPageSettings As Microsoft.Office.Interop.Excel.PageSetup


    ''' <summary>
    ''' Alignment codes compared against DisplayLogo's iLogoAlignment; any value other than 1 or 2
    ''' centres the logo, not only 3.
    ''' </summary>
    Private Const miLeftAlign As Integer = 1
    Private Const miRightAlign As Integer = 2
    Private Const miCenterAlign As Integer = 3

    ''' <summary>
    ''' Position recorded by the array overload of SendDataToExcel and by InserPageBreak; the page
    ''' break uses both, so its column is whatever the last of those calls left, 1 by default.
    ''' </summary>
    Private mnCurrentRow As Single
    Private miCurrentCol As Integer
    Private msSheetName As String
    ''' <summary>
    ''' Font settings that AddRange applies to each range it builds; the constructor sets Times New
    ''' Roman at 10 points, neither bold nor italic.
    ''' </summary>
    Private msFontName As String
    Private mbFontBold As Boolean
    Private mbFontItalic As Boolean

    ''' <summary>
    ''' Range most recently built by AddRange.
    ''' </summary>
    Private moRange As Excel.Range
    ''' <summary>
    ''' Excel number format used by PutValueInCell and set through RangeFormat; empty means the
    ''' cell's format is left alone, and "@" also makes PutValueInCell store numeric values as text.
    ''' </summary>
    Private msFormat As String = ""


    '' Start: Added on 6/10/2006
    Private moColor As System.Drawing.Color
    ''' <summary>
    ''' Wrap flag copied onto cells by PutValueInCell and MergeCells; it starts False.
    ''' </summary>
    Private mbWrapText As Boolean

    Private mbDisplayPageNo As Boolean

    '' End 6/10/2006


    Private mnFontSize As Single
    ''' <summary>
    ''' Number of AddRange calls so far, used as the upper bound of moRangeInfo.
    ''' </summary>
    Private miRangeIndex As Integer

    Private moRangeBackColor As System.Drawing.Color
    Private moRangeForeColor As System.Drawing.Color

    ' Add Range Vars
    Private moObject As Object
    '------------------------------------------------------------------------
    ' Added on 27/9/2006 
    ' Describ all Report Style Properties
    '------------------------------------------------------------------------
    ' Page Header details
    Private msPageHeader As String
    Private miPageHeaderAlignment As Windows.Forms.HorizontalAlignment
    Private mnPageHeaderFontSize As Single
    Private msPageHeaderFont As String
    Private mbPageHeaderBold As Boolean
    Private mbPageHeaderItalic As Boolean
    ' Page Footer detail
    Private msPageFooter As String
    Private miPageFooterAlignment As Windows.Forms.HorizontalAlignment
    Private mnPageFooterFontSize As Single
    Private msPageFooterFont As String
    Private mbPageFooterBold As Boolean
    Private mbPageFooterItalic As Boolean
    Private miPageFooterStyle As System.Drawing.FontStyle
    Private msExcelFileName As String
    Private moBorderStyle As Excel.Border
    Private moBorderPatteren As Excel.Border
    Private moPapersize As Excel.XlPaperSize
    ' Report Header detail
    Private msHeaderText As String
    Private miReportHeaderAlignment As Integer
    Private msReportHeaderFontname As String
    Private mnReportHeaderFontSize As Single
    Private mbReportHeaderBold As Boolean
    Private mbReportHeaderItalic As Boolean
    ' report Footer detail
    Private msReportFooterText As String
    Private miReportFooterAlignment As Integer
    Private msReportFooterFontName As String
    Private mnReportFooterFontSize As Single
    Private mbReportFooterBold As Boolean
    Private mbReportFooterItalic As Boolean
    ' Merge and comment Details
    Private miLastRowNo As Integer
    Private miLastColumnno As Integer
    Private miCurrentSheetNo As Integer
    ''' <summary>
    ''' When False, ValidateSendToExcel refuses to save over an existing file; set through
    ''' OverwriteFile.
    ''' </summary>
    Private mbOverWriteFile As Boolean
    Private msMacroProperty As String

    'New Added on 18 December 2006
    Public Enum EnumExcelExportOptions
        ''' <summary>
        ''' Decides what the DataSet export does after writing: ShowOnly leaves Excel visible and
        ''' unsaved, SaveOnly saves to ExcelExportPath and closes Excel, ShowAndSave saves and then
        ''' leaves Excel visible.
        ''' </summary>
        ShowOnly = 1
        SaveOnly = 2
        ShowAndSave = 3
    End Enum
    ''' <summary>
    ''' Picks a number format string through the RangeFormat setter, which holds the mapping from
    ''' each member to its Excel format code.
    ''' </summary>
    Public Enum XLCellFormat
        Numeric_Format = 1
        String_Format = 2
        Date_Format = 3
        Date_Format_Short = 4
        Numeric_Format3 = 5
        Numeric_Format4 = 6
    End Enum

    ''' <summary>
    ''' Loop counters of the DataSet export kept as fields, so they are shared by every call on this
    ''' instance and keep their last values between calls.
    ''' </summary>
    Private i As Integer
    Private j As Integer

    ''' <summary>
    ''' Target file for SaveAs; an empty value makes ValidateSendToExcel refuse SaveOnly and
    ''' ShowAndSave.
    ''' </summary>
    Private msExcelExportPath As String


    ''' <summary>
    ''' When True, the DataSet export marks each string column as text before the values arrive; it
    ''' starts False.
    ''' </summary>
    Private mbApplyFormating As Boolean = False


    ' Used for changing the Thread Culture to English
    Private moCurrentThread As Thread
    ''' <summary>
    ''' Thread and culture saved by ChangeCurrentCulureToEnglish and put back by
    ''' SetCurrentCulureToOriginal; with one pair of fields only one saved culture exists at a time.
    ''' </summary>
    Private moOriginalCulture As CultureInfo

    Public ReadOnly Property Exception() As cException
        Get
            Return moException
        End Get
    End Property

    ' Initialize the Excel workbook and the new workshhet
    Public Function InitExcel() As Boolean
        Dim nCurSheetNo As Integer
        ' The culture is switched first so every Excel call here runs under en-US; after a
        ' successful start the caller must end with EndExcel or ShowExcel(True) to get the
        ' original culture back.
        Try

            ChangeCurrentCulureToEnglish()

            ' create a new instance of excel
            moExcelApp = New Excel.ApplicationClass

            ' With alerts off, Excel does not ask for confirmation when the surplus sheets are
            ' deleted below or when SaveAs later writes over a file.
            moExcelApp.DisplayAlerts = False

            moExcelApp.DisplayAlerts = False
            '' Add a new workbook in the application
            moWorkBook = moExcelApp.Workbooks.Add

            ' Set the current to first sheet
            nCurSheetNo = moWorkBook.Sheets.Count
            ' Deletes the last sheet until only one remains: a new workbook with three sheets
            ' loses sheet 3, then sheet 2, and keeps sheet 1.
            Do While nCurSheetNo > 1
                moWorkSheet = moWorkBook.Sheets(nCurSheetNo)
                moWorkSheet.Delete()
                nCurSheetNo = moWorkBook.Sheets.Count
            Loop

            ' The single remaining sheet becomes the worksheet all later writes go to.
            moWorkSheet = moWorkBook.Sheets(nCurSheetNo)
            Return True


        Catch ex As Exception
            ' On failure the function returns False and ErrorMessage gets the localized text, with
            ' a second localized line appended when the handler writes to its log.
            InitExcel = False
            msErrorMsg = GetLangString(111)

            If moException.WriteToLog Then msErrorMsg = msErrorMsg & " " & GetLangString(2)

            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ' Finalize everything in excel
    Public Sub EndExcel()

        ' Closes the workbook with alerts still off, so nothing is saved or asked, and quits
        ' Excel; InitExcel must have run, since moWorkBook and moExcelApp are used without a
        ' Nothing check.
        moWorkSheet = Nothing
        moWorkBook.Close()
        moWorkBook = Nothing

        moExcelApp.Quit()
        moExcelApp = Nothing

        ' Clearing the references and forcing a collection lets the runtime release its COM
        ' wrappers so the Excel process can end.
        GC.Collect()

        ' Restores the culture saved when the session started, closing the pairing begun in
        ' InitExcel.
        SetCurrentCulureToOriginal()

    End Sub
    '------------------------------------------------------------------------
    ' Purpose   : To get Toatl number of columns 
    ' Inputs    : None
    ' Outputs   : Total No of Columns in Excel file
    ' Created   : 29-08-2006
    Public Function GetTotalColumnCount() As Integer
        ' Without a session, starts a temporary hidden Excel, reads the column count of a fresh
        ' sheet and closes it again; with a session it reads the current sheet, and returns 0 when
        ' there is none.
        Dim oExcel As Excel.Application = Nothing
        Dim oWorkSheet As Excel.Worksheet
        Dim oWorkBook As Excel.Workbook = Nothing
        oWorkSheet = Nothing
        Dim nColMaxCount As Integer = 0
        Try
            If moExcelApp Is Nothing Then
                ' When the culture switch fails no Excel is started and the result stays 0.
                If ChangeCurrentCulureToEnglish() = True Then
                    ' create a new instance of excel
                    oExcel = New Excel.ApplicationClass
                    oExcel.DisplayAlerts = False

                    oWorkBook = oExcel.Workbooks.Add
                    oWorkSheet = oWorkBook.Worksheets.Add

                    ' get the maximum column count (16384)
                    nColMaxCount = oWorkSheet.Columns.Count

                    ' Clearing the locals here makes the Finally block skip its own Close and Quit
                    ' on the success path.
                    oWorkSheet = Nothing
                    oWorkBook.Close()
                    oWorkBook = Nothing

                    oExcel.Quit()
                    oExcel = Nothing

                    SetCurrentCulureToOriginal()
                    GC.Collect()
                End If
            Else
                ' get the maximum column count (16384)
                If moWorkSheet Is Nothing = False Then
                    ' Uses the live session's sheet, so no temporary Excel and no culture switch
                    ' are needed.
                    nColMaxCount = moWorkSheet.Columns.Count
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            ' Also runs after an error, closing whatever temporary objects were opened; the result
            ' is assigned here so both paths return it.
            oWorkSheet = Nothing
            If oWorkBook Is Nothing = False Then
                oWorkBook.Close()
            End If
            oWorkBook = Nothing
            If oExcel Is Nothing = False Then
                oExcel.Quit()
            End If
            oExcel = Nothing

            GC.Collect()

            GetTotalColumnCount = nColMaxCount
        End Try

    End Function
    '------------------------------------------------------------------------
    ' Purpose   : To get Excel Version
    ' Inputs    : None
    ' Outputs   : Excel Version in XLS file
    ' Created   : 01-09-2006
    Public Function GetVersion() As String

        ' Reads the Version string from the running session, or from a temporary Excel started and
        ' quit just for this; on error the result is an empty string.
        Dim oExcel As Excel.Application = Nothing
        Dim sVersion As String = ""
        Try

            ' Unlike the column count, no culture switch is done around the temporary instance.
            If moExcelApp Is Nothing Then
                oExcel = New Excel.ApplicationClass

                sVersion = oExcel.Version
                oExcel.Quit()
                oExcel = Nothing
                GC.Collect()
            Else
                sVersion = moExcelApp.Version
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            If oExcel Is Nothing = False Then
                oExcel.Quit()
            End If
            oExcel = Nothing
            GC.Collect()

            GetVersion = sVersion
        End Try
    End Function
    Public Sub ShowReport()
        Dim i As Integer
        Dim oGlobalGen As cGlobalGen
        Dim nChar As String


        ' Copies the page header and footer text into the left, centre or right section of the
        ' worksheet's PageSetup chosen by their alignment settings, then shows Excel; it needs the
        ' worksheet from InitExcel.
        Try
            nChar = Chr(34)

            oGlobalGen = New cGlobalGen

            For i = 1 To moRangeInfo.Length - 1

            Next
            Select Case miPageFooterStyle
                Case System.Drawing.FontStyle.Bold
                    miPageFooterStyle = System.Drawing.FontStyle.Bold
                Case System.Drawing.FontStyle.Italic
                    miPageFooterStyle = System.Drawing.FontStyle.Italic
                Case System.Drawing.FontStyle.Regular
                    miPageFooterStyle = System.Drawing.FontStyle.Regular
            End Select

            ' For example, PageHeaderAlignment Right with PageHeader "Sales" writes "Sales" to
            ' RightHeader and leaves the other header sections as they were.
            Select Case miPageHeaderAlignment
                Case Windows.Forms.HorizontalAlignment.Center
                    moWorkSheet.PageSetup.CenterHeader = msPageHeader
                Case Windows.Forms.HorizontalAlignment.Left
                    moWorkSheet.PageSetup.LeftHeader = msPageHeader
                Case Windows.Forms.HorizontalAlignment.Right
                    moWorkSheet.PageSetup.RightHeader = msPageHeader
            End Select
            Select Case miPageFooterAlignment
                Case Windows.Forms.HorizontalAlignment.Center
                    moWorkSheet.PageSetup.CenterFooter = msPageFooter
                Case Windows.Forms.HorizontalAlignment.Left
                    moWorkSheet.PageSetup.LeftFooter = msPageFooter
                Case Windows.Forms.HorizontalAlignment.Right
                    moWorkSheet.PageSetup.RightFooter = msPageFooter
            End Select
            ' Called with the default False, so the culture stays en-US until EndExcel or
            ' ShowExcel(True).
            ShowExcel()
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
    ' show excel in transparent format
    Public Function ShowExcel(Optional ByVal bSetOriginalCulture As Boolean = False) As Boolean
        Try
            ' Makes the running Excel visible and returns True; with no session it returns False
            ' and sets ErrorMessage.
            If moExcelApp Is Nothing = False Then
                moExcelApp.Visible = True

                ShowExcel = True
            Else


                ShowExcel = False
                msErrorMsg = GetLangString(112)

            End If

            ' With True, the worksheet reference is dropped and the culture restored, handing the
            ' visible Excel to the user; later cell methods then have no worksheet to write to.
            If bSetOriginalCulture Then
                moWorkSheet = Nothing

                GC.Collect()

                SetCurrentCulureToOriginal()

            End If

            GC.Collect()
        Catch ex As Exception
            ShowExcel = False
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ' Constructor
    Public Sub New()

        ' miRangeIndex is still 0 here, so the array starts with one element at index 0.
        ReDim moRangeInfo(miRangeIndex)

        mnRightMargin = 0.75
        mnTopMargin = 1
        mnBottomMargin = 1
        mnLeftMargin = 0.75
        miOrientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait


        ' Font defaults that AddRange applies to every range it writes.
        msFontName = "Times New Roman"
        mbFontBold = False
        mbFontItalic = False
        mnFontSize = 10
        msSheetName = "Sheet1"
        '' Font modification starts 6/10/2006
        moColor = System.Drawing.Color.Black

        '' Font modification ends 6/10/2006

        mnCurrentRow = 1
        miCurrentCol = 1
        msFormat = ""
    End Sub

    Public Sub PutValueInCell(ByVal nRowIndex As Single, ByVal iColumnIndex As Integer, ByVal vCellValue As Object, Optional ByVal nColWidth As Single = 0)
        ' Writes one value into a single cell using the wrap flag, the font size and msFormat, and
        ' can also set the column width.
        Dim sValue As String = ""
        Try
            Dim oRngObject As Excel.Range
            oRngObject = moWorkSheet.Cells(nRowIndex, iColumnIndex)

            oRngObject.Merge()
            oRngObject.WrapText = mbWrapText

            ' With the text format, a numeric value gets a leading apostrophe so Excel keeps it as
            ' text; "00123" keeps its zeros instead of becoming 123.
            If msFormat = "@" AndAlso IsNumeric(vCellValue) Then
                sValue = CStr(vCellValue)
                oRngObject.Value = "'" & sValue
            Else
                oRngObject.Value = vCellValue
            End If

            oRngObject.Font.Size = mnFontSize

            ' A width of 0, the default, or less leaves the column width as it is.
            If nColWidth > 0 Then
                oRngObject.ColumnWidth = nColWidth
            End If

            ' The format is applied after the value; an empty msFormat leaves the cell's existing
            ' format in place.
            If msFormat <> "" Then
                oRngObject.NumberFormat = msFormat
            End If

        Catch ex As Exception
            ' Errors go to the handler and are also shown in a message box; the caller gets no
            ' return value to check.
            moException.ShowMessage = True
            moException.HandleException(ex)
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub


    Private Sub SetDefaultSettings()
        Try
            ' Applies the orientation and the inch margins to the worksheet at 72 points per inch,
            ' so 0.75 inch becomes 54 points and 1 inch becomes 72 points.
            With moWorkSheet.PageSetup
                .Orientation = miOrientation
                .LeftMargin = mnLeftMargin * 72
                .RightMargin = mnRightMargin * 72
                .TopMargin = mnTopMargin * 72
                .BottomMargin = mnBottomMargin * 72
            End With

            moPageSettings = moWorkSheet.PageSetup

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub

    ' to merge cells from start row index, start col index to end row index and end col index
    Public Sub MergeCells(ByVal nStartRow As Single, ByVal iStartCol As Integer, ByVal nEndRow As Single, ByVal iEndCol As Integer, ByVal sCellValue As Object)

        Dim oRng As Excel.Range
        Try


            ' The two corner cells define the rectangle; once merged, the value is held by its
            ' top-left cell, so MergeCells(1, 1, 2, 4, "Title") merges A1:D2 and shows Title once
            ' across it.
            oRng = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), moWorkSheet.Cells(nEndRow, iEndCol))
            oRng.Merge()

            oRng.Value = sCellValue
            oRng.WrapText = mbWrapText

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ' adds a comment to the cell
    Public Sub AddCommentToCell(ByVal nRowIndex As Single, ByVal iColIndex As Integer, ByVal sComment As String)
        Try
            Dim oRng As Excel.Range

            ' Excel raises an error when the cell already has a comment; that error goes to the
            ' handler and the existing comment stays.
            oRng = moWorkSheet.Cells(nRowIndex, iColIndex)

            oRng.AddComment(sComment)

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub

    ' To display a logo in page
    Public Sub DisplayLogo(ByVal nLogoHeight As Single, ByVal nLogoWidth As Single, ByVal sLogoFilePath As String, ByVal iLogoAlignment As Integer, ByVal iCurrentRow As Integer)
        Dim nLogoIndex As Integer
        Dim nPixelPerInch As Integer
        Dim oRng As Excel.Range
        Dim nNoOFRowsForLogo As Integer
        Dim nPoints As Integer

        ' Needs a running Excel, since the factor is read from moExcelApp.
        nPixelPerInch = GetDefaultPixelPerInch()

        ' The picture is linked to the file (LinkToFile true, SaveWithDocument false) and first
        ' placed at 0,0 with the raw inch values as its size; size and position are set in points
        ' below.
        moWorkSheet.Shapes.AddPicture(sLogoFilePath, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoFalse, 0, 0, nLogoWidth, nLogoHeight)

        ' The newly added picture is taken to be the last shape, so its index equals the shape
        ' count.
        nLogoIndex = moWorkSheet.Shapes.Count

        ' Rows to reserve, counting a row as 12.5 points: a 1 inch logo gives 72 / 12.5 = 5.76,
        ' which the implicit Integer conversion rounds to 6, so rows iCurrentRow to iCurrentRow +
        ' 6 across columns 1 to 10 are merged.
        nNoOFRowsForLogo = nLogoHeight * nPixelPerInch / 12.5

        oRng = moWorkSheet.Range(moWorkSheet.Cells(iCurrentRow, 1), moWorkSheet.Cells(iCurrentRow + nNoOFRowsForLogo, 10))
        oRng.Merge()

        ' Inches become points with the fixed factor 72, so a 1.5 inch height becomes 108 points.
        moWorkSheet.Shapes.Item(nLogoIndex).Height = nLogoHeight * 72
        moWorkSheet.Shapes.Item(nLogoIndex).Width = nLogoWidth * 72

        ' The logo's top is aligned with the top of the merged block reserved for it.
        moWorkSheet.Shapes.Item(nLogoIndex).Top = oRng.Top

        If iLogoAlignment = miLeftAlign Then
            moWorkSheet.Shapes.Item(nLogoIndex).Left = oRng.Left

        ElseIf iLogoAlignment = miRightAlign Then
            ' Right alignment puts the logo's left edge at the merged area's width minus the logo
            ' width, so a 480 point area and a 72 point logo give 408 points.
            moWorkSheet.Shapes.Item(nLogoIndex).Left = oRng.Width - moWorkSheet.Shapes.Item(nLogoIndex).Width

        Else
            ' Any other alignment centres it: the area width is rounded to a whole number and
            ' integer-divided by 2, then half the logo width is taken off, so 480 \ 2 - 72 / 2 =
            ' 204 points.
            moWorkSheet.Shapes.Item(nLogoIndex).Left = (oRng.Width \ 2) - (moWorkSheet.Shapes.Item(nLogoIndex).Width / 2)

        End If
    End Sub


    Private Function GetDefaultPixelPerInch() As Integer
        Dim nPointPerInch As Integer
        ' InchesToPoints(1) gives 72, and storing it as Integer drops any fraction.
        nPointPerInch = moExcelApp.InchesToPoints(1)
        Return nPointPerInch
    End Function

    Public Sub SendDataToExcel(ByVal oArray As Object, ByVal nStartRowIndex As Single, ByVal iStartColIndex As Integer)
        Dim nRowCount As Integer
        Dim nColCount As Integer

        ' Records the start position, so a later InserPageBreak uses this column.
        miCurrentCol = iStartColIndex
        mnCurrentRow = nStartRowIndex

        ' TO GET NO Of Rows
        nRowCount = oArray.GetUpperBound(0)
        nColCount = oArray.GetUpperBound(1)


        Dim oRngObj As Excel.Range
        oRngObj = moWorkSheet.Range(moWorkSheet.Cells(nStartRowIndex, iStartColIndex), moWorkSheet.Cells(nStartRowIndex + nRowCount, iStartColIndex + nColCount))
        ' oArray is late-bound, so it must be a two-dimensional array. GetUpperBound(1) fails on
        ' anything else. The range spans the array from the start cell, taking it as 0-based.
        oRngObj.Value2 = oArray


    End Sub
    ''' <summary>
    ''' Writes every table of the DataSet into the current worksheet, one below the other, with one
    ''' array assignment per table, then saves, shows or closes Excel according to uExportOption.
    ''' Validation also starts Excel, so no InitExcel call is needed first. Returns False, with
    ''' ErrorMessage set, when validation, start-up or any write fails.
    ''' </summary>
    Public Function SendDataToExcel(ByVal oDataSet As DataSet, ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal uExportOption As EnumExcelExportOptions = EnumExcelExportOptions.ShowOnly, Optional ByVal bPrintColumnName As Boolean = False) As Boolean
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim oArray(,) As Object
        Dim bSaveChanges As Boolean
        Dim oRng As Excel.Range
        Dim nTotalRows As Integer
        Dim nTotalCols As Integer
        Dim sStartCell As String
        Dim sEndCell As String
        Dim nExcelStartRow As Integer
        Dim oEnumColumns As IEnumerator
        Dim oDataColumn As DataColumn
        Dim sRange As String
        Dim sLastColumn As String = String.Empty
        ' Column letters used to build the end column name of each table's target range.
        Dim sAlphabatets As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim nColLength As Integer = sAlphabatets.Length


        Try
            ' ValidateSendToExcel checks the save path and then calls InitExcel, so True here
            ' means a new one-sheet workbook is ready.
            SendDataToExcel = ValidateSendToExcel(uExportOption)

            If SendDataToExcel = True Then

                'Loop for every data table in dataset
                Dim oEnumTables As IEnumerator = oDataSet.Tables.GetEnumerator
                While oEnumTables.MoveNext
                    oDataTable = oEnumTables.Current

                    nTotalRows = oDataTable.Rows.Count

                    ' Added col count in database table on count 1 bcz excel array index
                    ' starting from 1

                    nTotalCols = oDataTable.Columns.Count + 1
                    ' The array is 0-based, so this makes Rows.Count + 1 rows and Columns.Count +
                    ' 2 columns; the extra row takes the optional header line, and columns past
                    ' the table width fall outside the target range and are not written.
                    ReDim oArray(nTotalRows, nTotalCols)
                    nExcelStartRow = 0

                    '// You can add Column name in Excel sheet
                    If bPrintColumnName Then
                        For i = 0 To oDataTable.Columns.Count - 1
                            ' Header names go in array row 0, which pushes the data down one row.
                            oArray(nExcelStartRow, i) = "" & oDataTable.Columns(i).ColumnName
                        Next
                        nExcelStartRow += 1
                    End If

                    'Fills the array with data from Dataset
                    For j = 0 To oDataTable.Rows.Count - 1
                        For i = 0 To oDataTable.Columns.Count - 1
                            ' Joining each value to an empty string hands Excel text for every
                            ' cell, numbers and dates included; ShowStatus then fires for this
                            ' cell.
                            oArray(nExcelStartRow, i) = "" & oDataTable.Rows(j).ItemArray(i)
                            RaiseEvent ShowStatus("Putting Values in Row:-" & j + 1 & " And in Columns " & i + 1)
                        Next
                        nExcelStartRow += 1
                    Next

                    ' Calculate the sending sting like A1:Z200
                    If oDataTable.Columns.Count + iStartColIndex - 1 > nColLength Then
                        ' Builds at most a two-letter end column. Example: 28 columns from A give (27 \
                        ' 26) - 1 = 0, which is "A", then 27 Mod 26 = 1, which is "B", so the end
                        ' column is "AB". With 26 columns only "Z" is produced.
                        sLastColumn = sAlphabatets.Substring((oDataTable.Columns.Count + iStartColIndex - 2) \ nColLength - 1, 1)
                    End If
                    ' The last letter is the remainder: 3 columns starting at column 1 give (3 + 1
                    ' - 2) Mod 26 = 2, which is "C".
                    sLastColumn &= sAlphabatets.Substring((oDataTable.Columns.Count + iStartColIndex - 2) Mod nColLength, 1)
                    ' Chr(64 + n) yields a single letter, so it gives a real column name only for
                    ' n from 1 to 26. The end column is counted on from the start column.
                    sStartCell = Chr(64 + iStartColIndex)

                    If mbApplyFormating Then
                        Dim nColIndex As Integer = iStartColIndex
                        For Each oDataColumn In oDataTable.Columns
                            ' Put format for string then date then double and
                            ' at last integer Otherwise integer will set end
                            If oDataColumn.DataType Is System.Type.GetType("System.String") Then
                                ' for check the range of values in excel sheet
                                sRange = Chr(64 + nColIndex) & iStartRowIndex & ":" & Chr(64 + nColIndex) & oDataTable.Rows.Count + iStartRowIndex
                                ' For a string column at position 2 with 10 rows from row 1 the
                                ' range is "B1:B11"; setting "@" before the values arrive keeps
                                ' numeric-looking strings as text.
                                moWorkSheet.Range(sRange).NumberFormat = "@"
                            End If

                            nColIndex += 1
                        Next

                    End If

                    ' The range runs from the start cell to the end column over Rows.Count + 1
                    ' rows, so 10 rows and 3 columns from row 1, column 1 give "A1:C11"; that fits
                    ' the header line plus data, and without a header the last row is written from
                    ' an empty array row.
                    sRange = String.Format(sStartCell & iStartRowIndex & ":{0}{1}", sLastColumn, oDataTable.Rows.Count + iStartRowIndex)

                    oRng = moWorkSheet.Range(sRange)

                    'Sends entire array to excel
                    oRng.Value2 = oArray
                    oArray = Nothing

                    sLastColumn = ""
                    ' The next table starts below this table's rows, plus one for the header line.
                    ' Every table goes to the same worksheet.
                    iStartRowIndex = iStartRowIndex + oDataTable.Rows.Count
                    If bPrintColumnName Then
                        iStartRowIndex = iStartRowIndex + 1
                    End If
                End While

                oDataSet = Nothing
                If uExportOption = EnumExcelExportOptions.SaveOnly Or uExportOption = EnumExcelExportOptions.ShowAndSave Then
                    ' Validation already passed, so an existing file is deleted here only when
                    ' OverwriteFile allowed it and the file is not read-only; SaveAs then writes
                    ' the whole workbook to that path.
                    If System.IO.File.Exists(msExcelExportPath) Then
                        System.IO.File.Delete(msExcelExportPath)
                    End If
                    moWorkSheet.SaveAs(msExcelExportPath)
                End If

                ' After the Saving if Options are Show Not allowed then 
                ' then show the data in excel
                If uExportOption = EnumExcelExportOptions.ShowAndSave Or uExportOption = EnumExcelExportOptions.ShowOnly Then
                    ' Showing leaves Excel running with the culture at en-US; SaveOnly closes
                    ' Excel and restores the culture through EndExcel.
                    ShowExcel()
                ElseIf uExportOption = EnumExcelExportOptions.SaveOnly Then
                    EndExcel()
                End If

            End If
        Catch ex As Exception
            ' A failure anywhere, SaveAs included, returns False with a localized message in
            ' ErrorMessage.
            SendDataToExcel = False
            msErrorMsg = GetLangString(110)
            If moException.WriteToLog Then msErrorMsg &= " " & GetLangString(2)
            moException.HandleException(ex)
        End Try
    End Function
    ' For Validating the Output Before Sending data to excel
    Private Function ValidateSendToExcel(ByVal uExportOption As EnumExcelExportOptions) As Boolean
        ' Returns False with ErrorMessage set when a save is requested without a path, when the
        ' file exists and OverwriteFile is False, or when it exists and is read-only; the checks
        ' run in that order and the first failure decides the message. Showing alone needs no
        ' path.
        Dim bSaveChanges As Boolean
        Try
            ValidateSendToExcel = True
            ' Get the Save infor of output
            If uExportOption = EnumExcelExportOptions.SaveOnly Or uExportOption = EnumExcelExportOptions.ShowAndSave Then
                bSaveChanges = True
            Else
                bSaveChanges = False
            End If

            If ValidateSendToExcel Then
                If bSaveChanges And msExcelExportPath = "" Then
                    ValidateSendToExcel = False
                    msErrorMsg = GetLangString(113)
                End If
            End If
            If ValidateSendToExcel Then
                If bSaveChanges And System.IO.File.Exists(msExcelExportPath) Then
                    If mbOverWriteFile = False Then
                        ValidateSendToExcel = False
                        msErrorMsg = "'" & msExcelExportPath & "' " & GetLangString(114)

                    ElseIf (System.IO.File.GetAttributes(msExcelExportPath) And System.IO.FileAttributes.ReadOnly) <> 0 Then
                        msErrorMsg = GetLangString(21) & " '" & msExcelExportPath & "'"
                        ValidateSendToExcel = False
                    End If

                End If
            End If
            ' Excel is started, and the culture switched, only after the path checks passed.
            If ValidateSendToExcel Then ValidateSendToExcel = InitExcel()
        Catch ex As Exception
            ValidateSendToExcel = False
            msErrorMsg = GetLangString(115)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & " " & GetLangString(2)

            moException.HandleException(ex)
        End Try


    End Function

    ' Insert page break by specifying the current row index
    Public Sub InserPageBreak(ByVal nCurrentRowIndex As Single)
        Dim oRng As Excel.Range
        Dim oPageBreak As Microsoft.Office.Interop.Excel.HPageBreak
        ' The row is kept in mnCurrentRow and the break is added before the following row, so the
        ' page ends after the given row: 20 puts row 21 on a new page. The column comes from
        ' miCurrentCol.
        mnCurrentRow = nCurrentRowIndex

        oRng = moWorkSheet.Cells(mnCurrentRow + 1, miCurrentCol)

        oPageBreak = moWorkSheet.HPageBreaks.Add(oRng)

    End Sub

#Region "Properties"
    ''' <summary>
    ''' Text of the most recent failure; check it after a False result.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

    Public WriteOnly Property SheetName() As String
        Set(ByVal sSheetName As String)
            msSheetName = sSheetName
        End Set
    End Property

    Public WriteOnly Property LeftMargine() As Single
        Set(ByVal nMargin As Single)
            ' Value in inches; SetDefaultSettings multiplies it by 72 to get points.
            mnLeftMargin = nMargin
        End Set
    End Property

    Public WriteOnly Property RightMargine() As Single
        Set(ByVal nMargin As Single)
            mnRightMargin = nMargin
        End Set
    End Property

    Public WriteOnly Property TopMargine() As Single
        Set(ByVal nMargin As Single)
            mnTopMargin = nMargin
        End Set
    End Property

    Public WriteOnly Property BottomMargine() As Single
        Set(ByVal nMargin As Single)
            mnBottomMargin = nMargin
        End Set
    End Property

    Public WriteOnly Property Orientation() As Microsoft.Office.Interop.Excel.XlPageOrientation
        Set(ByVal iOrientation As Microsoft.Office.Interop.Excel.XlPageOrientation)
            ' Anything other than landscape, invalid values included, is stored as portrait.
            If iOrientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape Then
                miOrientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
            Else
                miOrientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
            End If

        End Set
    End Property

    Public WriteOnly Property RangeValue() As Object
        Set(ByVal vRangeValue As Object)
            ' Value written by the next AddRange call; a single value fills every cell of that
            ' range, while a two-dimensional array fills it cell by cell.
            moObject = vRangeValue
        End Set
    End Property


    Public WriteOnly Property RangeFormat() As XLCellFormat
        Set(ByVal vFormat As XLCellFormat)
            ' Maps the enum to the Excel format codes used by PutValueInCell: two, three or four
            ' decimals for the numeric members, text for String_Format and month-day-year for
            ' Date_Format; a value outside the enum clears the format.
            Select Case vFormat
                Case XLCellFormat.String_Format

                    msFormat = "@"
                Case XLCellFormat.Numeric_Format
                    msFormat = "#0.00"
                Case XLCellFormat.Date_Format
                    msFormat = "mm-dd-yyyy"
                Case XLCellFormat.Date_Format_Short
                    ' Excel's built-in short date, shown in the system's short date form.
                    msFormat = "m/d/yy"
                Case XLCellFormat.Numeric_Format3
                    msFormat = "#0.000"
                Case XLCellFormat.Numeric_Format4
                    msFormat = "#0.0000"
                Case Else
                    msFormat = ""
            End Select
        End Set
    End Property

    ' Describes the Properties Of Report Style
    ' Page Header Properties
    Public WriteOnly Property PageHeader() As String
        Set(ByVal Value As String)
            msPageHeader = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderAlignment() As Windows.Forms.HorizontalAlignment
        Set(ByVal Value As Windows.Forms.HorizontalAlignment)
            miPageHeaderAlignment = Value
        End Set
    End Property
    ' Page Footer Properties
    Public WriteOnly Property PageFooter() As String
        Set(ByVal Value As String)
            msPageFooter = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterAlignment() As Windows.Forms.HorizontalAlignment
        Set(ByVal Value As Windows.Forms.HorizontalAlignment)
            miPageFooterAlignment = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderFontSize() As Single
        Set(ByVal Value As Single)
            mnPageHeaderFontSize = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderFontName() As String
        Set(ByVal Value As String)
            msPageFooterFont = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderFontBold() As System.Drawing.FontStyle
        Set(ByVal Value As System.Drawing.FontStyle)
            ' The FontStyle arrives as a number and becomes a Boolean under Option Strict Off, so
            ' Regular (0) gives False and Bold or Italic (non-zero) gives True.
            mbPageHeaderBold = Value
        End Set
    End Property
    Public WriteOnly Property PageHeaderFontItalic() As System.Drawing.FontStyle
        Set(ByVal Value As System.Drawing.FontStyle)
            mbPageHeaderItalic = Value
        End Set
    End Property
    Public WriteOnly Property PageFooterFontSize() As Single

        Set(ByVal Value As Single)
            mnPageFooterFontSize = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontName() As String

        Set(ByVal Value As String)
            msPageFooterFont = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontBold() As System.Drawing.FontStyle
        Set(ByVal Value As System.Drawing.FontStyle)
            ' Same conversion as for the header: only FontStyle.Regular gives False.
            mbPageFooterBold = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontItalic() As System.Drawing.FontStyle
        Set(ByVal Value As System.Drawing.FontStyle)
            mbPageFooterItalic = Value
        End Set

    End Property


#End Region

    ' Add a range to the existing
    Public Sub AddRange(ByVal nStartRow As Single, ByVal iStartCol As Integer, ByVal nEndRow As Single, ByVal iEndCol As Integer)
        ' Each call grows moRangeInfo by one with ReDim Preserve, so earlier entries are kept.
        miRangeIndex = miRangeIndex + 1
        ReDim Preserve moRangeInfo(miRangeIndex)

        ' Applies the class font settings to the rectangle and then writes the value stored by
        ' RangeValue; set RangeValue first, or the range gets whatever value was stored last.
        moRange = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), moWorkSheet.Cells(nEndRow, iEndCol))
        moRange.Font.Name = msFontName
        moRange.Font.Italic = mbFontItalic
        moRange.Font.Size = mnFontSize
        moRange.Font.Bold = mbFontBold

        moRange.Value = moObject


    End Sub

    ' to calculate Sum values
    Public Function CalculateSumValue(ByVal iStartRowOfRange As Integer, ByVal iStartColOfRange As Integer, ByVal iEndRowOfRange As Integer, ByVal iEndColOfRange As Integer, ByVal iResultRowIndex As Integer, ByVal iResultColIndex As Integer) As Double

        Dim oGetSumRange As Excel.Range
        Dim oSumResult As Excel.Range
        Dim sEndCol As String
        Dim sStartCol As String
        Try

            ' Writes a SUM formula into the result cell and returns what Excel computes for it;
            ' one letter per column is used, so columns 2 to 4 and rows 1 to 5 give "=Sum(B1:D5)".
            oGetSumRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowOfRange, iStartColOfRange), moWorkSheet.Cells(iEndRowOfRange, iEndColOfRange))
            oSumResult = moWorkSheet.Cells(iResultRowIndex, iResultColIndex)

            sStartCol = Chr(64 + iStartColOfRange)

            sEndCol = Chr(64 + iEndColOfRange)


            oSumResult.Formula = "=Sum(" & sStartCol & iStartRowOfRange & ":" & sEndCol & iEndRowOfRange & ")"

            ' Reading Value right after setting Formula returns the computed sum; after a handled
            ' error the function returns 0.
            CalculateSumValue = oSumResult.Value

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try


    End Function


    ' to calculate average value
    Public Function CalculateAvgValue(ByVal iStartRowOfRange As Integer, ByVal iStartColOfRange As Integer, ByVal iEndRowOfRange As Integer, ByVal iEndColOfRange As Integer, ByVal iResultRowIndex As Integer, ByVal iResultColIndex As Integer) As Double

        Dim oGetAvgRange As Excel.Range
        Dim oAvgResult As Excel.Range
        Dim sEndCol As String
        Dim sStartCol As String
        Try

            oGetAvgRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowOfRange, iStartColOfRange), moWorkSheet.Cells(iEndRowOfRange, iEndColOfRange))
            oAvgResult = moWorkSheet.Cells(iResultRowIndex, iResultColIndex)

            sStartCol = Chr(64 + iStartColOfRange)

            sEndCol = Chr(64 + iEndColOfRange)



            ' Built like the sum formula, so columns 1 to 1 and rows 2 to 6 give
            ' "=AVERAGE(A2:A6)"; the result cell keeps the formula, not a fixed number.
            oAvgResult.Formula = "=AVERAGE(" & sStartCol & iStartRowOfRange & ":" & sEndCol & iEndRowOfRange & ")"

            ' After a handled error the function returns 0.
            CalculateAvgValue = oAvgResult.Value

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try


    End Function

    ''' <summary>
    ''' Exposes the live interop objects so callers can do work this class does not wrap; they are
    ''' Nothing before InitExcel and after EndExcel.
    ''' </summary>
    Public ReadOnly Property XlsApp() As Excel.Application
        Get
            Return moExcelApp
        End Get
    End Property
    Public Property XlsWorkSheet() As Excel.Worksheet
        Get
            Return moWorkSheet
        End Get
        Set(ByVal Value As Excel.Worksheet)
            ' Replacing the sheet sends every later cell, range and page call of this class to it.
            moWorkSheet = Value
        End Set
    End Property
    Public ReadOnly Property XlsWorkbook() As Excel.Workbook
        Get
            Return moWorkBook
        End Get
    End Property
    Public WriteOnly Property XlsAppFilename() As String
        Set(ByVal sFilename As String)
            msExcelFileName = sFilename
        End Set
    End Property
    Public WriteOnly Property PaperSize() As Integer
        Set(ByVal vPaperSize As Integer)
        End Set
    End Property
    Public WriteOnly Property DisplayPageNo() As Boolean
        Set(ByVal vDisplayPageNo As Boolean)
            mbDisplayPageNo = vDisplayPageNo
        End Set
    End Property
    ' Report Header detail
    Public WriteOnly Property ReportHeaderText() As String
        Set(ByVal Value As String)
            msHeaderText = Value
        End Set
    End Property
    Public WriteOnly Property ReportHeaderAlignment() As Integer
        Set(ByVal Value As Integer)
            miReportHeaderAlignment = Value
        End Set
    End Property
    Public WriteOnly Property ReportHeaderFontname() As String
        Set(ByVal Value As String)
            msReportHeaderFontname = Value
        End Set
    End Property
    Public WriteOnly Property ReportHeaderFontSize() As Single
        Set(ByVal Value As Single)
            mnReportHeaderFontSize = Value
        End Set
    End Property
    Public WriteOnly Property ReportHeaderBold() As Boolean
        Set(ByVal Value As Boolean)
            mbReportHeaderBold = Value
        End Set
    End Property
    Public WriteOnly Property ReportHeaderItalic() As Boolean
        Set(ByVal Value As Boolean)
            mbReportHeaderItalic = Value
        End Set
    End Property
    ' report Footer detail
    Public WriteOnly Property ReportFooterText() As String
        Set(ByVal Value As String)
            msReportFooterText = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterAlignment() As Integer
        Set(ByVal Value As Integer)
            miReportFooterAlignment = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterFontname() As String
        Set(ByVal Value As String)
            msReportFooterFontName = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterFontsize() As Single
        Set(ByVal Value As Single)
            mnReportFooterFontSize = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterBold() As Boolean
        Set(ByVal Value As Boolean)
            mbReportFooterBold = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterItalic() As Boolean
        Set(ByVal Value As Boolean)
            mbReportFooterItalic = Value
        End Set
    End Property
    ' Merge and comment Details
    Public ReadOnly Property LastRowNo() As Integer
        Get
            Return miLastRowNo
        End Get
    End Property
    Public ReadOnly Property LastColumnNo() As Integer
        Get
            Return miLastColumnno
        End Get
    End Property

    Public WriteOnly Property CurrentSheetNo() As Integer
        Set(ByVal Value As Integer)
            miCurrentSheetNo = Value
        End Set
    End Property
    Public WriteOnly Property OverwriteFile() As Boolean
        Set(ByVal Value As Boolean)
            mbOverWriteFile = Value
        End Set
    End Property
    Public WriteOnly Property MacroProperty() As String
        Set(ByVal Value As String)
            msMacroProperty = Value
        End Set
    End Property

    ''' <summary>
    ''' Path used by SaveAs in the DataSet export; it must be set before SaveOnly or ShowAndSave.
    ''' </summary>
    Public WriteOnly Property ExcelExportPath() As String
        Set(ByVal Value As String)
            msExcelExportPath = Value
        End Set
    End Property

#Region "Excel Range Properties Properties"


    '------------------------------------------------------------------------
    ' Purpose   : To set the variable to Bold or no Bold
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, bValue
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeBold(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Boolean
        Set(ByVal bValue As Boolean)

            Dim oRange As Excel.Range
            Try
                ' A single cell is used unless the end row or end column is greater than the
                ' start; with the default ends of 1, RangeBold(3, 2) = True bolds only B3, while
                ' RangeBold(1, 1, 1, 5) = True bolds A1:E1.
                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    ' Excel builds the rectangle from the two corner cells in either order, so an
                    ' end row smaller than the start still covers the cells between them.
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    oRange.Font.Bold = bValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Bold = bValue
                End If

            Catch ex As Exception
                ' Unlike the other range setters, this one does not set ShowMessage before handing
                ' the error over.
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    '------------------------------------------------------------------------
    ' Purpose   : Set Font Name of the Cell Range
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, sValue 
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeFontName(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As String
        Set(ByVal sValue As String)
            Dim oRange As Excel.Range
            Try
                ' Same single-cell or rectangle choice as RangeBold.
                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    oRange.Font.Name = sValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Name = sValue
                End If
            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    '------------------------------------------------------------------------
    ' Purpose   : Set Font Size of the Cell Range
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, nValue 
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeFontSize(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Single
        Set(ByVal nValue As Single)
            Dim oRange As Excel.Range
            Try
                ' Same single-cell or rectangle choice as RangeBold; the size is in points.
                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    oRange.Font.Size = nValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Size = nValue
                End If
            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    '------------------------------------------------------------------------
    ' Purpose   : Set Italic property of the Font 
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, bValue 
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeItalic(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Boolean
        Set(ByVal bValue As Boolean)
            Dim oRange As Excel.Range
            Try

                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    oRange.Font.Italic = bValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Italic = bValue
                End If
            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    Public WriteOnly Property RangeWrapText(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Boolean
        Set(ByVal bValue As Boolean)
            Dim oRange As Excel.Range
            Try

                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.WrapText = bValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)

                    oRange.WrapText = bValue
                End If
            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    '------------------------------------------------------------------------
    ' Purpose   : Sets the forecolor of the text 
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, nBackColor
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeForeColor(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Microsoft.Office.Interop.Excel.XlColorIndex
        Set(ByVal value As Microsoft.Office.Interop.Excel.XlColorIndex)
            Dim oRange As Excel.Range
            Try
                If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    ' ColorIndex picks an entry of the workbook's colour palette, not an RGB
                    ' value.
                    oRange.Font.ColorIndex = value
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.ColorIndex = value
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    '------------------------------------------------------------------------
    ' Purpose   : Sets the BackColor of the Excel Range
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, nBackColor
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeBackColor(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Microsoft.Office.Interop.Excel.XlColorIndex
        Set(ByVal value As Microsoft.Office.Interop.Excel.XlColorIndex)
            Dim oRange As Excel.Range
            ' No Try block here, so an Excel error reaches the caller instead of the handler; the
            ' same holds for RangeBorderStyle and RangeBorderPattern.
            If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                oRange.Interior.ColorIndex = value
            Else
                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                oRange.Interior.ColorIndex = value
            End If
        End Set
    End Property
    '------------------------------------------------------------------------
    ' Purpose   : Sets the Borderline style of the Range
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, bValue
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeBorderStyle(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Excel.XlLineStyle
        Set(ByVal value As Excel.XlLineStyle)
            Dim oRange As Excel.Range
            If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                oRange.Cells.Borders.LineStyle = value
            Else
                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                oRange.Cells.Borders.LineStyle = value
            End If
        End Set
    End Property
    '------------------------------------------------------------------------
    ' Purpose   : Sets the Border style of the range
    ' Inputs    : iStartRowIndex, iStartColIndex, iEndRowIndex, iEndColIndex, value
    ' Outputs   : None
    ' Created   : 28-08-2006
    Public WriteOnly Property RangeBorderPattern(ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer, Optional ByVal iEndRowIndex As Integer = 1, Optional ByVal iEndColIndex As Integer = 1) As Excel.XlPattern
        Set(ByVal value As Excel.XlPattern)
            Dim oRange As Excel.Range
            If iEndRowIndex > iStartRowIndex Or iEndColIndex > iStartColIndex Then
                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                ' Pattern is the interior fill pattern of the cells, drawn over their interior
                ' colour.
                oRange.Interior.Pattern = value
            Else
                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                oRange.Interior.Pattern = value
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Writes a two-dimensional array to a tab-separated text file without Excel: array row 0
    ''' becomes the first line, then rows from iStartRowIndex - 1 through the last follow. The array
    ''' is late-bound and must be two-dimensional with no Nothing elements, since each element goes
    ''' through ToString.
    ''' </summary>
    Public Sub FastExport(ByVal sFileNameWithPath As String, ByVal oArray As Object, ByVal iStartRowIndex As Integer)
        Dim bFileCreated As Boolean
        Dim nCol As Integer
        Dim nRowCount As Integer
        Dim oFileStream As System.IO.FileStream
        Dim oStreamWriter As System.IO.StreamWriter = Nothing
        oFileStream = Nothing
        Dim sData As String
        Try
            sData = ""
            bFileCreated = False
            ' FileMode.Create makes the file, or truncates one that exists.
            oFileStream = System.IO.File.Open(sFileNameWithPath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            oStreamWriter = New System.IO.StreamWriter(oFileStream)
            bFileCreated = True
            ' write the column name in the file 
            For nCol = 0 To oArray.GetUpperBound(1)
                ' Every value, the last included, is followed by a tab, so each line ends with a
                ' tab.
                sData &= oArray(0, nCol).ToString & vbTab
            Next
            oStreamWriter.WriteLine(sData)

            sData = ""
            ' now insert data
            iStartRowIndex = iStartRowIndex - 1
            If iStartRowIndex >= 1 Then
                For nRowCount = iStartRowIndex To oArray.GetUpperBound(0)
                    For nCol = 0 To oArray.GetUpperBound(1)
                        sData &= oArray(nRowCount, nCol).ToString & vbTab
                    Next
                    oStreamWriter.WriteLine(sData)
                    sData = ""
                Next
            End If
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ' The streams are closed only if the file was opened; closing the writer flushes its
            ' buffered lines to disk.
            If bFileCreated Then
                oStreamWriter.Close()
                oFileStream.Close()
                bFileCreated = False
            End If
            oStreamWriter = Nothing
            oFileStream = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Opens an existing workbook in a temporary hidden Excel, reads a rectangle of one sheet into
    ''' an array and builds a new DataSet with one all-string table from it, replacing whatever
    ''' oDataSet held. Returns False with ErrorMessage set when the file is missing, nothing is
    ''' read, or Excel fails.
    ''' </summary>
    Public Function FastImport(ByVal sFileNameWithPath As String, ByRef oDataSet As DataSet, Optional ByVal iSheetNo As Integer = 1, _
                          Optional ByVal iStartRowNo As Long = 1, Optional ByVal iEndRowNo As Long = 0, Optional ByVal iStartColumnNo As Integer = 1, _
                          Optional ByVal iEndColumnNo As Integer = 0) As Boolean

        Dim oDataTable As DataTable
        Dim oData(,) As Object = Nothing
        Dim oDataRow As DataRow
        Dim Row As Integer
        Dim Column As Integer
        Dim oExcel As Excel.Application = Nothing

        Try
            FastImport = True

            If System.IO.File.Exists(sFileNameWithPath) Then
                ' Switched only once the file is known to exist; the success path below restores
                ' it, and the Finally block does so after an error.
                ChangeCurrentCulureToEnglish()

                ' create a new instance of excel
                oExcel = New Excel.ApplicationClass
                oExcel.DisplayAlerts = False

                ' open workbook from the file path 
                Dim oWorkBook As Excel.Workbook = oExcel.Workbooks.Open(sFileNameWithPath, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                ' gets the worksheet by its number
                Dim oWorkSheet As Excel.Worksheet = oWorkBook.Sheets(iSheetNo)

                ' An end of 0 means the used range; UsedRange.Rows.Count is the number of used
                ' rows, so it equals the last row number only when the used range starts in row 1.
                If iEndRowNo = 0 Then
                    iEndRowNo = oWorkSheet.UsedRange.Rows.Count
                End If

                ' Range.Value of a multi-cell rectangle returns a two-dimensional array indexed
                ' from 1, which is why the loops below start at 1; a one-cell rectangle returns a
                ' single value instead, the assignment then fails and the error path reports it.
                If iEndColumnNo = 0 Then
                    iEndColumnNo = oWorkSheet.UsedRange.Columns.Count
                End If

                ' Import data from the workbook to dataset
                oData = oWorkSheet.Range(oWorkSheet.Cells(iStartRowNo, iStartColumnNo), oWorkSheet.Cells(iEndRowNo, iEndColumnNo)).Value

                ' close the work sheet
                oWorkSheet = Nothing

                ' close the workbook
                oWorkBook.Close()

                ' Excel is closed right after reading, so building the DataSet below runs without
                ' it.
                oWorkBook = Nothing

                ' close the excel
                oExcel.Quit()

                ' invoke garbage collector to free up the resources
                oExcel = Nothing
                GC.Collect()

                SetCurrentCulureToOriginal()
            Else
                FastImport = False
                ' A missing file skips Excel completely and returns False with the path in the
                ' message.
                msErrorMsg = GetLangString(119) & " " & sFileNameWithPath
            End If

            If FastImport = True AndAlso oData IsNot Nothing Then
                If oData.GetUpperBound(1) > 0 Then
                    oDataTable = New DataTable
                    For Column = 1 To oData.GetUpperBound(1)
                        ' Columns are added with an empty name, which the column collection
                        ' replaces with a default such as Column1; all are String typed, so each
                        ' cell value is converted to text on assignment.
                        oDataTable.Columns.Add("", System.Type.GetType("System.String"))
                    Next
                    For Row = 1 To oData.GetUpperBound(0)
                        oDataRow = oDataTable.NewRow
                        For Column = 1 To oData.GetUpperBound(1)
                            ' The array starts at 1 and DataRow items at 0, hence Column - 1: the
                            ' rectangle's first column fills table column 0.
                            oDataRow.Item(Column - 1) = oData(Row, Column)
                        Next
                        oDataTable.Rows.Add(oDataRow)
                    Next
                    oDataSet = New DataSet
                    oDataSet.Tables.Add(oDataTable)
                Else
                    FastImport = False
                    msErrorMsg = GetLangString(120)
                End If
            ElseIf FastImport = True Then
                FastImport = False
                msErrorMsg = GetLangString(120)
            End If

        Catch ex As Exception
            FastImport = False
            ' Any Excel or conversion error returns False with a localized message, plus a second
            ' line when the handler logs.
            msErrorMsg = GetLangString(121)
            If moException.WriteToLog Then msErrorMsg &= vbNewLine & GetLangString(2)

            moException.HandleException(ex)
        Finally
            ' Reached with Excel still open only when an error stopped the import after it started.
            If oExcel Is Nothing = False Then
                oExcel.Quit()
                oExcel = Nothing
                GC.Collect()
                SetCurrentCulureToOriginal()
            End If
        End Try

    End Function

    '------------------------------------------------------------------------
    ' Purpose   : for Get Column No from The String column reference. A for 1 ... 
    '              and aa== 27
    ' Inputs    : sColumnRef some valid column Reference
    ' Outputs   : Column No 
    ' Created   : 28-08-2006
    Public Function GetExcelColNo(ByVal sColumnRef As String) As Integer

        Dim nCurrVal As Integer
        Dim nVal1 As Integer
        Dim sChar1 As String
        Dim sChar2 As String
        Dim nVal2 As Integer

        Try

            ' Turns a one- or two-letter column reference, in any case and with outer spaces, into
            ' its number: "c" gives 3, "AA" gives 1 * 26 + 1 = 27, "AB" 28, "ZZ" 26 * 26 + 26 =
            ' 702; empty input, three or more letters, or any non-letter gives 0.
            nCurrVal = 0
            sColumnRef = Trim(sColumnRef)
            sColumnRef = LCase(sColumnRef)

            If Len(sColumnRef) = 1 Then
                nCurrVal = InStr("abcdefghijklmnopqrstuvwxyz", sColumnRef)

            ElseIf Len(sColumnRef) = 2 Then
                sChar1 = Mid(sColumnRef, 1, 1)
                nVal1 = InStr("abcdefghijklmnopqrstuvwxyz", sChar1)

                If nVal1 > 0 Then
                    sChar2 = Mid(sColumnRef, 2, 1)
                    nVal2 = InStr("abcdefghijklmnopqrstuvwxyz", sChar2)
                    If nVal2 > 0 Then
                        nCurrVal = nVal1 * 26 + nVal2

                    End If
                End If
            End If
            GetExcelColNo = nCurrVal

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ' to change current culture to english while excel initializing to avoid errors 
    Private Function ChangeCurrentCulureToEnglish() As Boolean
        ChangeCurrentCulureToEnglish = False
        Try

            ' Saves the calling thread and its current culture in fields, then sets en-US for the
            ' Excel calls; a second call before the restore would save en-US as the original, so
            ' every call must be paired with SetCurrentCulureToOriginal.
            moCurrentThread = Thread.CurrentThread
            moOriginalCulture = moCurrentThread.CurrentCulture

            ' set current culture of thread to English
            moCurrentThread.CurrentCulture = New CultureInfo("en-US")

            ChangeCurrentCulureToEnglish = True

        Catch ex As Exception
            ChangeCurrentCulureToEnglish = False
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ' to restore the original culture of the current thread
    Private Function SetCurrentCulureToOriginal() As Boolean
        SetCurrentCulureToOriginal = False
        Try

            ' The saved thread is replaced by the calling thread, so the culture is put back on
            ' whichever thread makes this call.
            If moCurrentThread Is Nothing = False Then
                moCurrentThread = Thread.CurrentThread
            End If

            If moOriginalCulture Is Nothing = False Then
                moCurrentThread.CurrentCulture = moOriginalCulture
            End If

            ' Returns True also when no culture was saved; nothing is changed in that case.
            SetCurrentCulureToOriginal = True
        Catch ex As Exception
            SetCurrentCulureToOriginal = False
            moException.HandleException(ex)
        Finally
        End Try

    End Function

End Class
