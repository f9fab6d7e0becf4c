' Stands in for Excel's Range, Font, Interior and Border (Microsoft.Office.Interop.Excel) as
' cExcelClass (PriroZo) and cExcel (ZenroMex) use them. Values go into the NPOI sheet; fonts,
' number format, wrap, fill, borders, merges, comments and column widths are kept in the sheet.
' Written from those callers, with only the members they use.
Namespace Microsoft.Office.Interop.Excel

    Public Class Range
        Friend moWorksheet As Worksheet
        Friend mnRow1, mnCol1, mnRow2, mnCol2 As Integer
        Private moSheet As ISheet
        ' "" a block of cells, "C" its columns, "R" its rows: what Count counts.
        Private msKind As String

        Friend Sub New(ByVal oWorksheet As Worksheet, ByVal nRow1 As Integer, ByVal nCol1 As Integer, ByVal nRow2 As Integer, ByVal nCol2 As Integer, Optional ByVal sKind As String = "")
            moWorksheet = oWorksheet
            moSheet = oWorksheet.moSheet
            mnRow1 = nRow1 : mnCol1 = nCol1 : mnRow2 = nRow2 : mnCol2 = nCol2
            msKind = sKind
        End Sub

        ' Cells(r, c) is the cell at that place in the range, and setting it sets the cell's value.
        ' With one index it is the i-th column, as the callers use it on Columns.
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Dim i As Integer = CInt(RowIndex) - 1
                ' With one index this always gives the i-th column of the range; Excel does so
                ' only on a Columns range, gives the i-th row on a Rows range and otherwise counts
                ' cells across each row in turn.
                If ColumnIndex Is Nothing Then Return New Range(moWorksheet, mnRow1, mnCol1 + i, mnRow2, mnCol1 + i)
                Return New Range(moWorksheet, mnRow1 + i, mnCol1 + CInt(ColumnIndex) - 1, mnRow1 + i, mnCol1 + CInt(ColumnIndex) - 1)
            End Get
            Set(ByVal value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(moWorksheet, mnRow1, mnCol1, mnRow2, mnCol2)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(moWorksheet, mnRow1, mnCol1, mnRow2, mnCol2, "C")
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(moWorksheet, mnRow1, mnCol1, mnRow2, mnCol2, "R")
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If msKind = "C" Then Return mnCol2 - mnCol1 + 1
                If msKind = "R" Then Return mnRow2 - mnRow1 + 1
                Return (mnCol2 - mnCol1 + 1) * (mnRow2 - mnRow1 + 1)
            End Get
        End Property

        ' One cell gives its value; more give a 1-based Object(rows, columns). Dates come as Date.
        Public Property Value As Object
            Get
                Dim oEvaluator As IFormulaEvaluator = moWorksheet.moWorkbook.moBook.GetCreationHelper.CreateFormulaEvaluator
                If mnRow1 = mnRow2 AndAlso mnCol1 = mnCol2 Then Return ReadCell(oEvaluator, mnRow1, mnCol1)
                Dim oData As Array = Array.CreateInstance(GetType(Object), {mnRow2 - mnRow1 + 1, mnCol2 - mnCol1 + 1}, {1, 1})
                For r As Integer = mnRow1 To mnRow2
                    For c As Integer = mnCol1 To mnCol2
                        oData.SetValue(ReadCell(oEvaluator, r, c), r - mnRow1 + 1, c - mnCol1 + 1)
                    Next
                Next
                Return oData
            End Get
            Set(ByVal value As Object)
                Value2 = value
            End Set
        End Property

        ' Set from a two-dimensional array, it fills the range by position from the array's first
        ' element (cells beyond the array are left as they are); any other value goes into every cell.
        Public WriteOnly Property Value2 As Object
            Set(ByVal value As Object)
                Dim oArray As Array = TryCast(value, Array)
                For r As Integer = 0 To mnRow2 - mnRow1
                    For c As Integer = 0 To mnCol2 - mnCol1
                        If oArray Is Nothing Then
                            PutValue(mnRow1 + r, mnCol1 + c, value)
                        ElseIf r <= oArray.GetUpperBound(0) - oArray.GetLowerBound(0) AndAlso c <= oArray.GetUpperBound(1) - oArray.GetLowerBound(1) Then
                            PutValue(mnRow1 + r, mnCol1 + c, oArray.GetValue(oArray.GetLowerBound(0) + r, oArray.GetLowerBound(1) + c))
                        End If
                    Next
                Next
            End Set
        End Property

        ' "=..." as it is typed into a cell.
        Public WriteOnly Property Formula As Object
            Set(ByVal value As Object)
                Value2 = value
            End Set
        End Property

        ' Empty cells give Nothing; a formula gives its result.
        Private Function ReadCell(ByVal oEvaluator As IFormulaEvaluator, ByVal nRow As Integer, ByVal nCol As Integer) As Object
            Dim oCell As ICell = moSheet.GetRow(nRow - 1)?.GetCell(nCol - 1)
            If oCell Is Nothing Then Return Nothing
            Dim oValue As CellValue = oEvaluator.Evaluate(oCell)
            If oValue Is Nothing Then Return Nothing
            ' Error results, such as a division by zero, fall through and give Nothing, where
            ' Excel returns an error value in the cell's place.
            Select Case oValue.CellType
                Case CellType.Numeric
                    If oCell.CellType = CellType.Numeric AndAlso DateUtil.IsCellDateFormatted(oCell) Then Return oCell.DateCellValue
                    Return oValue.NumberValue
                Case CellType.String
                    Return oValue.StringValue
                Case CellType.Boolean
                    Return oValue.BooleanValue
            End Select
            Return Nothing
        End Function

        ' Text beginning with "=" is a formula; a leading apostrophe keeps the rest as text. An empty
        ' value clears the cell and does not add one to the used range.
        Private Sub PutValue(ByVal nRow As Integer, ByVal nCol As Integer, ByVal oValue As Object)
            If oValue Is Nothing OrElse IsDBNull(oValue) OrElse "".Equals(oValue) Then
                moSheet.GetRow(nRow - 1)?.GetCell(nCol - 1)?.SetBlank()
                Return
            End If
            Dim oCell As ICell = GetCell(nRow, nCol)
            If TypeOf oValue Is String AndAlso CStr(oValue).StartsWith("=") Then
                oCell.SetCellFormula(CStr(oValue).Substring(1))
            ElseIf TypeOf oValue Is String Then
                ' Text is stored as text here even when it reads as a number or date, such as
                ' "12"; Excel, given such text, converts it to a number or date unless it starts
                ' with an apostrophe.
                oCell.SetCellValue(If(CStr(oValue).StartsWith("'"), CStr(oValue).Substring(1), CStr(oValue)))
            ElseIf TypeOf oValue Is Boolean Then
                oCell.SetCellValue(CBool(oValue))
            ElseIf TypeOf oValue Is Date Then
                oCell.SetCellValue(CDate(oValue))
            ElseIf IsNumeric(oValue) Then
                oCell.SetCellValue(CDbl(oValue))
            Else
                oCell.SetCellValue(oValue.ToString)
            End If
        End Sub

        Private Function GetCell(ByVal nRow As Integer, ByVal nCol As Integer) As ICell
            Dim oRow As IRow = If(moSheet.GetRow(nRow - 1), moSheet.CreateRow(nRow - 1))
            Return If(oRow.GetCell(nCol - 1), oRow.CreateCell(nCol - 1))
        End Function

        Private Iterator Function AllCells() As IEnumerable(Of ICell)
            For r As Integer = mnRow1 To mnRow2
                For c As Integer = mnCol1 To mnCol2
                    Yield GetCell(r, c)
                Next
            Next
        End Function

        Friend Sub SetStyle(ByVal sProperty As String, ByVal oValue As Object)
            For Each oCell As ICell In AllCells()
                CellUtil.SetCellStyleProperty(oCell, sProperty, oValue)
            Next
        End Sub

        ' Each cell gets a copy of its own font with the change made; cells sharing a font share the copy.
        Friend Sub SetFont(ByVal oChange As Action(Of IFont))
            Dim oBook As IWorkbook = moWorksheet.moWorkbook.moBook
            Dim oCopies As New Dictionary(Of Short, IFont)
            For Each oCell As ICell In AllCells()
                If Not oCopies.ContainsKey(oCell.CellStyle.FontIndex) Then
                    oCopies(oCell.CellStyle.FontIndex) = oBook.CreateFont
                    oCopies(oCell.CellStyle.FontIndex).CloneStyleFrom(oBook.GetFontAt(oCell.CellStyle.FontIndex))
                    oChange(oCopies(oCell.CellStyle.FontIndex))
                End If
                CellUtil.SetFont(oCell, oCopies(oCell.CellStyle.FontIndex))
            Next
        End Sub

        Public WriteOnly Property NumberFormat As Object
            Set(ByVal value As Object)
                SetStyle(CellUtil.DATA_FORMAT, moWorksheet.moWorkbook.moBook.CreateDataFormat.GetFormat(CStr(value)))
            End Set
        End Property

        Public WriteOnly Property WrapText As Object
            Set(ByVal value As Object)
                SetStyle(CellUtil.WRAP_TEXT, CBool(value))
            End Set
        End Property

        ' In characters.
        Public WriteOnly Property ColumnWidth As Object
            Set(ByVal value As Object)
                For c As Integer = mnCol1 To mnCol2
                    moSheet.SetColumnWidth(c - 1, CInt(CDbl(value) * 256))
                Next
            End Set
        End Property

        Public Sub AutoFit()
            ' Here every range fits the widths of its columns; Excel's AutoFit applies only to a
            ' range of whole rows or whole columns and fits the rows' heights when given rows.
            For c As Integer = mnCol1 To mnCol2
                moSheet.AutoSizeColumn(c - 1)
            Next
        End Sub

        ' A single cell stays as it is.
        Public Sub Merge()
            ' Values in the merged cells all stay in the sheet here; Excel keeps only the
            ' upper-left cell's value.
            If Count > 1 Then moSheet.AddMergedRegionUnsafe(New CellRangeAddress(mnRow1 - 1, mnRow2 - 1, mnCol1 - 1, mnCol2 - 1))
        End Sub

        ' On the first cell, which must not hold a comment yet.
        Public Sub AddComment(ByVal Text As Object)
            Dim oCell As ICell = GetCell(mnRow1, mnCol1)
            If oCell.CellComment IsNot Nothing Then Throw New InvalidOperationException("The cell already has a comment.")
            Dim oHelper As ICreationHelper = moWorksheet.moWorkbook.moBook.GetCreationHelper
            Dim oComment As IComment = If(moSheet.DrawingPatriarch, moSheet.CreateDrawingPatriarch).CreateCellComment(oHelper.CreateClientAnchor)
            oComment.String = oHelper.CreateRichTextString(CStr(Text))
            oCell.CellComment = oComment
        End Sub

        ' Place and size in points.
        Public ReadOnly Property Top As Double
            Get
                Return Enumerable.Range(0, mnRow1 - 1).Sum(Function(r) If(moSheet.GetRow(r)?.HeightInPoints, moSheet.DefaultRowHeightInPoints))
            End Get
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return Enumerable.Range(0, mnCol1 - 1).Sum(Function(c) moSheet.GetColumnWidthInPixels(c) * 0.75)
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Enumerable.Range(mnCol1 - 1, mnCol2 - mnCol1 + 1).Sum(Function(c) moSheet.GetColumnWidthInPixels(c) * 0.75)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Border
            Get
                Return New Border(Me)
            End Get
        End Property
    End Class

    Public Class Font
        Private moRange As Range

        Friend Sub New(ByVal oRange As Range)
            moRange = oRange
        End Sub

        Public WriteOnly Property Bold As Object
            Set(ByVal value As Object)
                moRange.SetFont(Sub(oFont) oFont.IsBold = CBool(value))
            End Set
        End Property

        Public WriteOnly Property Italic As Object
            Set(ByVal value As Object)
                moRange.SetFont(Sub(oFont) oFont.IsItalic = CBool(value))
            End Set
        End Property

        Public WriteOnly Property Name As Object
            Set(ByVal value As Object)
                moRange.SetFont(Sub(oFont) oFont.FontName = CStr(value))
            End Set
        End Property

        Public WriteOnly Property Size As Object
            Set(ByVal value As Object)
                moRange.SetFont(Sub(oFont) oFont.FontHeightInPoints = CDbl(value))
            End Set
        End Property

        Public WriteOnly Property ColorIndex As Object
            Set(ByVal value As Object)
                moRange.SetFont(Sub(oFont) oFont.Color = PaletteIndex(value))
            End Set
        End Property
    End Class

    Public Class Interior
        Private moRange As Range

        Friend Sub New(ByVal oRange As Range)
            moRange = oRange
        End Sub

        ' A solid fill in that colour.
        Public WriteOnly Property ColorIndex As Object
            Set(ByVal value As Object)
                moRange.SetStyle(CellUtil.FILL_FOREGROUND_COLOR, PaletteIndex(value))
                moRange.SetStyle(CellUtil.FILL_PATTERN, If(CInt(value) > 0, FillPattern.SolidForeground, FillPattern.NoFill))
            End Set
        End Property

        ' Held, without effect on the sheet.
        Public Property Pattern As Object
    End Class

    Public Class Border
        Private moRange As Range

        Friend Sub New(ByVal oRange As Range)
            moRange = oRange
        End Sub

        ' All four edges of every cell.
        Public WriteOnly Property LineStyle As Object
            Set(ByVal value As Object)
                Dim iStyle As BorderStyle = BorderStyle.None
                ' Any value not listed below, such as a dash-dot style, removes the borders in
                ' this stub, where Excel applies that style.
                Select Case CType(value, XlLineStyle)
                    Case XlLineStyle.xlContinuous : iStyle = BorderStyle.Thin
                    Case XlLineStyle.xlDash : iStyle = BorderStyle.Dashed
                    Case XlLineStyle.xlDot : iStyle = BorderStyle.Dotted
                    Case XlLineStyle.xlDouble : iStyle = BorderStyle.Double
                End Select
                For Each sEdge As String In {CellUtil.BORDER_TOP, CellUtil.BORDER_BOTTOM, CellUtil.BORDER_LEFT, CellUtil.BORDER_RIGHT}
                    moRange.SetStyle(sEdge, iStyle)
                Next
            End Set
        End Property
    End Class

    Friend Module mColors
        ' Excel's colour index 1-56 is the .xls palette entry 8-63; anything else is automatic.
        Friend Function PaletteIndex(ByVal value As Object) As Short
            If CInt(value) > 0 Then Return CShort(CInt(value) + 7)
            Return IndexedColors.Automatic.Index
        End Function
    End Module

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlPattern
        xlPatternSolid = 1
        xlPatternNone = -4142
    End Enum

End Namespace
