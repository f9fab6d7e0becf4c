' Builds parts of a C1 print document report and exports the finished document (moDocument) to
' files. Table helpers set borders and alignment, a page-added handler renumbers pages and repeats
' section headers, and SetPageFooter builds the page footer. Each export first calls
' CheckFileExport, which can refuse an existing file or delete it, before a C1 exporter writes to
' msExportPath\msReportName plus an extension. Every method shows the wait cursor and restores the
' default cursor when done. On failure the methods set msErrorMsg from language strings, pass the
' exception to moException and return False, and the status text sent through ShowStatus is
' cleared in Finally.
Imports C1.C1Preview
Imports PriroZo.mAppGlobals
Imports PriroZo.mCommonGlobals
Imports ZenroMex.mGlobal

Partial Public Class cReport

#Region "Private Members"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Applies one of the EnumTableBorderStyle line sets to oTable after clearing the table style's
    ''' borders, and returns True on success. lSectionRows is read only by TableHeaderFooter, as the
    ''' row index of the bottom row.
    ''' </summary>
    Private Function SetBorderStyle(ByRef oTable As RenderTable, ByVal uBorderStyle As EnumTableBorderStyle, _
                                                                        Optional ByVal iSectionType As EnumSectionType = EnumSectionType.NotSet, _
                                                                        Optional ByVal lSectionRows As Long = 0) As Boolean
        ' One black LineDef is shared by every border assigned below.
        Dim uLineDef As New LineDef(Color.Black)
        Dim sMsg As String
        Dim iCol As Integer
        Dim iFirstPosition As Integer
        Dim iLastPosition As Integer

        Try
            Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(386)
            RaiseEvent ShowStatus(sMsg)

            iCol = oTable.Cols.Count
            ' The requested row group starts at row 0, so its Position is the row that the header
            ' cases below outline.
            iFirstPosition = oTable.RowGroups(0, iCol).Position
            iLastPosition = oTable.RowGroups(0, iCol).LastPosition

            With oTable
                ' Borders are cleared first so that the chosen case starts from the table style's
                ' own borders set to transparent; row styles set by earlier calls are not cleared
                ' here.
                ClearStyleBorders(.Style)

                Select Case uBorderStyle
                    ' None leaves the table with only the cleared borders.
                    Case EnumTableBorderStyle.None
                    Case EnumTableBorderStyle.Top
                        .Rows(iFirstPosition).Style.GridLines.Top = uLineDef
                    Case EnumTableBorderStyle.TopBottom
                        .Rows(iFirstPosition).Style.GridLines.Bottom = uLineDef
                        .Rows(iFirstPosition).Style.GridLines.Top = uLineDef
                        .Style.GridLines.Bottom = uLineDef
                    Case EnumTableBorderStyle.Box
                        .Style.GridLines.Bottom = uLineDef
                        .Rows(iFirstPosition).Style.GridLines.Bottom = uLineDef
                        .Rows(iFirstPosition).Style.GridLines.Top = uLineDef
                        .Style.GridLines.Right = uLineDef
                        .Style.GridLines.Left = uLineDef
                        .RepeatGridLinesVert = True
                    Case EnumTableBorderStyle.Columns
                        .Style.GridLines.Right = uLineDef
                        .Style.GridLines.Left = uLineDef
                        .Style.GridLines.Vert = uLineDef
                    Case EnumTableBorderStyle.All
                        .Style.GridLines.All = uLineDef
                        .Style.GridLines.Vert = uLineDef
                    Case EnumTableBorderStyle.BoxRows
                        .Style.GridLines.Right = uLineDef
                        .Style.GridLines.Left = uLineDef
                        .Style.GridLines.Bottom = uLineDef
                        .Style.GridLines.Top = uLineDef
                        .Style.GridLines.Horz = uLineDef
                    Case EnumTableBorderStyle.BoxColumns
                        .RepeatGridLinesHorz = True
                        .Rows(iFirstPosition).Style.GridLines.Top = uLineDef
                        .Style.GridLines.Right = uLineDef
                        .Style.GridLines.Left = uLineDef
                        .Style.GridLines.Bottom = uLineDef
                        .Style.GridLines.Vert = uLineDef
                    Case EnumTableBorderStyle.BelowHeader
                        ' In ValueOnSameRow sections the line goes above the first row; in every
                        ' other section type it goes below it.
                        If iSectionType = EnumSectionType.ValueOnSameRow Then
                            .Rows(iFirstPosition).Style.GridLines.Top = uLineDef
                        Else
                            .Rows(iFirstPosition).Style.GridLines.Bottom = uLineDef
                        End If
                    Case EnumTableBorderStyle.TableHeaderFooter
                        'Top Row:
                        .Rows(iFirstPosition).Style.GridLines.Bottom = uLineDef
                        .Rows(iFirstPosition).Style.GridLines.Top = uLineDef

                        'Bottom Row:
                        .Rows(CInt(lSectionRows)).Style.GridLines.Bottom = uLineDef
                        .Rows(CInt(lSectionRows)).Style.GridLines.Top = uLineDef
                End Select

            End With

            Return True

        Catch oEx As Exception
            ' Shared error pattern: a language string is put in msErrorMsg, a second line is
            ' appended when logging is on, the exception goes to moException, and False is
            ' returned.
            msErrorMsg = GetLangString(387)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            ' Runs on success and on failure, so the status text is always cleared and the cursor
            ' restored.
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Sets the horizontal text alignment for the whole table style. Alignments values other than
    ''' the three handled leave the style unchanged and still return True.
    ''' </summary>
    Private Function AlignTable(ByRef oTable As RenderTable, ByVal uAlign As Alignments) As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            Select Case uAlign
                Case Alignments.CenterAlign
                    oTable.Style.TextAlignHorz = AlignHorzEnum.Center
                Case Alignments.LeftAlign
                    oTable.Style.TextAlignHorz = AlignHorzEnum.Left
                Case Alignments.RightAlign
                    oTable.Style.TextAlignHorz = AlignHorzEnum.Right
            End Select


            Return True

        Catch oEx As Exception
            msErrorMsg = GetLangString(388)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try


    End Function

    ''' <summary>
    ''' Runs for each page added to moDocument. When mbResetPageNoOnEveryBreak is set, the page
    ''' number is replaced by the counter miPageIndex rather than the document's own numbering.
    ''' </summary>
    Private Sub moDocument_NewPageStarted(ByVal sender As C1.C1Preview.C1PrintDocument, ByVal e As C1.C1Preview.PageEventArgs) Handles moDocument.PageAdded

        Dim iHeader As Integer

        Cursor.Current = Cursors.WaitCursor
        If mbResetPageNoOnEveryBreak Then
            miPageIndex += 1
            moDocument.CurrentPage.PageNo = miPageIndex
        End If

        ' Flag read elsewhere in the class to know that a fresh page has begun.
        mbPageJustStarted = True
        ' On any page after the first (Index 0), the headers of a section still being rendered are
        ' rendered again, so continuation pages repeat that section's headers.
        If moDocument.CurrentPage.Index <> 0 AndAlso TypeOf moCurrentRender Is cSection Then
            With CType(moCurrentRender, cSection)
                If Not .RenderComplete Then
                    For iHeader = 0 To .HeaderObjects.Count - 1
                        RenderObject(.HeaderObjects.Item(iHeader))
                    Next
                End If
            End With
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Renders the specific object
    ''' </summary>
    ''' <param name="oObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RenderObject(ByVal oObject As Object) As Boolean

        ' Dispatches on runtime type. An object that is not a cSection, cGraphics or cTextElement
        ' renders nothing and leaves the return value at its default of False.
        Cursor.Current = Cursors.WaitCursor
        If TypeOf (oObject) Is cSection Then
            RenderObject = DisplaySection(CType(oObject, cSection))
        ElseIf TypeOf (oObject) Is cGraphics Then
            RenderObject = DisplayGraphics(CType(oObject, cGraphics))
        ElseIf TypeOf (oObject) Is cTextElement Then
            RenderObject = DisplayText(CType(oObject, cTextElement))
        End If
        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Clears all borders for a C1reportStyle
    ''' </summary>
    ''' <param name="oStyle"></param>
    ''' <remarks></remarks>
    Private Sub ClearStyleBorders(ByRef oStyle As Style)

        Cursor.Current = Cursors.WaitCursor
        With oStyle
            ' All four sides get a transparent line instead of no line definition. oStyle is
            ' ByRef, so the caller's style object is changed.
            .Borders.All = New LineDef(Color.Transparent)
        End With
        Cursor.Current = Cursors.Default
    End Sub


#Region "Exports"

    ''' <summary>
    ''' Writes moDocument as a PDF without showing exporter options. It returns False without
    ''' exporting when CheckFileExport refuses the target file.
    ''' </summary>
    Private Function ExportToPDF() As Boolean
        Dim oPDFExport As C1.C1Preview.Export.PdfExporter
        Dim sMsg As String
        Dim sFile As String
        Dim bReturn As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(389)
            RaiseEvent ShowStatus(sMsg)
            ' For example, "C:\Out" and "Sales" give "C:\Out\Sales.PDF".
            sFile = msExportPath & "\"
            sFile = sFile & msReportName
            sFile = sFile & ".PDF"
            bReturn = CheckFileExport(sFile)

            If bReturn Then
                oPDFExport = New C1.C1Preview.Export.PdfExporter
                oPDFExport.ShowOptions = False
                oPDFExport.Document = moDocument
                oPDFExport.Export(sFile)
            End If

            Return bReturn

        Catch oEx As Exception
            msErrorMsg = GetLangString(390)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Uses the RTF exporter, so the file gets a .DOC extension but RTF content, split into pages.
    ''' </summary>
    Private Function ExportToWord() As Boolean
        Dim oRTFExporter As C1.C1Preview.Export.RtfExporter
        Dim sMsg As String
        Dim sFile As String
        Dim bReturn As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(391)
            RaiseEvent ShowStatus(sMsg)
            sFile = msExportPath & "\"
            sFile = sFile & msReportName
            sFile = sFile & ".DOC"
            bReturn = CheckFileExport(sFile)

            If bReturn Then
                oRTFExporter = New C1.C1Preview.Export.RtfExporter
                oRTFExporter.ShowOptions = False
                ' Paginated keeps the document's page breaks in the output.
                oRTFExporter.Paginated = True
                oRTFExporter.Document = moDocument
                oRTFExporter.Export(sFile)
            End If

            Return bReturn

        Catch oEx As Exception
            msErrorMsg = GetLangString(392)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' HTML export at scale 1.0 with fixed positioning and separate pages. PreserveExactHeight is
    ''' off.
    ''' </summary>
    Private Function ExportToHTML() As Boolean
        Dim oHTMLExport As C1.C1Preview.Export.HtmlExporter
        Dim sMsg As String
        Dim sFile As String
        Dim bReturn As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(393)
            RaiseEvent ShowStatus(sMsg)
            sFile = msExportPath & "\"
            sFile = sFile & msReportName
            sFile = sFile & ".HTML"
            bReturn = CheckFileExport(sFile)

            If bReturn Then
                oHTMLExport = New C1.C1Preview.Export.HtmlExporter
                oHTMLExport.Scaling = 1.0F
                oHTMLExport.FixedPositioning = True
                oHTMLExport.PreserveExactHeight = False
                oHTMLExport.Paginated = True
                oHTMLExport.Document = moDocument
                oHTMLExport.ShowOptions = False
                oHTMLExport.Export(sFile)
            End If

            Return bReturn

        Catch oEx As Exception
            msErrorMsg = GetLangString(394)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Excel export with Paginated set, under the same overwrite check as the other formats.
    ''' </summary>
    Private Function ExportToExcel() As Boolean
        Dim oXLSExport As C1.C1Preview.Export.XlsExporter
        Dim sMsg As String
        Dim sFile As String
        Dim bReturn As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(395)
            RaiseEvent ShowStatus(sMsg)
            sFile = msExportPath & "\"
            sFile = sFile & msReportName
            sFile = sFile & ".XLS"
            bReturn = CheckFileExport(sFile)

            If bReturn Then
                oXLSExport = New C1.C1Preview.Export.XlsExporter
                oXLSExport.Paginated = True
                oXLSExport.ShowOptions = False
                oXLSExport.Document = moDocument
                oXLSExport.Export(sFile)
            End If

            Return bReturn

        Catch oEx As Exception
            msErrorMsg = GetLangString(396)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns True when sFile does not exist, or when it existed and was deleted after the user
    ''' agreed to overwrite it. Returns False if the user declines, the file is read-only, or any
    ''' step throws.
    ''' </summary>
    Private Function CheckFileExport(ByVal sFile As String) As Boolean

        Dim iAtts As IO.FileAttributes

        Try
            Cursor.Current = Cursors.WaitCursor

            ' Set first so that every early Exit Function below, such as a missing file, returns
            ' True.
            CheckFileExport = True

            ' Dir returns an empty string when no file matches the path.
            If Dir(sFile) = "" Then
                Exit Function
            End If

            If Not MsgBox(sFile & " " & GetLangString(397), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                CheckFileExport = False
                Exit Function
            End If

            iAtts = IO.File.GetAttributes(sFile)
            ' Bit test on the attribute flags; a read-only file is not deleted and an error
            ' message is left in msErrorMsg without going to moException.
            If (iAtts And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                msErrorMsg = GetLangString(398) & " '" & sFile & "'"
                CheckFileExport = False
                Exit Function
            End If

            ' The old file is removed so the exporter writes a new one.
            IO.File.Delete(sFile)

            Exit Function

        Catch oEx As Exception
            msErrorMsg = GetLangString(399)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try


    End Function

    ''' <summary>
    ''' Builds a one-column table with up to three rows (custom comments, footer text, page number)
    ''' and installs it as the page footer only if a row was added. It then renders the extra footer
    ''' objects and returns False at the first one that fails.
    ''' </summary>
    Private Function SetPageFooter() As Boolean
        Dim iPageObject As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim bFooterComplete As Boolean
        Dim oFont As System.Drawing.Font
        Dim oRTNoPage As RenderText
        Dim oRTText As RenderText
        Dim oPageFooterTable As RenderTable
        Dim sMsg As String
        Dim oTableVector As TableCol
        Dim oRow As TableRow
        Dim bReturn As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(400)
            RaiseEvent ShowStatus(sMsg)
            bFooterComplete = True

            'ADD Table Footer; this is only done for the footers:
            oPageFooterTable = New RenderTable(moDocument)
            ' iCol is never assigned and stays 0, so the footer uses column 0, auto-sized and set
            ' to the client area width.
            oTableVector = oPageFooterTable.Cols(iCol)
            oTableVector.SizingMode = TableSizingModeEnum.Auto
            oPageFooterTable.Cols(iCol).Width = mnClientAreaWidth

            ' The footer font filled in here is used for every row. The success flag is
            ' overwritten by the branches below.
            bReturn = moPageFooter.Font.GetFont(oFont)
            If Not msCustComments = "" Then
                oRTText = New RenderText(moDocument)
                oRTText.Text = msCustComments
                bReturn = True
                If bReturn Then
                    ' iRow starts at 0 and is incremented before each row, so rows are 1, 2 and 3
                    ' when all three parts are present and row 0 stays empty.
                    iRow += 1

                    oRow = oPageFooterTable.Rows(iRow)
                    oPageFooterTable.Rows(iRow).Item(iCol).Text = oRTText.Text
                    oPageFooterTable.Rows(iRow).Item(iCol).Style.Font = oFont
                    oPageFooterTable.Rows(iRow).Item(iCol).Style.TextColor = moPageFooter.Color
                    oPageFooterTable.Rows(iRow).Item(iCol).Style.TextAlignHorz = AlignHorzEnum.Left
                    bFooterComplete = False
                End If
            Else
                bReturn = True
            End If

            If bReturn Then
                If Not moPageFooter.Text = "" Then

                    ' If GetRenderText fails, bReturn stays False, so the text row and the
                    ' page-number row are both skipped.
                    bReturn = GetRenderText(oRTText, moPageFooter)
                    If bReturn Then
                        iRow += 1

                        oRow = oPageFooterTable.Rows(iRow)
                        oPageFooterTable.Rows(iRow).Item(iCol).Text = oRTText.Text
                        oPageFooterTable.Rows(iRow).Item(iCol).Style.Font = oFont
                        oPageFooterTable.Rows(iRow).Item(iCol).Style.TextColor = moPageFooter.Color

                        Select Case moPageFooter.Align
                            Case Alignments.CenterAlign
                                oPageFooterTable.Rows(iRow).Item(iCol).Style.TextAlignHorz = AlignHorzEnum.Center
                            Case Alignments.LeftAlign
                                oPageFooterTable.Rows(iRow).Item(iCol).Style.TextAlignHorz = AlignHorzEnum.Left
                            Case Alignments.RightAlign
                                oPageFooterTable.Rows(iRow).Item(iCol).Style.TextAlignHorz = AlignHorzEnum.Right
                        End Select
                        bFooterComplete = False
                    End If
                Else
                    bReturn = True
                End If
            End If

            'Page NUMBER HERE:
            If muPageNoLocation = EnumPageNoLocation.Footer Then
                If bReturn Then
                    oRTNoPage = New RenderText(moDocument)
                    ' [PageNo] is a C1 text tag that is replaced by the current page number when
                    ' each page is rendered.
                    oRTNoPage.Text = GetLangString(401) & " : [PageNo]"

                    oRTNoPage.Style.Font = oFont
                    oRTNoPage.Style.FontBold = True

                    iRow += 1

                    oRow = oPageFooterTable.Rows(iRow)
                    oRTNoPage.Style.TextColor = moPageFooter.Color
                    oRTNoPage.Style.TextAlignHorz = AlignHorzEnum.Right
                    ' Column 0 is the same cell column that iCol addresses above.
                    oPageFooterTable.Cells(iRow, 0).Text = oRTNoPage.Text
                    oPageFooterTable.Cells(iRow, 0).Style.TextAlignHorz = AlignHorzEnum.Right
                    oPageFooterTable.Cells(iRow, 0).Style.Font = oFont
                    oPageFooterTable.Cells(iRow, 0).Style.TextColor = moPageFooter.Color
                    bFooterComplete = False
                End If
            End If

            ' bFooterComplete stays True only when no row was added; the document's page footer is
            ' then left as it was.
            If Not (bFooterComplete) Then
                oPageFooterTable.RowSizingMode = TableSizingModeEnum.Auto
                oPageFooterTable.ColumnSizingMode = TableSizingModeEnum.Auto

                ClearStyleBorders(oPageFooterTable.Style)
                moDocument.PageLayout.PageFooter = oPageFooterTable
                ' The footer's height is taken from the table so the footer area fits its rows.
                moDocument.PageLayout.PageFooter.Height = oPageFooterTable.Height
            End If

            ' Exit Function on a failed object returns the function's unassigned value, False.
            ' With no extra objects, bReturn from the rows above is returned.
            For iPageObject = 0 To moPageFooterRenderObjects.Count - 1
                bReturn = RenderObject(moPageFooterRenderObjects.Item(iPageObject))
                If Not bReturn Then Exit Function
            Next

            Return bReturn

        Catch oEx As Exception
            msErrorMsg = GetLangString(402)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(oEx)
            Return False
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try

    End Function

#End Region

End Class
