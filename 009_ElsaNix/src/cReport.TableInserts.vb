Option Strict Off
Option Explicit On 

Imports System.Collections.ObjectModel
Imports C1.C1Report
Imports C1.Win.C1Report
Imports PriroZo
Imports System.Drawing
Imports System.Drawing.Printing
Partial Public Class cReport
#Region "Declarations"

#End Region
#Region "Functions & procedures to save the definition to the data source"
    ''' <summary>
    ''' Builds one positional row for tblGeneral by joining the values in a fixed order, so the
    ''' sequence of fields must match the table's column order exactly, because the INSERT below
    ''' names no columns. Text goes through QuotedString, and decimals go through the invariant
    ''' culture. Returns True only when the query leaves moDatabase.ErrorMsg empty. After an
    ''' exception is handled, the function returns its default, False.
    ''' </summary>
    Private Function InsertIntoTable_General() As Boolean
        Try
            Dim oFont As New cFont
            Dim lFont As Font
            Dim sFontStyleBold As String, sFontStyleItalic As String
            ' GetFont is called before oFont.Name and oFont.Size are read for the report's default
            ' font fields.
            oFont.GetFont(lFont)
            ' Field order: report id, description, default font name and size, both logos' paths
            ' and alignments, the unit text "Inch", four margins, logo height and width, page
            ' number and date locations, then the report header's text, font name and size.
            ' Margins use the invariant culture so 0.5 is written as "0.5" and not "0,5", which
            ' would add a column to the comma-separated list.
            Dim sGeneralInsertQuery As String = mlReportId & "," & _
                                                moGlobalGen.QuotedString(msReportDescription, False) & "," & _
                                                moGlobalGen.QuotedString(oFont.Name, False) & "," & _
                                                oFont.Size & "," & _
                                                moGlobalGen.QuotedString(moLogo1.FilePath, False) & "," & _
                                                moGlobalGen.QuotedString(GetAlignInStringFormat(moLogo1.Alignment), False) & "," & _
                                                moGlobalGen.QuotedString(moLogo2.FilePath, False) & "," & _
                                                moGlobalGen.QuotedString(GetAlignInStringFormat(moLogo2.Alignment), False) & "," & _
                                                moGlobalGen.QuotedString("Inch", False) & "," & _
                                                 Convert.ToString(moPageSettings.LeftMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                Convert.ToString(moPageSettings.RightMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                Convert.ToString(moPageSettings.TopMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                Convert.ToString(moPageSettings.BottomMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                Convert.ToString(mnLogoHeight, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                Convert.ToString(mnLogoWidth, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                moGlobalGen.QuotedString(GetLocationInStringFormat(muPageNoLocation), False) & "," & _
                                                moGlobalGen.QuotedString(GetLocationInStringFormat(muDateLocation), False) & "," & _
                                                moGlobalGen.QuotedString(moReportHeader.Text, False) & "," & _
                                                moGlobalGen.QuotedString(moReportHeader.Font.Name, False) & "," & _
                                                moReportHeader.Font.Size & "," 'Report Header

            ' GetFontStyle fills the two ByRef strings, and the same pair is reused for every
            ' block. Each call must therefore come directly before the block that reads them, or
            ' the previous font's style would be written.
            GetFontStyle(moReportHeader.Font, sFontStyleBold, sFontStyleItalic)
            ' Colours are stored as the signed ARGB integer from ToArgb; for example, opaque black
            ' is written as -16777216.
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        moGlobalGen.QuotedString(GetAlignInStringFormat(moReportHeader.Align), False) & "," & _
                                                        moReportHeader.Color.ToArgb & "," 'Report Header


            ' The page header repeats the header pattern: text, font name, size, bold, italic,
            ' alignment, colour.
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(moPageHeader.Text, False) & "," & _
                                                      moGlobalGen.QuotedString(moPageHeader.Font.Name, False) & "," & _
                                                      moPageHeader.Font.Size & "," 'Page Header
            ' Refreshes the style pair for the page header font before it is appended.
            GetFontStyle(moPageHeader.Font, sFontStyleBold, sFontStyleItalic)
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        moGlobalGen.QuotedString(GetAlignInStringFormat(moPageHeader.Align), False) & "," & _
                                                        moPageHeader.Color.ToArgb & "," 'Page Header

            ' The page footer uses the same seven-field pattern, right after the page header.
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(moPageFooter.Text, False) & "," & _
                                                      moGlobalGen.QuotedString(moPageFooter.Font.Name, False) & "," & _
                                                      moPageFooter.Font.Size & "," 'Page Footer
            ' Refreshes the style pair for the page footer font.
            GetFontStyle(moPageFooter.Font, sFontStyleBold, sFontStyleItalic)
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        moGlobalGen.QuotedString(GetAlignInStringFormat(moPageFooter.Align), False) & "," & _
                                                        moPageFooter.Color.ToArgb & "," 'Page Footer

            ' Orientation is kept as a Y/N flag: Landscape writes "N", and every other orientation
            ' writes "Y".
            Dim sPageOrientation As String
            If moPageSettings.Orientation = EnumPageOrientation.Landscape Then
                sPageOrientation = moGlobalGen.QuotedString("N", False)
            Else
                sPageOrientation = moGlobalGen.QuotedString("Y", False)
            End If

            ' The orientation flag sits between the page footer and report footer fields, not next
            ' to the margins, so moving it would shift every later column.
            sGeneralInsertQuery = sGeneralInsertQuery & sPageOrientation & "," & _
                                                        moGlobalGen.QuotedString(moReportFooter.Text, False) & "," & _
                                                        moGlobalGen.QuotedString(moReportFooter.Font.Name, False) & "," & _
                                                        moReportFooter.Font.Size & "," 'Report Footer
            ' Refreshes the style pair for the report footer font.
            GetFontStyle(moReportFooter.Font, sFontStyleBold, sFontStyleItalic)
            ' After the report footer colour come the section count and the paper-size text. That
            ' text is language string 280 plus PageType for sizes below PaperSize_A3, otherwise
            ' 421 plus PageType, and it is the last value, so no trailing comma follows it.
            sGeneralInsertQuery = sGeneralInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        moGlobalGen.QuotedString(GetAlignInStringFormat(moReportFooter.Align), False) & "," & _
                                                        moReportFooter.Color.ToArgb & "," 'Report Footer
            ' PaperSize (added in 9.0) ends the row, as the paper's language text like SaveReport writes it.
            sGeneralInsertQuery = sGeneralInsertQuery & moSections.Count & "," & moGlobalGen.QuotedString(GetLangString(If(moPageSettings.PageType < EnumPaperSize.PaperSize_A3, 280, 421) + moPageSettings.PageType), False)
            ' A plain VALUES list with no column names, so the table must have exactly as many
            ' columns as the fields above.
            Dim sMySqlInsertQuery As String = "INSERT INTO tblGeneral VALUES (" & sGeneralInsertQuery & ")"

            moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sMySqlInsertQuery)
            ' Success is judged only by ErrorMsg being empty after the call; in any other case the
            ' function returns False.
            If moDatabase.ErrorMsg = "" Then
                InsertIntoTable_General = True
            End If
        Catch ex As Exception
            ' The handler is called and the exception is not rethrown, so callers see only a False
            ' result.
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes one tblSections row for the section passed in, keyed by mlReportId and oSection.Id.
    ''' Returns True when ErrorMsg is empty afterwards, False when it is not, and the default False
    ''' after a handled exception.
    ''' </summary>
    Private Function InsertIntoTable_Sections(ByVal oSection As cSection) As Boolean
        Try
            Dim oFont As New cFont
            Dim lFont As Font
            Dim sTmpB As String
            Dim sShowWrapText As String
            ' oFont supplies the size and style for both the column header and the column detail
            ' fields of every section. The per-column fonts are written separately by
            ' InsertIntoTable_ReportDetails.
            oFont.GetFont(lFont)
            Dim sSectionInsertQuery As String = mlReportId & "," & _
                                                oSection.Id & ","
            ' Section visibility is stored as a quoted "Y" or "N".
            If oSection.Visible Then
                sTmpB = moGlobalGen.QuotedString("Y", False)
            Else
                sTmpB = moGlobalGen.QuotedString("N", False)
            End If
            ' Appending "" to Title.Text turns a Nothing title into an empty string before it is
            ' quoted.
            sSectionInsertQuery = sSectionInsertQuery & sTmpB & "," & _
                                                        moGlobalGen.QuotedString(oSection.Name, False) & "," & _
                                                        moGlobalGen.QuotedString(oSection.Title.Font.Name, False) & "," & _
                                                        moGlobalGen.QuotedString(oSection.Title.Text & "", False) & "," & _
                                                        oSection.Title.Font.Size & "," 'Section Title
            Dim sFontStyleBold As String, sFontStyleItalic As String
            ' The style pair is filled from the section title font before the title block is
            ' appended.
            GetFontStyle(oSection.Title.Font, sFontStyleBold, sFontStyleItalic)
            sSectionInsertQuery = sSectionInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        moGlobalGen.QuotedString(GetAlignInStringFormat(oSection.Title.Align), False) & "," & _
                                                        oSection.Title.Color.ToArgb & "," 'Section Title
            ' The wrap flag is computed once but written twice: once for the column header fields
            ' and once for the detail fields.
            If oSection.WrapText Then
                sShowWrapText = moGlobalGen.QuotedString("Y", False)
            Else
                sShowWrapText = moGlobalGen.QuotedString("N", False)
            End If

            ' Starts the column header block with the wrap flag and oFont's size.
            sSectionInsertQuery = sSectionInsertQuery & sShowWrapText & "," & _
                                                        oFont.Size & "," 'Column Header Font
            ' The style pair now holds oFont's style and is reused unchanged for both the header
            ' and the detail blocks below.
            GetFontStyle(oFont, sFontStyleBold, sFontStyleItalic)
            ' Header and detail each get bold, italic and a fixed Color.Black colour, followed by
            ' the wrap flag. The detail block is the same values again, and the column count ends
            ' this part.
            sSectionInsertQuery = sSectionInsertQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        Color.Black.ToArgb & "," & _
                                                        sShowWrapText & "," & _
                                                        oFont.Size & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                        moGlobalGen.QuotedString(sFontStyleItalic, False) & "," & _
                                                        Color.Black.ToArgb & "," & _
                                                        sShowWrapText & "," & _
                                                        oSection.Columns.Count & "," 'Column Header & Detail

            ' The page-break flag becomes a quoted "Y" when NewPageBefore is True and "N"
            ' otherwise.
            If oSection.NewPageBefore = True Then
                sTmpB = moGlobalGen.QuotedString("Y", False)
            Else
                sTmpB = moGlobalGen.QuotedString("N", False)
            End If
            ' BorderStyle is written as a number through CInt1, and CustomSpacing uses the
            ' invariant culture for the same reason as the margins. SequenceNo closes the row
            ' without a trailing comma.
            sSectionInsertQuery = sSectionInsertQuery & sTmpB & "," & _
                                                        moGlobalGen.CInt1(oSection.BorderStyle) & "," & _
                                                        oSection.LineSpacing & "," & _
                                                        Convert.ToString(oSection.CustomSpacing, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                        oSection.Type & "," & _
                                                        moGlobalGen.QuotedString(GetLocationInStringFormat(oSection.PositionOnReport), False) & "," & _
                                                        oSection.SequenceNo 'Borderstyle

            Dim sMySqlInsertQuery As String = "INSERT INTO tblSections VALUES(" & sSectionInsertQuery & ")"
            moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sMySqlInsertQuery)
            ' Unlike InsertIntoTable_General, both outcomes are assigned explicitly here.
            If moDatabase.ErrorMsg = "" Then
                InsertIntoTable_Sections = True
            Else
                InsertIntoTable_Sections = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes one tblReportDetails row for a single column, keyed by report id, the caller's
    ''' section id and the column's ColId. Returns True when ErrorMsg is empty afterwards, False
    ''' when it is not, and the default False after a handled exception.
    ''' </summary>
    Private Function InsertIntoTable_ReportDetails(ByVal oColumn As cColumn, ByVal iSectionId As Integer) As Boolean
        Try
            Dim oFont As New cFont
            Dim lFont As Font
            oFont.GetFont(lFont)
            Dim sTempStr As String = ""
            Dim sReportDetailQuery As String = ""

            sReportDetailQuery = ""
            ' sTempStr holds the shared report/section key prefix that starts the row.
            sTempStr = mlReportId & "," & _
                                 iSectionId & ","
            sReportDetailQuery = sTempStr & _
                                 oColumn.ColId & "," & _
                                 moGlobalGen.QuotedString(oColumn.Description, False) & ","
            Dim sTempB As String
            ' Column visibility is stored as a quoted "Y" or "N".
            If oColumn.Visible Then
                sTempB = moGlobalGen.QuotedString("Y", False)
            Else
                sTempB = moGlobalGen.QuotedString("N", False)
            End If
            ' Width uses the invariant culture so a fractional width stays one field. Format and
            ' header text are quoted, then the header font name and size follow.
            sReportDetailQuery = sReportDetailQuery & sTempB & "," & _
                                 Convert.ToString(oColumn.Width, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                 moGlobalGen.QuotedString(oColumn.ColumnFormat, False) & "," & _
                                 moGlobalGen.QuotedString(oColumn.HeaderText, False) & "," & _
                                 moGlobalGen.QuotedString(oColumn.HeaderFont.Name, False) & "," & _
                                  oColumn.HeaderFont.Size & ","

            Dim sFontStyleBold As String, sFontStyleItalic As String
            ' Only the bold result is written for the header font; the italic value from this call
            ' is not part of the row.
            GetFontStyle(oColumn.HeaderFont, sFontStyleBold, sFontStyleItalic)
            ' Header bold, alignment and colour are followed by the detail font name and size.
            sReportDetailQuery = sReportDetailQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                      moGlobalGen.QuotedString(GetAlignInStringFormat(oColumn.HeaderAlignment), False) & "," & _
                                                      oColumn.HeaderFontColor.ToArgb & "," & _
                                                      moGlobalGen.QuotedString(oColumn.DetailFont.Name, False) & "," & _
                                                      oColumn.DetailFont.Size & ","

            ' Refreshes the style pair from the detail font; again only bold is appended.
            GetFontStyle(oColumn.DetailFont, sFontStyleBold, sFontStyleItalic)
            ' OrderNo and DetailWidth use the invariant culture and end the row, so no comma
            ' follows DetailWidth.
            sReportDetailQuery = sReportDetailQuery & moGlobalGen.QuotedString(sFontStyleBold, False) & "," & _
                                                      moGlobalGen.QuotedString(GetAlignInStringFormat(oColumn.DetailAlignment), False) & "," & _
                                                      oColumn.DetailFontColor.ToArgb & "," & _
                                                      Convert.ToString(oColumn.OrderNo, System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                                      Convert.ToString(oColumn.DetailWidth, System.Globalization.CultureInfo.InvariantCulture)

            Dim sMySqlInsertQuery As String = "INSERT INTO tblReportDetails VALUES(" & sReportDetailQuery & ")"
            moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sMySqlInsertQuery)
            If moDatabase.ErrorMsg = "" Then
                InsertIntoTable_ReportDetails = True
            Else
                InsertIntoTable_ReportDetails = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

#End Region
#Region "Controlling procedures to move the definition and data"
    ''' <summary>
    ''' Returns True as soon as it finds one visible section. It returns False for an empty
    ''' collection, when every section is hidden, or after a handled exception, because False is
    ''' assigned before the loop.
    ''' </summary>
    Private Function ValidateForVisibleSection() As Boolean
        Try
            ValidateForVisibleSection = False
            Dim iCount As Integer
            ' Zero-based loop over moSections; Exit For stops at the first visible section.
            For iCount = 0 To moSections.Count - 1
                If moSections.Item(iCount).Visible = True Then
                    ValidateForVisibleSection = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

#End Region
#Region "Property declarations"
#End Region
#Region "StructReportList"
    ''' <summary>
    ''' A public value type pairing a report's name with its type. The constructor sets both fields;
    ''' a default instance leaves both as Nothing.
    ''' </summary>
    Public Structure structReportList
        Private sReportName As String
        Private sReportType As String
        Public Property ReportType() As String
            Get
                Return sReportType
            End Get
            Set(ByVal value As String)
                sReportType = value
            End Set
        End Property

        Public Property ReportName() As String
            Get
                Return sReportName
            End Get
            Set(ByVal value As String)
                sReportName = value
            End Set
        End Property

        ''' <summary>
        ''' Takes the name first and the type second, in the same order as the fields.
        ''' </summary>
        Public Sub New(ByVal sName As String, ByVal sType As String)
            sReportName = sName
            sReportType = sType
        End Sub
    End Structure

    ''' <summary>
    ''' A private value type pairing a column index with a Single order value; a default instance
    ''' holds 0 for both.
    ''' </summary>
    Private Structure SortColumns
        Private iColIndex As Integer
        Private nColOrder As Single
        Public Property ColIndex() As Integer
            Get
                Return iColIndex
            End Get
            Set(ByVal value As Integer)
                iColIndex = value
            End Set
        End Property
        Public Property ColOrder() As Single
            Get
                Return nColOrder
            End Get
            Set(ByVal value As Single)
                nColOrder = value
            End Set
        End Property
    End Structure


#End Region
#Region "Event declarations"
    ''' <summary>
    ''' A delegate for handlers that receive a single status text string.
    ''' </summary>
    Public Delegate Sub ShowStatusEventHandler(ByVal sStatus As String)
#End Region
End Class
