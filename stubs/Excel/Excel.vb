' Stands in for the Excel object model (Microsoft.Office.Interop.Excel) that cExcelClass (PriroZo)
' and cExcel (ZenroMex) drive. There is no Excel here: NPOI holds the workbook in memory, Open reads
' an .xls file and SaveAs writes one. "Showing" Excel puts nothing on a screen; the workbook stays in
' memory until it is saved. Written from those callers, with only the members they use.
Namespace Microsoft.Office.Interop.Excel

    ' An interface, as the callers use it: New Excel.Application gives an ApplicationClass.
    <System.Runtime.InteropServices.CoClass(GetType(ApplicationClass))>
    Public Interface Application
        Property DisplayAlerts As Boolean
        Property Visible As Boolean
        Property WindowState As XlWindowState
        ReadOnly Property Workbooks As Workbooks
        ReadOnly Property Version As String
        Function InchesToPoints(ByVal Inches As Double) As Double
        Sub Quit()
    End Interface

    Public Class ApplicationClass
        Implements Application

        Private moWorkbooks As New Workbooks

        ''' <summary>
        ''' These three are held only: no window is shown, sized or hidden and nothing prompts,
        ''' whereas Excel applies them to its window and, with DisplayAlerts true, asks before
        ''' overwriting or dropping changes.
        ''' </summary>
        Public Property DisplayAlerts As Boolean Implements Application.DisplayAlerts
        Public Property Visible As Boolean Implements Application.Visible
        Public Property WindowState As XlWindowState Implements Application.WindowState

        Public ReadOnly Property Workbooks As Workbooks Implements Application.Workbooks
            Get
                Return moWorkbooks
            End Get
        End Property

        ' The version of the spreadsheet package that does the work.
        Public ReadOnly Property Version As String Implements Application.Version
            Get
                Return GetType(HSSFWorkbook).Assembly.GetName().Version.ToString
            End Get
        End Property

        Public Function InchesToPoints(ByVal Inches As Double) As Double Implements Application.InchesToPoints
            Return Inches * 72
        End Function

        ''' <summary>
        ''' Empty in this stub; Excel ends its application process here.
        ''' </summary>
        Public Sub Quit() Implements Application.Quit
        End Sub
    End Class

    Public Enum XlWindowState
        xlMaximized = -4137
    End Enum

    Public Class Workbooks
        ' A new workbook has one sheet, "Sheet1".
        Public Function Add() As Workbook
            Return New Workbook(New HSSFWorkbook)
        End Function

        ' Only the file name is used; the callers pass Nothing for the other arguments.
        Public Function Open(ByVal Filename As String, ByVal ParamArray oOptions() As Object) As Workbook
            Using oStream As New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Return New Workbook(WorkbookFactory.Create(oStream))
            End Using
        End Function
    End Class

    Public Class Workbook
        Friend moBook As IWorkbook
        Friend moSheetList As New List(Of Worksheet)
        Private moSheets As Sheets

        Friend Sub New(ByVal oBook As IWorkbook)
            moBook = oBook
            If moBook.NumberOfSheets = 0 Then moBook.CreateSheet("Sheet1")
            For iSheet As Integer = 0 To moBook.NumberOfSheets - 1
                moSheetList.Add(New Worksheet(Me, moBook.GetSheetAt(iSheet)))
            Next
            moSheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return moSheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return moSheets
            End Get
        End Property

        ' Unsaved changes are dropped, as with alerts off.
        Public Sub Close()
            moBook.Close()
        End Sub
    End Class

    Public Class Sheets
        Private moWorkbook As Workbook

        Friend Sub New(ByVal oWorkbook As Workbook)
            moWorkbook = oWorkbook
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return moWorkbook.moSheetList.Count
            End Get
        End Property

        ' 1-based.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                ' Index is always taken as a number, so a sheet name throws here, while Excel also
                ' accepts a sheet's name.
                Return moWorkbook.moSheetList(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add() As Worksheet
            ' The new sheet always goes last here; Excel, given no position, inserts it before the
            ' active sheet.
            Dim oSheet As New Worksheet(moWorkbook, moWorkbook.moBook.CreateSheet())
            moWorkbook.moSheetList.Add(oSheet)
            Return oSheet
        End Function
    End Class

    Public Class Worksheet
        Friend moWorkbook As Workbook
        Friend moSheet As ISheet
        Private moShapes As New Shapes
        Private moPageSetup As PageSetup
        Private moPageBreaks As HPageBreaks

        Friend Sub New(ByVal oWorkbook As Workbook, ByVal oSheet As ISheet)
            moWorkbook = oWorkbook
            moSheet = oSheet
            moPageSetup = New PageSetup(oSheet)
            moPageBreaks = New HPageBreaks(oSheet)
        End Sub

        Public Sub Delete()
            moWorkbook.moBook.RemoveSheetAt(moWorkbook.moBook.GetSheetIndex(moSheet))
            moWorkbook.moSheetList.Remove(Me)
        End Sub

        ' Writes the whole workbook, as Excel does.
        Public Sub SaveAs(ByVal Filename As String)
            ' Always writes the binary .xls format, whatever the file name's extension; Excel
            ' chooses the format from its FileFormat argument, which this stub does not take.
            Using oStream As New System.IO.FileStream(Filename, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                moWorkbook.moBook.Write(oStream, True)
            End Using
        End Sub

        ' Every cell of the sheet.
        Public ReadOnly Property Cells As Range
            Get
                With moWorkbook.moBook.SpreadsheetVersion
                    Return New Range(Me, 1, 1, .MaxRows, .MaxColumns)
                End With
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells.Columns
            End Get
        End Property

        ' From the first to the last cell that was written; A1 on an empty sheet.
        Public ReadOnly Property UsedRange As Range
            Get
                Dim aoRows = Enumerable.Range(moSheet.FirstRowNum, moSheet.LastRowNum - moSheet.FirstRowNum + 1).Select(Function(r) moSheet.GetRow(r)).Where(Function(o) o IsNot Nothing AndAlso o.LastCellNum > 0).ToList
                If aoRows.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, aoRows.First.RowNum + 1, aoRows.Min(Function(o) o.FirstCellNum) + 1, aoRows.Last.RowNum + 1, aoRows.Max(Function(o) o.LastCellNum))
            End Get
        End Property

        ' Cell1 is an address ("A1", "A1:D11") or a Range; with Cell2 the range spans both.
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim aiBox1() As Integer = GetBox(Cell1)
                Dim aiBox2() As Integer = If(Cell2 Is Nothing, aiBox1, GetBox(Cell2))
                Return New Range(Me, Math.Min(aiBox1(0), aiBox2(0)), Math.Min(aiBox1(1), aiBox2(1)), Math.Max(aiBox1(2), aiBox2(2)), Math.Max(aiBox1(3), aiBox2(3)))
            End Get
        End Property

        Private Function GetBox(ByVal oCell As Object) As Integer()
            If TypeOf oCell Is Range Then
                Dim oRange As Range = oCell
                Return {oRange.mnRow1, oRange.mnCol1, oRange.mnRow2, oRange.mnCol2}
            End If
            Dim oAddress As CellRangeAddress = CellRangeAddress.ValueOf(CStr(oCell))
            Return {oAddress.FirstRow + 1, oAddress.FirstColumn + 1, oAddress.LastRow + 1, oAddress.LastColumn + 1}
        End Function

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return moPageSetup
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return moShapes
            End Get
        End Property

        Public ReadOnly Property HPageBreaks As HPageBreaks
            Get
                Return moPageBreaks
            End Get
        End Property
    End Class

    ' Header, footer, orientation and margins (in points) go into the sheet's print settings.
    Public Class PageSetup
        Private moSheet As ISheet

        Friend Sub New(ByVal oSheet As ISheet)
            moSheet = oSheet
        End Sub

        Public WriteOnly Property LeftHeader As String
            Set(ByVal sValue As String)
                moSheet.Header.Left = sValue
            End Set
        End Property
        Public WriteOnly Property CenterHeader As String
            Set(ByVal sValue As String)
                moSheet.Header.Center = sValue
            End Set
        End Property
        Public WriteOnly Property RightHeader As String
            Set(ByVal sValue As String)
                moSheet.Header.Right = sValue
            End Set
        End Property
        Public WriteOnly Property LeftFooter As String
            Set(ByVal sValue As String)
                moSheet.Footer.Left = sValue
            End Set
        End Property
        Public WriteOnly Property CenterFooter As String
            Set(ByVal sValue As String)
                moSheet.Footer.Center = sValue
            End Set
        End Property
        Public WriteOnly Property RightFooter As String
            Set(ByVal sValue As String)
                moSheet.Footer.Right = sValue
            End Set
        End Property
        Public WriteOnly Property Orientation As XlPageOrientation
            Set(ByVal iValue As XlPageOrientation)
                moSheet.PrintSetup.Landscape = (iValue = XlPageOrientation.xlLandscape)
            End Set
        End Property
        Public WriteOnly Property LeftMargin As Double
            Set(ByVal nValue As Double)
                moSheet.SetMargin(MarginType.LeftMargin, nValue / 72)
            End Set
        End Property
        Public WriteOnly Property RightMargin As Double
            Set(ByVal nValue As Double)
                moSheet.SetMargin(MarginType.RightMargin, nValue / 72)
            End Set
        End Property
        Public WriteOnly Property TopMargin As Double
            Set(ByVal nValue As Double)
                moSheet.SetMargin(MarginType.TopMargin, nValue / 72)
            End Set
        End Property
        Public WriteOnly Property BottomMargin As Double
            Set(ByVal nValue As Double)
                moSheet.SetMargin(MarginType.BottomMargin, nValue / 72)
            End Set
        End Property
    End Class

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlPaperSize
        xlPaperLetter = 1
        xlPaperA4 = 9
    End Enum

    ' Pictures are held with their place and size, not written into the sheet: the callers link
    ' them to their file rather than save them with the workbook.
    Public Class Shapes
        Private moShapes As New List(Of Shape)

        ''' <summary>
        ''' LinkToFile and SaveWithDocument are ignored here and nothing is drawn; in Excel the
        ''' picture appears on the sheet, linked, embedded or both as those two arguments say.
        ''' </summary>
        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Microsoft.Office.Core.MsoTriState, ByVal SaveWithDocument As Microsoft.Office.Core.MsoTriState, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            If Not System.IO.File.Exists(Filename) Then Throw New System.IO.FileNotFoundException(Filename)
            moShapes.Add(New Shape With {.Left = Left, .Top = Top, .Width = Width, .Height = Height})
            Return moShapes.Last
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return moShapes.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Object) As Shape
            ' Index is always taken as a 1-based number, so a shape's name throws here, while
            ' Excel also accepts the name.
            Return moShapes(CInt(Index) - 1)
        End Function
    End Class

    Public Class Shape
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class HPageBreaks
        Private moSheet As ISheet

        Friend Sub New(ByVal oSheet As ISheet)
            moSheet = oSheet
        End Sub

        ' The break goes above the first row of Before.
        Public Function Add(ByVal Before As Object) As HPageBreak
            moSheet.SetRowBreak(CType(Before, Range).mnRow1 - 2)
            ' Returns an empty object here; Excel's page break has properties such as its
            ' location.
            Return New HPageBreak
        End Function
    End Class

    Public Class HPageBreak
    End Class

End Namespace
