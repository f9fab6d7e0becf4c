' Builds the table styling, repeated page headers, page footer and file exports for the
' C1PrintDocument report held in moDocument. SetBorderStyle and AlignTable style a RenderTable,
' and ClearStyleBorders wipes its borders first. RenderObject dispatches report items to their
' display routines; the PageAdded handler and SetPageFooter both use it. Each export builds a path
' from msExportPath and msReportName, lets CheckFileExport approve or clear any existing file,
' then hands moDocument to a C1 exporter. Most routines show a wait cursor and raise ShowStatus,
' and on an exception they return False and set msErrorMsg.
#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports Statements "

Imports PriroZo.mCommonGlobals
Imports ZenroMex.mEnumerations
Imports C1.C1Preview
Imports System.IO
Imports System.Drawing.Printing

#End Region

Partial Public Class cReport

#Region " Class Data Declarations "

    ''' <summary>
    ''' Objects drawn in collection order at the end of SetPageFooter through RenderObject; an empty
    ''' collection adds nothing, and the first item that fails stops the loop and makes
    ''' SetPageFooter return False.
    ''' </summary>
    Private moPageFooterRenderObjects As System.Collections.ObjectModel.Collection(Of Object)
    ''' <summary>
    ''' Folder for exports; each export appends a backslash, msReportName and a fixed extension,
    ''' e.g. "Out" with report "Sales" gives "Out\Sales.PDF".
    ''' </summary>
    Private msExportPath As String
    ''' <summary>
    ''' The item being rendered when a page is added; the PageAdded handler repeats its header
    ''' objects only when it is a cSection whose RenderComplete is False.
    ''' </summary>
    Private moCurrentRender As Object
    ''' <summary>
    ''' Width given to the single fixed-size column of the footer table built in SetPageFooter.
    ''' </summary>
    Private mnClientAreaWidth As Single
    ''' <summary>
    ''' Raised with a localized message when a long step starts, and with an empty string from
    ''' Finally blocks to clear it.
    ''' </summary>
    Public Event ShowStatus As ShowStatusEventHandler
    ''' <summary>
    ''' Set to True by the PageAdded handler each time a page is created.
    ''' </summary>
    Private mbPageJustStarted As Boolean

#End Region

#Region " Class Property Declarations "

    'Report Components
    Private WithEvents moPageFooter As cTextElement
    ''' <summary>
    ''' Declared WithEvents so moDocument_NewPageStarted receives its PageAdded event; the exporters
    ''' and the footer all work on this same document.
    ''' </summary>
    Private WithEvents moDocument As C1PrintDocument

#End Region

#Region " Class Methods "

#Region " Report Formatting "

    ''' <summary>
    ''' Draws lines on oTable by first making its borders transparent and then assigning black
    ''' gridlines according to uBorderStyle. Row-level lines go on the row at lRowIndex, the start
    ''' of the table's first row group, and table-level lines cover outer edges and inner
    ''' separators. iSectionType matters only for BelowHeader, and lSectionRows only for
    ''' TableHeaderFooter, where it names the second row to frame. Returns True on success; any
    ''' exception returns False with msErrorMsg set.
    ''' </summary>
    Private Function SetBorderStyle(ByRef oTable As RenderTable, _
                             ByVal uBorderStyle As EnumTableBorderStyle, _
                             Optional ByVal iSectionType As EnumSectionType = EnumSectionType.NotSet, _
                             Optional ByVal lSectionRows As Long = 0) As Boolean

        Try
            ' A single solid black line definition is shared by every gridline set below.
            Dim oLineDef As New LineDef(Color.Black)
            Dim oRTRow As TableRow
            Dim lRowIndex As Integer
            Dim lLastRowIndex As Integer
            Dim lColEnd As Integer

            Cursor.Current = Cursors.WaitCursor

            'Set the status
            RaiseEvent ShowStatus(GetLangString(386))

            'Set the style borders
            lColEnd = oTable.Cols.Count
            ' The row group starting at row 0 is requested with the column count as its span; its
            ' Position is the row that receives the row-level lines, so a group at row 0 puts the
            ' Top style's line above row 0.
            lRowIndex = oTable.RowGroups(0, lColEnd).Position

            '30th June 2004 - Now there can be multiple values,
            'we need to remember to use them
            lLastRowIndex = oTable.RowGroups(0, lColEnd).LastPosition

            'END 30th June 2004

            With oTable

                ' Borders are made transparent first, so only the gridlines chosen below show.
                ' None relies on this and sets nothing else.
                ClearStyleBorders(oTable.Style)

                ' None, and any value not listed, add no lines and leave only the transparent
                ' borders.
                Select Case uBorderStyle

                    Case EnumTableBorderStyle.None 'ok

                    ' A single line above the first group row.
                    Case EnumTableBorderStyle.Top 'ok

                        oRTRow = .Rows(lRowIndex)
                        oRTRow.Style.GridLines.Top = oLineDef

                    ' Frames the first group row above and below, and adds a bottom line for the
                    ' whole table.
                    Case EnumTableBorderStyle.TopBottom 'ok

                        oRTRow = .Rows(lRowIndex)
                        oRTRow.Style.GridLines.Bottom = oLineDef
                        oRTRow.Style.GridLines.Top = oLineDef
                        .Style.GridLines.Bottom = oLineDef

                    ' Outer left, right and bottom lines plus lines above and below the first
                    ' group row, with RepeatGridLinesVert also switched on.
                    Case EnumTableBorderStyle.Box 'ok

                        oRTRow = .Rows(lRowIndex)
                        .Style.GridLines.Bottom = oLineDef
                        oRTRow.Style.GridLines.Bottom = oLineDef
                        oRTRow.Style.GridLines.Top = oLineDef
                        .Style.GridLines.Right = oLineDef
                        .Style.GridLines.Left = oLineDef
                        .RepeatGridLinesVert = True

                    ' Outer sides plus lines between columns, with no horizontal lines.
                    Case EnumTableBorderStyle.Columns 'ok

                        .Style.GridLines.Right = oLineDef
                        .Style.GridLines.Left = oLineDef
                        .Style.GridLines.Vert = oLineDef

                    ' All and Vert together draw the outer frame and the inner separators.
                    Case EnumTableBorderStyle.All 'ok

                        .Style.GridLines.All = oLineDef
                        .Style.GridLines.Vert = oLineDef

                    ' Outer frame plus lines between rows, with no column separators.
                    Case EnumTableBorderStyle.BoxRows 'ok

                        .Style.GridLines.Right = oLineDef
                        .Style.GridLines.Left = oLineDef
                        .Style.GridLines.Bottom = oLineDef
                        .Style.GridLines.Top = oLineDef
                        .Style.GridLines.Horz = oLineDef

                    ' Outer frame, a top line on the first group row and lines between columns,
                    ' with RepeatGridLinesHorz switched on.
                    Case EnumTableBorderStyle.BoxColumns 'ok

                        .RepeatGridLinesHorz = True
                        oRTRow = .Rows(lRowIndex)
                        oRTRow.Style.GridLines.Top = oLineDef

                        .Style.GridLines.Right = oLineDef
                        .Style.GridLines.Left = oLineDef
                        .Style.GridLines.Bottom = oLineDef
                        .Style.GridLines.Vert = oLineDef

                    ' For a ValueOnSameRow section the line goes above the first group row; for
                    ' any other section type it goes below it.
                    Case EnumTableBorderStyle.BelowHeader 'ok

                        oRTRow = .Rows(lRowIndex)
                        If iSectionType = EnumSectionType.ValueOnSameRow Then
                            oRTRow.Style.GridLines.Top = oLineDef
                        Else
                            oRTRow.Style.GridLines.Bottom = oLineDef
                        End If

                    ' Frames two rows: the first group row and the row whose index is
                    ' lSectionRows; a value beyond Integer range makes CInt throw, so the function
                    ' returns False.
                    Case EnumTableBorderStyle.TableHeaderFooter 'ok

                        oRTRow = .Rows(lRowIndex)
                        oRTRow.Style.GridLines.Bottom = oLineDef
                        oRTRow.Style.GridLines.Top = oLineDef
                        oRTRow = .Rows(CInt(lSectionRows))
                        oRTRow.Style.GridLines.Bottom = oLineDef
                        oRTRow.Style.GridLines.Top = oLineDef

                End Select

            End With

            Return True

        Catch ex As Exception

            ' Shared error pattern: return False, put a localized message in msErrorMsg, append a
            ' second localized line when moException writes to a log, then pass the exception to
            ' moException.
            SetBorderStyle = False
            msErrorMsg = GetLangString(387)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            ' Restored in Finally so the cursor returns to normal whether or not an exception
            ' occurred.
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Sets the horizontal text alignment of the whole table's style from uAlign; a value other
    ''' than the three handled leaves the existing alignment and still returns True.
    ''' </summary>
    Private Function AlignTable(ByRef oTable As RenderTable, _
                                ByVal uAlign As Alignments) As Boolean
        Try

            Cursor.Current = Cursors.WaitCursor

            With oTable

                Select Case uAlign
                    Case Alignments.CenterAlign
                        .Style.TextAlignHorz = AlignHorzEnum.Center
                    Case Alignments.LeftAlign
                        .Style.TextAlignHorz = AlignHorzEnum.Left
                    Case Alignments.RightAlign
                        .Style.TextAlignHorz = AlignHorzEnum.Right
                End Select

            End With

            AlignTable = True

        Catch ex As Exception

            AlignTable = False
            msErrorMsg = GetLangString(388)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            Cursor.Current = Cursors.Default

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Runs on PageAdded for each new page of moDocument. When mbResetPageNoOnEveryBreak is set it
    ''' advances miPageIndex and stamps it as the page's PageNo, so numbering follows this counter.
    ''' On any page whose Index is not 1, it re-renders every header object of an unfinished current
    ''' section, so section headings repeat on continuation pages. The header render results are
    ''' ignored.
    ''' </summary>
    Private Sub moDocument_NewPageStarted(ByVal sender As C1.C1Preview.C1PrintDocument, _
                                          ByVal e As C1.C1Preview.PageEventArgs) _
                                          Handles moDocument.PageAdded
        Cursor.Current = Cursors.WaitCursor

        'This event is fired as soon as a new page is created. 
        'Increment our local page counter if necessary
        If mbResetPageNoOnEveryBreak Then
            miPageIndex = miPageIndex + 1
            moDocument.CurrentPage.PageNo = miPageIndex
        End If

        'Set the flag notifying that the page has just started
        mbPageJustStarted = True

        'We need to print the current header items if this is not the
        'first page of the report. 
        If moDocument.CurrentPage.Index <> 1 Then
            ' moCurrentRender may hold any rendered item; only sections carry header objects to
            ' repeat.
            If TypeOf moCurrentRender Is cSection Then

                If Not (DirectCast(moCurrentRender, cSection)).RenderComplete Then
                    Dim i As Integer

                    ' Headers render in collection order, each dispatched through RenderObject
                    ' onto the new page.
                    For i = 0 To DirectCast(moCurrentRender, cSection).HeaderObjects.Count - 1
                        RenderObject(DirectCast(moCurrentRender, cSection).HeaderObjects.Item(i))

                    Next i

                End If
            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Dispatches an item to the display routine for its runtime type, testing cSection, then
    ''' cGraphics, then cTextElement. Any other type, including Nothing, matches no branch and the
    ''' function returns its default of False.
    ''' </summary>
    Private Function RenderObject(ByVal oObject As Object) As Boolean

        Cursor.Current = Cursors.WaitCursor

        If TypeOf oObject Is cSection Then
            RenderObject = DisplaySection(DirectCast(oObject, cSection))

        ElseIf TypeOf oObject Is cGraphics Then
            RenderObject = DisplayGraphics(DirectCast(oObject, cGraphics))


        ElseIf TypeOf oObject Is cTextElement Then
            RenderObject = DisplayText(DirectCast(oObject, cTextElement))

        End If

        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Replaces all four borders of the given style with a transparent line, giving SetBorderStyle
    ''' and SetPageFooter a starting point with no visible borders.
    ''' </summary>
    Private Sub ClearStyleBorders(ByRef style As C1.C1Preview.Style)

        Cursor.Current = Cursors.WaitCursor

        With style
            .Borders.All = New LineDef(Color.Transparent)
        End With

        Cursor.Current = Cursors.Default

    End Sub

#Region " Export Methods "

    ''' <summary>
    ''' Writes moDocument to the export folder as the report name with a .PDF extension. When
    ''' CheckFileExport returns False no exporter is created and that False is returned. ShowOptions
    ''' is off so no export dialog appears. Returns True once the export call completes without an
    ''' exception.
    ''' </summary>
    Private Function ExportToPDF() As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim sFilePath As String
            Dim oPDFExporter As C1.C1Preview.Export.PdfExporter

            'Set the status
            RaiseEvent ShowStatus(GetLangString(389))

            'Check if the file already exists
            sFilePath = msExportPath & "\" & msReportName & ".PDF"
            ' The check result doubles as the return value, so a declined overwrite returns False
            ' without raising an error.
            ExportToPDF = CheckFileExport(sFilePath)
            If ExportToPDF Then

                'Set up the export manager
                oPDFExporter = New C1.C1Preview.Export.PdfExporter()
                oPDFExporter.ShowOptions = False
                oPDFExporter.Document = moDocument

                'Export the report
                oPDFExporter.Export(sFilePath)

            End If

        Catch ex As Exception

            ExportToPDF = False
            msErrorMsg = GetLangString(390)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Same flow as ExportToPDF, using the RTF exporter and a .DOC extension, with paginated output
    ''' requested.
    ''' </summary>
    Private Function ExportToWord() As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim sFilePath As String
            Dim oRTFExporter As C1.C1Preview.Export.RtfExporter

            'Set the status
            RaiseEvent ShowStatus(GetLangString(391))

            'Check if the file already exists
            sFilePath = msExportPath & "\" & msReportName & ".DOC"
            ExportToWord = CheckFileExport(sFilePath)
            If ExportToWord Then

                'Set up the export manager
                oRTFExporter = New C1.C1Preview.Export.RtfExporter
                oRTFExporter.ShowOptions = False
                oRTFExporter.Paginated = True
                oRTFExporter.Document = moDocument

                'Export the report
                oRTFExporter.Export(sFilePath)

            End If

        Catch ex As Exception

            ExportToWord = False
            msErrorMsg = GetLangString(392)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Same flow as ExportToPDF, using the HTML exporter and a .HTML extension, at scaling 1 with
    ''' fixed positioning, paginated output and PreserveExactHeight off.
    ''' </summary>
    Private Function ExportToHTML() As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim sFilePath As String
            Dim oHTMLExporter As C1.C1Preview.Export.HtmlExporter

            'Set the status
            RaiseEvent ShowStatus(GetLangString(393))

            'Check if the file already exists
            sFilePath = msExportPath & "\" & msReportName & ".HTML"
            ExportToHTML = CheckFileExport(sFilePath)
            If ExportToHTML Then

                'Set up the export manager
                oHTMLExporter = New C1.C1Preview.Export.HtmlExporter
                oHTMLExporter.Scaling = 1
                oHTMLExporter.FixedPositioning = True
                oHTMLExporter.PreserveExactHeight = False
                oHTMLExporter.Paginated = True
                oHTMLExporter.Document = moDocument

                oHTMLExporter.ShowOptions = False
                oHTMLExporter.Export(sFilePath)

            End If

        Catch ex As Exception

            ExportToHTML = False
            msErrorMsg = GetLangString(394)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Same flow as ExportToPDF, using the XLS exporter and a .XLS extension, with paginated output
    ''' requested.
    ''' </summary>
    Private Function ExportToExcel() As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim sFilePath As String
            Dim oExcelExporter As C1.C1Preview.Export.XlsExporter

            'Set the status
            RaiseEvent ShowStatus(GetLangString(395))

            'Check if the file already exists
            sFilePath = msExportPath & "\" & msReportName & ".XLS"
            ExportToExcel = CheckFileExport(sFilePath)
            If ExportToExcel Then

                'Set up the export manager
                oExcelExporter = New C1.C1Preview.Export.XlsExporter
                oExcelExporter.Paginated = True

                oExcelExporter.ShowOptions = False
                oExcelExporter.Document = moDocument
                'Export the report
                oExcelExporter.Export(sFilePath)

            End If

        Catch ex As Exception

            ExportToExcel = False
            msErrorMsg = GetLangString(396)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Returns True when sFile may be written. If Dir finds no match the result is True without
    ''' asking. If the file exists the user is asked to overwrite: No returns False, Yes on a
    ''' read-only file returns False with a message naming it, and Yes otherwise deletes the file
    ''' and returns True. Any IO failure, such as a denied delete, returns False through the error
    ''' handler.
    ''' </summary>
    Private Function CheckFileExport(ByVal sFile As String) As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            CheckFileExport = True

            If Dir(sFile) <> "" Then
                If MsgBox(sFile & " " & GetLangString(397), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' ReadOnly is tested as one bit of the attribute flags, so a file that is both
                    ' ReadOnly and Archive still matches.
                    If (File.GetAttributes(sFile) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        msErrorMsg = GetLangString(398) & " '" & sFile & "'"
                        CheckFileExport = False
                    Else
                        File.Delete(sFile)
                    End If
                Else
                    CheckFileExport = False
                End If
            End If

        Catch ex As Exception

            CheckFileExport = False
            msErrorMsg = GetLangString(399)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            Cursor.Current = Cursors.Default

        End Try

    End Function

#End Region

#Region " Page Footer "

    ''' <summary>
    ''' Builds the page footer as a one-column, fixed-width table. Its rows are the optional
    ''' customer comments, the footer element's text with its alignment, and a right-aligned page
    ''' number when muPageNoLocation is Footer. The table becomes the document's PageFooter only if
    ''' at least one row was added, and then each object in moPageFooterRenderObjects is rendered.
    ''' The result is whichever step last set bResult, so a failing GetRenderText returns False
    ''' unless later footer objects render.
    ''' </summary>
    Private Function SetPageFooter() As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            'Set the status
            RaiseEvent ShowStatus(GetLangString(400))

            Dim bIsEmpty As Boolean = True
            Dim bResult As Boolean
            Dim oTextFont As Font
            Dim rtText As RenderText
            Dim oTable As RenderTable
            Dim nCol As Integer
            Dim nRow As Integer
            Dim rtPageNo As RenderText
            Dim oVector As TableVector

            ' nCol is never assigned, so every footer cell goes in column 0.
            oTable = New RenderTable(moDocument)
            oVector = oTable.Cols(nCol)
            oVector.SizingMode = TableSizingModeEnum.Fixed
            oTable.Cols(nCol).Width = mnClientAreaWidth

            'Set the output font for the general notes
            bResult = moPageFooter.Font.GetFont(oTextFont)

            'We've now added some standard comments that may be displayed, so that User can contact us for assitance etc.
            If msCustComments <> "" Then

                rtText = New RenderText(moDocument)
                rtText.Text = msCustComments
                bResult = True
                If bResult Then
                    ' nRow is incremented before each use, so the first filled row is 1 and later
                    ' rows follow in the order comments, footer text, page number.
                    nRow = nRow + 1
                    With oTable
                        oVector = .Rows(nRow)

                        .Rows(nRow).Item(nCol).Text = rtText.Text
                        .Rows(nRow).Item(nCol).Style.Font = oTextFont
                        .Rows(nRow).Item(nCol).Style.TextColor = moPageFooter.Color
                        .Rows(nRow).Item(nCol).Style.TextAlignHorz = AlignHorzEnum.Left

                    End With
                    bIsEmpty = False
                End If
            Else
                bResult = True
            End If


            'set the text(violations) in the table
            If bResult Then
                ' Empty footer text skips GetRenderText but keeps bResult True, so the page number
                ' can still be added.
                If moPageFooter.Text <> "" Then

                    ' GetRenderText fills rtText from the footer element; only its text is copied
                    ' into the table cell, with font, colour and alignment set on the cell.
                    bResult = GetRenderText(rtText, moPageFooter)

                    'Put the relevant data into the table
                    If bResult Then
                        nRow = nRow + 1
                        With oTable
                            oVector = .Rows(nRow)

                            .Rows(nRow).Item(nCol).Text = rtText.Text
                            .Rows(nRow).Item(nCol).Style.Font = oTextFont
                            .Rows(nRow).Item(nCol).Style.TextColor = moPageFooter.Color

                            Select Case moPageFooter.Align
                                Case Alignments.CenterAlign
                                    .Rows(nRow).Item(nCol).Style.TextAlignHorz = AlignHorzEnum.Center
                                Case Alignments.LeftAlign
                                    .Rows(nRow).Item(nCol).Style.TextAlignHorz = AlignHorzEnum.Left
                                Case Alignments.RightAlign
                                    .Rows(nRow).Item(nCol).Style.TextAlignHorz = AlignHorzEnum.Right
                            End Select

                        End With

                        bIsEmpty = False

                    End If

                Else
                    bResult = True
                End If
            End If

            'Add the page number in the footer if required
            If muPageNoLocation = EnumPageNoLocation.Footer Then
                If bResult Then
                    rtPageNo = New RenderText(moDocument)
                    ' "[PageNo]" is a C1PrintDocument tag that is expanded to each page's number
                    ' when rendered, so one footer serves every page; with the reset flag on it
                    ' shows the PageNo stamped by the page-added handler.
                    rtPageNo.Text = GetLangString(401) & " : [PageNo]"

                    rtPageNo.Style.Font = oTextFont
                    rtPageNo.Style.FontBold = True

                    nRow = nRow + 1
                    With oTable
                        oVector = .Rows(nRow)
                        rtPageNo.Style.TextColor = moPageFooter.Color
                        rtPageNo.Style.TextAlignHorz = AlignHorzEnum.Right

                        .Cells(nRow, 0).Text = rtPageNo.Text
                        .Cells(nRow, 0).Style.TextAlignHorz = AlignHorzEnum.Right
                        .Cells(nRow, 0).Style.Font = oTextFont
                        .Cells(nRow, 0).Style.TextColor = moPageFooter.Color

                        bIsEmpty = False

                    End With
                End If
            End If

            ' With no rows to show, the document's existing PageFooter is left as it was.
            If bIsEmpty = False Then
                With oTable
                    ' Both sizing modes are fixed before the table's Height is copied to the
                    ' footer, so the footer area matches the table.
                    .RowSizingMode = TableSizingModeEnum.Fixed
                    .ColumnSizingMode = TableSizingModeEnum.Fixed

                    ClearStyleBorders(.Style)

                    moDocument.PageLayout.PageFooter = oTable
                    moDocument.PageLayout.PageFooter.Height = oTable.Height

                End With
            End If

            ' Extra footer objects render in order; the first one that returns False stops the
            ' loop, and that False becomes the result.
            For nRowCount As Integer = 0 To moPageFooterRenderObjects.Count - 1
                bResult = RenderObject(moPageFooterRenderObjects.Item(nRowCount))
                If Not bResult Then Exit For

            Next nRowCount

            SetPageFooter = bResult

        Catch ex As Exception
            SetPageFooter = False
            msErrorMsg = GetLangString(402)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally

            'Set the status back to nothing
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default

        End Try


    End Function

#End Region

#End Region

End Class
