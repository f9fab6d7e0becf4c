' Renders report sections into a C1 preview document as tables and prints the finished document.
' DisplaySectionValueOnNextRow lays a section out as one header row followed by one data row per
' record. DisplaySectionValueOnSameRow lays each column out as a label cell followed by a value
' cell on a single row, and starts a new table whenever the integer part of the column order
' number changes. Both order the columns the same way, apply per-column fonts, colours, alignment
' and number formats, and add a trailing filler column. They then run AlignTable, SetBorderStyle
' and SetLineSpacing and pass the section's final table to DisplaySectionOnPosition, which puts it
' in the page header, the page footer or the body flow.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports PriroZo.mCommonGlobals
Imports C1.C1Preview

Partial Public Class cReport



    ''' <summary>
    ''' Draw on the preview screen.
    ''' </summary>
    ''' <param name="oSection">oSection consists of the fields necessary to draw the table
    ''' on the Viewer Screen</param>
    ''' <returns>
    ''' Type : True ()\ False
    ''' DEscription : True Denotes The Successful Drawing of the Table
    '''               False Denotes that there exists an Exception.
    ''' Result Type : Boolean
    ''' </returns>
    ''' <history>
    ''' Sep 28, 2004 applied numeric, date formatting  
    ''' Nov 03, 2006 changed ExportData to DisplaySectionValueOnNextRow. 
    ''' Added sections DisplaySectionValueOnSameRow and DisplaySectionOnPosition. 
    ''' </history>
    Private Function DisplaySectionValueOnNextRow(ByVal oSection As cSection) As Boolean

        ' bSetFonts doubles as the success flag: each step that can fail writes into it, later
        ' steps run only while it is True, and the Finally block returns it.
        Dim iCol, iRow, iNextRow, iColCount, iNextColumn As Integer
        Dim bSetFonts As Boolean
        Dim sBlankLine As String
        Dim iColNo As Integer
        Dim aySortedColumns() As Single
        Dim Col As cColumn
        Dim dicColumns As Dictionary(Of Single, Integer)
        Dim oLineDef As New LineDef
        Dim oTable As C1.C1Preview.RenderTable
        Dim tcColumn As TableCol
        Dim mcRowCol As TableRow
        Dim bFormatNo As Boolean
        Dim dNumber As Double
        Dim oFont As System.Drawing.Font

        Dim sCurrencySymbol As String = ""

        Try

            ' The current culture's currency symbol is used below to detect currency text in
            ' numeric cells and to put the symbol back after formatting.
            sCurrencySymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

            Cursor.Current = Cursors.WaitCursor

            ' The status text is the language string plus the section name; the Finally block
            ' clears it again through the same event.
            sBlankLine = mGlobal.GetLangString(366) & ".. " & oSection.Name

            RaiseEvent ShowStatus(sBlankLine)


            If oSection.Title.Text.Trim <> "" Then


            End If

            oTable = New RenderTable(moDocument)

            oTable.Style.WordWrap = oSection.WrapText
            oTable.Style.TextAlignVert = AlignVertEnum.Top

            'Setting the header texts

            'put column ids in sorted array
            ReDim aySortedColumns(oSection.Columns.Count - 1)

            iColNo = 0

            ' Create a dictionary so columns can be referenced by orderno.
            ' Discovered that part of this functionality requires the columns to
            ' be accessed by column id.
            ' I'm uncomfortable with updating the column clear, so this seemed
            ' the best way to handle the issue.

            dicColumns = New Dictionary(Of Single, Integer)

            ' The first column decides the key for all columns: a non-zero OrderNo keys every
            ' column by OrderNo, otherwise every column is keyed by ColId. Keys must be unique,
            ' because Dictionary.Add throws on a duplicate and the Catch then returns False; an
            ' empty Columns collection also throws here on Columns(0).
            If oSection.Columns(0).OrderNo <> 0 Then

                For iCol = 0 To oSection.Columns.Count - 1

                    dicColumns.Add(oSection.Columns(iCol).OrderNo, iColNo)
                    aySortedColumns(iColNo) = oSection.Columns(iCol).OrderNo
                    iColNo = iColNo + 1
                Next
            Else
                For iCol = 0 To oSection.Columns.Count - 1

                    dicColumns.Add(oSection.Columns(iCol).ColId, iColNo)
                    aySortedColumns(iColNo) = oSection.Columns(iCol).ColId
                    iColNo = iColNo + 1
                Next

            End If


            ' After sorting, position i in aySortedColumns is the display position, and dicColumns
            ' maps that key back to the column's index in oSection.Columns. For example, OrderNo
            ' values 3, 1, 2 at indexes 0, 1, 2 sort to 1, 2, 3 and resolve to columns 1, 2, 0.
            Array.Sort(aySortedColumns)

            ' iRow is never assigned, so it is 0: row 0 is the header row and the data goes in
            ' rows 1 to NoOfRows.
            mcRowCol = oTable.Rows(iRow)

            'Draw the headers and data

            For iNextRow = 1 To oSection.NoOfRows

                ' Indexing each row from 1 to NoOfRows brings the table to its full row count
                ' before any cell is filled.
                mcRowCol = oTable.Rows(iNextRow)

            Next

            ' The row group that starts at row 0 and has one row is marked as the header, so the
            ' header row repeats wherever the table continues on another page.
            oTable.RowGroups(0, 1).Header = TableHeaderEnum.All

            'Populating the data
            For iColCount = 0 To iColNo - 1

                With oTable

                    'Column not visible, so skip and go on to next assignment
                    Col = oSection.Columns(dicColumns(aySortedColumns(iColCount)))

                    ' A skipped column still owns table column iColCount, which stays empty,
                    ' because the table column index follows the sorted position and not a count
                    ' of visible columns.
                    If Not Col.Visible Then
                        Continue For
                    End If

                    tcColumn = .Cols(iColCount)

                    ' The width is fixed from the column's Width; when mbStrechColumn is set, only
                    ' the last column stretches later.
                    oTable.Cols(iColCount).SizingMode = TableSizingModeEnum.Fixed
                    oTable.Cols(iColCount).Width = CType(Col.Width, Double)

                    ' GetFont fills oFont and reports success. On failure, the font's error
                    ' message is stored and the loop ends with bSetFonts False, so the table is
                    ' neither formatted nor placed and the function returns False.
                    bSetFonts = Col.HeaderFont.GetFont(oFont)

                    If bSetFonts Then

                        oTable.Cells(iRow, iColCount).Style.Font = oFont
                        oTable.Cells(iRow, iColCount).Text = Col.HeaderText
                        oTable.Cells(iRow, iColCount).Style.TextColor = Col.HeaderFontColor

                        Select Case Col.HeaderAlignment
                            Case Alignments.CenterAlign
                                oTable.Cells(iRow, iColCount).Style.TextAlignHorz = AlignHorzEnum.Center
                            Case Alignments.LeftAlign
                                oTable.Cells(iRow, iColCount).Style.TextAlignHorz = AlignHorzEnum.Left
                            Case Alignments.RightAlign
                                oTable.Cells(iRow, iColCount).Style.TextAlignHorz = AlignHorzEnum.Right
                        End Select

                        bSetFonts = Col.DetailFont.GetFont(oFont)

                        If bSetFonts Then
                            ' The detail font, colour and alignment go on the whole column style,
                            ' so they reach every data cell, while the header cell keeps the style
                            ' set on it just above.
                            oTable.Cols(iColCount).Style.Font = oFont
                            oTable.Cols(iColCount).Style.TextColor = Col.DetailFontColor

                            Select Case Col.DetailAlignment
                                Case Alignments.CenterAlign
                                    oTable.Cols(iColCount).Style.TextAlignHorz = AlignHorzEnum.Center
                                Case Alignments.LeftAlign
                                    oTable.Cols(iColCount).Style.TextAlignHorz = AlignHorzEnum.Left
                                Case Alignments.RightAlign
                                    oTable.Cols(iColCount).Style.TextAlignHorz = AlignHorzEnum.Right
                            End Select

                            For iNextColumn = 1 To oSection.NoOfRows

                                ' String and Date columns are copied as text unchanged; any other
                                ' ColumnFormat is used as a Format pattern for numeric values.
                                If Col.ColumnFormat = "String" Then
                                    .Rows(iNextColumn).Item(iColCount).Text = CType(oSection.CellValue(Col.ColId, iNextColumn), String)
                                ElseIf Col.ColumnFormat = "Date" Then
                                    .Rows(iNextColumn).Item(iColCount).Text = CType(oSection.CellValue(Col.ColId, iNextColumn), String)
                                Else
                                    bFormatNo = False
                                    ' Text that contains the currency symbol is flagged so that
                                    ' the symbol can be prefixed again, since the formatted Double
                                    ' carries no symbol of its own.
                                    If ("" & oSection.CellValue(Col.ColId, iNextColumn)).ToString.Contains(sCurrencySymbol) Then
                                        bFormatNo = True
                                    Else
                                        bFormatNo = False
                                    End If
                                    dNumber = 0.0

                                    ' For example, with ColumnFormat "#,##0.00" and cell text
                                    ' "1234.5", dNumber is 1234.5 and the cell shows "1,234.50"
                                    ' (separators follow the current culture); text that is not
                                    ' numeric falls through to a plain copy.
                                    If IsNumeric("" & oSection.CellValue(Col.ColId, iNextColumn)) Then
                                        dNumber = moGlobalGen.CDbl1("" & oSection.CellValue(Col.ColId, iNextColumn))

                                        If bFormatNo Then

                                            .Rows(iNextColumn).Item(iColCount).Text = sCurrencySymbol & Format(dNumber, Col.ColumnFormat)

                                        Else

                                            .Rows(iNextColumn).Item(iColCount).Text = Format(dNumber, Col.ColumnFormat)

                                        End If

                                    Else

                                        .Rows(iNextColumn).Item(iColCount).Text = CType(oSection.CellValue(Col.ColId, iNextColumn), String)

                                    End If

                                End If


                            Next

                        Else
                            msErrorMsg = Col.DetailFont.ErrorMessage
                            Exit For

                        End If

                    Else
                        msErrorMsg = Col.HeaderFont.ErrorMessage
                        Exit For

                    End If

                End With
            Next

            'Hide the last column
            tcColumn = oTable.Cols(iColCount)
            ' When the loop runs to the end, iColCount equals iColNo, so tcColumn is the extra
            ' column to the right of the data; with 4 columns it is table column 4. Its row 1
            ' holds a space in transparent text.
            tcColumn(1).Text = " "
            tcColumn.Style.TextColor = Color.Transparent

            'Set borders for elements
            If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Or oSection.BorderStyle = EnumTableBorderStyle.TableHeaderFooter Then
                ' For the borderless and top-only styles listed, the filler's left line is
                ' transparent; for the other styles it is black and draws the right edge of the
                ' last data column.
                tcColumn.Style.GridLines.Left = New LineDef(Color.Transparent)
            Else
                tcColumn.Style.GridLines.Left = New LineDef(Color.Black)
            End If

            ' All the filler's other lines are transparent, so the filler itself shows no border.
            tcColumn.Style.GridLines.Bottom = New LineDef(Color.Transparent)
            tcColumn.Style.GridLines.Right = New LineDef(Color.Transparent)
            tcColumn.Style.GridLines.Top = New LineDef(Color.Transparent)
            tcColumn.Style.GridLines.Horz = New LineDef(Color.Transparent)
            tcColumn.Style.GridLines.Vert = New LineDef(Color.Transparent)
            tcColumn.Visible = True

            If bSetFonts = True Then

                ' AlignTable and SetBorderStyle run only while every font succeeded, and each one
                ' returns its own success; SetBorderStyle gets no section type and the data row
                ' count.
                bSetFonts = AlignTable(oTable, oSection.Align)

                If bSetFonts = True Then
                    bSetFonts = SetBorderStyle(oTable, oSection.BorderStyle, EnumSectionType.NotSet, oSection.NoOfRows)
                    ' With the TableHeaderFooter style, row NoOfRows, which is the last data row,
                    ' is bolded across Columns.Count column indexes so that it reads as a footer
                    ' row.
                    If oSection.BorderStyle = EnumTableBorderStyle.TableHeaderFooter Then
                        For iCol = 0 To oSection.Columns.Count - 1
                            oTable.Rows(oSection.NoOfRows).Item(iCol).Style.FontBold = True
                        Next
                    End If
                End If

            End If

            'Setting the linespacing
            If bSetFonts = True Then

                ' Line spacing is the last formatting step, and the table is placed only when it
                ' succeeds.
                bSetFonts = SetLineSpacing(oTable, oSection.LineSpacing, oSection.CustomSpacing)
                If bSetFonts = True Then

                    ' RenderComplete stays False while the table is placed; if an exception occurs
                    ' before the next assignment, it remains False.
                    oSection.RenderComplete = False

                    If mbStrechColumn Then
                        ' With stretching on, the table width becomes automatic and the last
                        ' column (the filler) fills the remaining page width; a table that is too
                        ' wide splits across pages horizontally.
                        oTable.Width = CType("auto", Unit)
                        oTable.StretchColumns = StretchTableEnum.AllVectorsOnPage
                        oTable.Cols(oTable.Cols.Count - 1).Stretch = StretchColumnEnum.Fill
                        oTable.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
                    End If


                    ' The placement result is not read, so the return value reflects only the
                    ' formatting steps.
                    DisplaySectionOnPosition(oSection, oTable)

                    If oSection.SkipLineAfter Then
                        ' SkipLineAfter adds an empty text block after the table, which leaves a
                        ' blank line before the next section.
                        moDocument.RenderBlockText("")
                    End If
                    oSection.RenderComplete = True

                    ' Exit Try skips the next line, but the Finally block still runs, so the
                    ' status is cleared and bSetFonts is returned.
                    Exit Try

                End If

            End If

            ' Execution reaches this line only when a formatting step failed.
            oTable = Nothing

        Catch Exe As Exception

            bSetFonts = False
            ' The message is a language string, with a second one appended when the exception
            ' handler writes to its log; the original exception is then passed to HandleException.
            msErrorMsg = mGlobal.GetLangString(367)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If

            moException.HandleException(Exe)


        Finally

            sBlankLine = ""

            ' Clearing the status and restoring the cursor happen on every path, including after
            ' an exception.
            RaiseEvent ShowStatus(sBlankLine)

            Cursor.Current = Cursors.Default

            DisplaySectionValueOnNextRow = bSetFonts
        End Try

    End Function

    ''' <summary>
    ''' Places a finished table. For PageHeader or PageFooter, the table becomes the layout's header
    ''' or footer, or is nested inside the existing one; for any other position, it is appended to
    ''' the body. The result is True unless an exception occurs.
    ''' </summary>
    Private Function DisplaySectionOnPosition(ByVal osection As cSection, ByVal oTable As C1.C1Preview.RenderTable) As Boolean

        Dim bSectionRendered As Boolean
        Dim lHeaderDataRow As Integer
        Dim oHeaderObject As C1.C1Preview.RenderTable

        bSectionRendered = True

        oHeaderObject = Nothing

        bSectionRendered = False

        Try

            If osection.PositionOnReport = EnumPosOnReport.PageHeader Then

                ' CType throws if the existing header is not a RenderTable, and the Catch then
                ' returns False.
                oHeaderObject = CType(moDocument.PageLayout.PageHeader, C1.C1Preview.RenderTable)

                bSectionRendered = True

            ElseIf osection.PositionOnReport = EnumPosOnReport.PageFooter Then

                oHeaderObject = CType(moDocument.PageLayout.PageFooter, C1.C1Preview.RenderTable)

                bSectionRendered = True

            Else

                bSectionRendered = False

            End If

            If bSectionRendered Then

                ' The first section placed in an empty header or footer becomes that header or
                ' footer; later sections are nested inside it.
                If oHeaderObject Is Nothing Then

                    oHeaderObject = oTable

                    lHeaderDataRow = 0

                Else
                    ' For example, an existing header with rows 0 and 1 has Count 2, so the new
                    ' table goes into row 3 and row 2 stays empty. The cell in column 0 spans
                    ' three columns and holds the section table as its RenderObject.
                    lHeaderDataRow = oHeaderObject.Rows.Count

                    lHeaderDataRow = lHeaderDataRow + 1

                    oHeaderObject.Rows(lHeaderDataRow).Item(0).SpanCols = 3
                    oHeaderObject.Rows(lHeaderDataRow).Item(0).RenderObject = oTable

                End If

            Else

                ' For other positions, the flag is set again so that the body branch below still
                ' runs; before this, it only marked a header or footer.
                bSectionRendered = True

            End If

            If bSectionRendered Then

                Select Case osection.PositionOnReport

                    Case EnumPosOnReport.PageHeader
                        ' Assigning the object back and copying its Height sizes the layout's
                        ' header area to the combined table.
                        moDocument.PageLayout.PageHeader = oHeaderObject
                        moDocument.PageLayout.PageHeader.Height = oHeaderObject.Height

                    Case EnumPosOnReport.PageFooter
                        moDocument.PageLayout.PageFooter = oHeaderObject
                        moDocument.PageLayout.PageFooter.Height = oHeaderObject.Height

                    Case Else
                        ' Body sections are appended in the order they are drawn.
                        moDocument.RenderBlock(oTable)

                End Select

                bSectionRendered = True

            End If

        Catch ex As Exception
            bSectionRendered = False

        Finally

            DisplaySectionOnPosition = bSectionRendered

        End Try

    End Function

    ''' <summary>
    ''' Draw on the preview screen.
    ''' </summary>
    ''' <param name="oSection">oSection consists of the fields necessary to draw the table
    ''' on the Viewer Screen</param>
    ''' <returns>
    ''' Type : True ()\ False
    ''' DEscription : True Denotes The Successful Drawing of the Table
    '''               False Denotes that there exists an Exception.
    ''' Result Type : Boolean
    ''' </returns>
    ''' <history>
    ''' Sep 28, 2004 implement numberic, date formatting
    ''' Nov 03, 2006 changed ExportData to DisplaySectionValueOnNextRow. 
    ''' Added sections DisplaySectionValueOnSameRow and DisplaySectionOnPosition. 
    ''' </history>
    Private Function DisplaySectionValueOnSameRow(ByVal oSection As cSection) As Boolean

        ' Lays out each visible column as a header cell in an even table column and its single
        ' value in the next odd column, all on row 0. Columns whose OrderNo has the same integer
        ' part share one table; for example, OrderNo 1.1, 1.2 and 2.1 give one table with two
        ' pairs and a second table with one pair.
        Dim iCol, iColCount, iColRowCount As Integer
        Dim bSetFonts As Boolean
        Dim sBlankLine As String
        Dim iColNo As Integer
        Dim aySortedColumns() As Single
        Dim Col As cColumn
        Dim dicColumns As Dictionary(Of Single, Integer)
        Dim oTable As C1.C1Preview.RenderTable
        Dim tcColumn As TableCol
        Dim mcRowCol As TableRow
        Dim tcColumnLastCol As TableCol
        Dim iColumnNo, iRowNo As Integer
        Dim iLastOrderNo As Integer
        Dim bFormatNo As Boolean
        Dim dNumber As Double
        Dim oFont As System.Drawing.Font

        Dim sCurrencySymbol As String = ""

        Try

            sCurrencySymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

            Cursor.Current = Cursors.WaitCursor

            sBlankLine = mGlobal.GetLangString(366) & " " & oSection.Name

            RaiseEvent ShowStatus(sBlankLine)

            'Setting the header texts

            'put column ids in sorted array
            ReDim aySortedColumns(oSection.Columns.Count - 1)

            iColNo = 0

            ' Create a dictionary so columns can be referenced by orderno.
            ' Discovered that part of this functionality requires the columns to
            ' be accessed by column id.
            ' I'm uncomfortable with updating the column clear, so this seemed
            ' the best way to handle the issue.

            dicColumns = New Dictionary(Of Single, Integer)

            ' The columns are keyed and sorted in the same way as in DisplaySectionValueOnNextRow,
            ' and a duplicate key or an empty column list ends in the Catch with False.
            If oSection.Columns(0).OrderNo <> 0 Then

                For iCol = 0 To oSection.Columns.Count - 1

                    dicColumns.Add(oSection.Columns(iCol).OrderNo, iColNo)
                    aySortedColumns(iColNo) = oSection.Columns(iCol).OrderNo
                    iColNo = iColNo + 1
                Next
            Else
                For iCol = 0 To oSection.Columns.Count - 1

                    dicColumns.Add(oSection.Columns(iCol).ColId, iColNo)
                    aySortedColumns(iColNo) = oSection.Columns(iCol).ColId
                    iColNo = iColNo + 1
                Next

            End If

            Array.Sort(aySortedColumns)

            iColumnNo = 0
            ' -1 differs from Fix of any non-negative OrderNo, so the first visible column opens
            ' the first table.
            iLastOrderNo = -1

            ' RenderComplete is set True at the end even when a font failure ends the loop; only
            ' an exception leaves it False.
            oSection.RenderComplete = False

            'Populating the data

            For iColCount = 0 To iColNo - 1

                'Column not visible, so skip and go on to next assignment
                Col = oSection.Columns(dicColumns(aySortedColumns(iColCount)))

                ' Hidden columns skip this whole block but still advance iColumnNo and iRowNo by
                ' two at the end of the loop, which leaves an empty label and value pair.
                If Col.Visible Then

                    ' A change in the integer part of OrderNo finishes and renders the previous
                    ' table before a new one is created for this group.
                    If iLastOrderNo <> Fix(Col.OrderNo) Then

                        If Not oTable Is Nothing Then

                            ' iColumnNo is the next free even column, so the filler sits right of
                            ' the last pair; two pairs fill columns 0 to 3, which makes the filler
                            ' column 4.
                            tcColumn = oTable.Cols(iColumnNo)

                            oTable.Rows(0).Item(iColumnNo).Text = Space(4)
                            oTable.Rows(0).Item(iColumnNo).Style.TextColor = Color.Transparent

                            tcColumn.Style.TextColor = Color.Transparent

                            'Set borders for elements
                            If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Then
                                ' This list leaves out TableHeaderFooter, unlike the list in
                                ' DisplaySectionValueOnNextRow, so that style draws a black left
                                ' line here.
                                tcColumn.Style.GridLines.Left = New LineDef(Color.Transparent)
                            Else
                                tcColumn.Style.GridLines.Left = New LineDef(Color.Black)
                            End If

                            tcColumn.Style.GridLines.Bottom = New LineDef(Color.Transparent)
                            tcColumn.Style.GridLines.Right = New LineDef(Color.Transparent)
                            tcColumn.Style.GridLines.Top = New LineDef(Color.Transparent)
                            tcColumn.Style.GridLines.Horz = New LineDef(Color.Transparent)
                            tcColumn.Style.GridLines.Vert = New LineDef(Color.Transparent)
                            tcColumn.Visible = True

                            ' A failure in AlignTable or SetBorderStyle ends the loop. The section
                            ' type and a row count of 0 are passed because these tables have only
                            ' row 0.
                            bSetFonts = AlignTable(oTable, oSection.Align)

                            If bSetFonts Then
                                bSetFonts = SetBorderStyle(oTable, oSection.BorderStyle, oSection.Type, 0)
                            End If

                            If Not bSetFonts Then
                                Exit For
                            End If

                            'Setting the linespacing

                            bSetFonts = SetLineSpacing(oTable, oSection.LineSpacing, oSection.CustomSpacing)
                            ' An intermediate group goes straight to the body with RenderBlock
                            ' rather than through DisplaySectionOnPosition, so only the last group
                            ' follows PositionOnReport.
                            If bSetFonts Then

                                moDocument.RenderBlock(oTable)
                            End If

                        End If

                        oTable = New C1.C1Preview.RenderTable(moDocument)

                        oTable.Style.WordWrap = oSection.WrapText
                        oTable.Style.TextAlignVert = AlignVertEnum.Top

                        ' iColRowCount is never assigned, so this indexes row 0, the only row
                        ' these tables use.
                        mcRowCol = oTable.Rows(iColRowCount)
                        iLastOrderNo = Fix(Col.OrderNo)
                        iColumnNo = 0
                        iRowNo = 1

                    End If

                    With oTable

                        tcColumn = .Cols(iColumnNo)
                        ' iRowNo is the value column, always iColumnNo plus one; each new table
                        ' starts them at 0 and 1.
                        tcColumnLastCol = .Cols(iRowNo)

                        oTable.Cols(iColumnNo).SizingMode = TableSizingModeEnum.Fixed
                        oTable.Cols(iRowNo).SizingMode = TableSizingModeEnum.Fixed

                        oTable.Cols(iColumnNo).Width = CType(Col.Width, Double)
                        ' The label column takes its width from Width and the value column from
                        ' DetailWidth.
                        oTable.Cols(iRowNo).Width = CType(Col.DetailWidth, Double)

                        bSetFonts = Col.HeaderFont.GetFont(oFont)

                        .RowGroups(0, 1).Header = TableHeaderEnum.All

                        If bSetFonts Then

                            oTable.Rows(0).Item(iColumnNo).Style.Font = oFont
                            oTable.Rows(0).Item(iColumnNo).Style.TextColor = Col.HeaderFontColor
                            ' An italic header gets two trailing spaces appended to its text.
                            If Col.HeaderFont.Italic = True Then
                                .Rows(0).Item(iColumnNo).Text = (Col.HeaderText & "  ")
                            Else
                                .Rows(0).Item(iColumnNo).Text = (Col.HeaderText)
                            End If

                            Select Case Col.HeaderAlignment
                                Case Alignments.CenterAlign
                                    .Rows(0).Item(iColumnNo).Style.TextAlignHorz = AlignHorzEnum.Center

                                Case Alignments.LeftAlign
                                    .Rows(0).Item(iColumnNo).Style.TextAlignHorz = AlignHorzEnum.Left
                                Case Alignments.RightAlign
                                    .Rows(0).Item(iColumnNo).Style.TextAlignHorz = AlignHorzEnum.Right
                            End Select

                            bSetFonts = Col.DetailFont.GetFont(oFont)

                            If bSetFonts Then

                                ' The detail style goes on the single value cell rather than the
                                ' column, because each table has only row 0.
                                .Rows(0).Item(iRowNo).Style.Font = oFont
                                .Rows(0).Item(iRowNo).Style.TextColor = Col.DetailFontColor

                                Select Case Col.DetailAlignment
                                    Case Alignments.CenterAlign
                                        .Rows(0).Item(iRowNo).Style.TextAlignHorz = AlignHorzEnum.Center

                                    Case Alignments.LeftAlign
                                        .Rows(0).Item(iRowNo).Style.TextAlignHorz = AlignHorzEnum.Left

                                    Case Alignments.RightAlign
                                        .Rows(0).Item(iRowNo).Style.TextAlignHorz = AlignHorzEnum.Right
                                End Select


                                If Col.ColumnFormat = "String" Then
                                    ' String and Date values are read through the section's
                                    ' default indexer by ColId, and numbers through CellValue;
                                    ' currency text is handled in the same way as in
                                    ' DisplaySectionValueOnNextRow.
                                    .Rows(0).Item(iRowNo).Text = CType(oSection(Col.ColId), String)

                                ElseIf Col.ColumnFormat = "Date" Then
                                    .Rows(0).Item(iRowNo).Text = CType(oSection(Col.ColId), String)

                                Else
                                    bFormatNo = False
                                    If ("" & oSection.CellValue(Col.ColId)).ToString.Contains(sCurrencySymbol) Then
                                        bFormatNo = True
                                    Else
                                        bFormatNo = False
                                    End If

                                    dNumber = 0.0

                                    If IsNumeric("" & oSection.CellValue(Col.ColId)) Then
                                        dNumber = moGlobalGen.CDbl1("" & oSection.CellValue(Col.ColId))

                                        If bFormatNo Then

                                            .Rows(0).Item(iRowNo).Text = sCurrencySymbol & Format(dNumber, Col.ColumnFormat)

                                        Else

                                            .Rows(0).Item(iRowNo).Text = Format(dNumber, Col.ColumnFormat)

                                        End If


                                    Else
                                        ' Concatenating with "" turns a Nothing value into empty
                                        ' text.
                                        .Rows(0).Item(iRowNo).Text = "" & oSection.CellValue(Col.ColId)
                                    End If

                                End If

                            Else
                                msErrorMsg = Col.DetailFont.ErrorMessage
                                ' Clearing oTable skips the filler, the formatting and the
                                ' placement after the loop, so the current group is not rendered
                                ' and False is returned; groups rendered before it stay in the
                                ' document.
                                oTable = Nothing
                                Exit For

                            End If

                        Else
                            msErrorMsg = Col.HeaderFont.ErrorMessage
                            oTable = Nothing
                            Exit For

                        End If

                    End With

                End If

                ' Both indexes move by two for every sorted column, whether visible or not.
                iColumnNo = iColumnNo + 2
                iRowNo = iRowNo + 2

            Next

            If Not oTable Is Nothing Then
                'Hide the last column
                tcColumn = oTable.Cols(iColumnNo)
                ' The final group gets the same filler column that is added at each group change.
                oTable.Rows(0).Item(iColumnNo).Text = Space(4)
                tcColumn.Style.TextColor = Color.Transparent

                'Set borders for elements
                If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Then
                    tcColumn.Style.GridLines.Left = New LineDef(Color.Transparent)
                Else
                    tcColumn.Style.GridLines.Left = New LineDef(Color.Black)
                End If

                tcColumn.Style.GridLines.Bottom = New LineDef(Color.Transparent)
                tcColumn.Style.GridLines.Right = New LineDef(Color.Transparent)
                tcColumn.Style.GridLines.Top = New LineDef(Color.Transparent)
                tcColumn.Style.GridLines.Horz = New LineDef(Color.Transparent)
                tcColumn.Style.GridLines.Vert = New LineDef(Color.Transparent)
                tcColumn.Visible = True
            End If

            If Not oTable Is Nothing Then

                bSetFonts = AlignTable(oTable, oSection.Align)

                If bSetFonts Then
                    bSetFonts = SetBorderStyle(oTable, oSection.BorderStyle, oSection.Type, 0)
                End If

                If bSetFonts Then
                    bSetFonts = SetLineSpacing(oTable, oSection.LineSpacing, oSection.CustomSpacing)
                    If bSetFonts Then

                        ' Only this final table is placed according to PositionOnReport.
                        DisplaySectionOnPosition(oSection, oTable)

                    End If

                End If

            End If

            If oSection.SkipLineAfter Then
                ' The blank line here renders a single space, where DisplaySectionValueOnNextRow
                ' renders empty text.
                moDocument.RenderBlockText(" ")
            End If
            oSection.RenderComplete = True

        Catch Exe As Exception

            bSetFonts = False
            msErrorMsg = mGlobal.GetLangString(367)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If

            moException.HandleException(Exe)


        Finally

            sBlankLine = ""

            RaiseEvent ShowStatus(sBlankLine)

            Cursor.Current = Cursors.Default

            ' If no column is visible, oTable stays Nothing and bSetFonts keeps its default False,
            ' so such a section renders nothing and returns False.
            DisplaySectionValueOnSameRow = bSetFonts
        End Try

    End Function

    ''' <summary>
    ''' Prints the reports
    ''' </summary>
    Public Function PrintReport() As Boolean

        ' Prints moDocument with a new PrinterSettings, which refers to the default printer. Any
        ' exception is swallowed and reported only as a False result.
        Dim bFunctionSuccessful As Boolean

        bFunctionSuccessful = False

        Try

            moDocument.Print(New PrinterSettings())

            bFunctionSuccessful = True

        Catch ex As Exception
            bFunctionSuccessful = False

        Finally

            PrintReport = bFunctionSuccessful

        End Try


    End Function


End Class
