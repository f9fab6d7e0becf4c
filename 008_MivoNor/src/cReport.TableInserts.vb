' Saves the current report definition to database tables as positional INSERT statements: one
' settings row in tblGeneral, a tblSections row for each section passed in, and a tblReportDetails
' row for each column passed in with its section id. Every row starts with mlReportId, which ties
' the rows of one report together. Each insert method builds its VALUES text from the shared
' report fields, quoting text through moGlobalGen.QuotedString, and runs it through
' moDatabase.ExecuteQuery. A method reports success only when moDatabase.ErrorMsg comes back
' empty. Exceptions are handed to moException.HandleException, and the function then falls off its
' end and returns False.
Partial Public Class cReport



    ''' <summary>
    ''' Builds the single tblGeneral row from report-wide settings. Because the statement has no
    ''' column list, the order of the appended values must match the table's column order exactly,
    ''' and the value count must match the column count. Adding or moving a setting means changing
    ''' the table and this order together.
    ''' </summary>
    Private Function InsertIntoTable_General() As Boolean

        Dim sReportHeaderFontStyle As String
        Dim sReportFooterFontStyle As String
        Dim oFont As cFont
        Dim oFontTemp As System.Drawing.Font
        Dim sPortrait As String
        Dim bRetVal As Boolean
        Dim sStatement As String
        Dim sInsert As String

        Try
            'Fill the tblGeneral
            'i.e. End a record in tblGeneral with InsertIntoTable_General()

            oFont = New cFont
            ' The name and size of this cFont are stored as the report's default font, the third
            ' and fourth values of the row.
            oFont.GetFont(oFontTemp)

            ' Numeric values go through Convert.ToString with InvariantCulture so that decimals
            ' are always written with a period. For example, a left margin of 0.75 stays 0.75 even
            ' under a locale that would write 0,75 and split the value in two. Margins are
            ' labelled with the fixed unit "Inch".
            sInsert = mlReportId & "," & _
            moGlobalGen.QuotedString(msReportDescription) & "," & _
            moGlobalGen.QuotedString(oFont.Name) & "," & _
            Convert.ToString(oFont.Size, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            moGlobalGen.QuotedString(moLogo1.FilePath) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moLogo1.Alignment)) & "," & _
            moGlobalGen.QuotedString(moLogo2.FilePath) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moLogo2.Alignment)) & "," & _
            moGlobalGen.QuotedString("Inch") & "," & _
            Convert.ToString(moPageSettings.LeftMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            Convert.ToString(moPageSettings.RightMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            Convert.ToString(moPageSettings.TopMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            Convert.ToString(moPageSettings.BottomMargin, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            Convert.ToString(mnLogoHeight, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(mnLogoWidth, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            moGlobalGen.QuotedString(GetLocationInStringFormat(muPageNoLocation)) & "," & _
            moGlobalGen.QuotedString(GetLocationInStringFormat(muDateLocation)) & "," & _
            moGlobalGen.QuotedString(moReportHeader.Text) & "," & _
            moGlobalGen.QuotedString(moReportHeader.Font.Name) & "," & _
            Convert.ToString(moReportHeader.Font.Size, System.Globalization.CultureInfo.InvariantCulture) & ","

            ' GetFontStyle fills two style strings for a font. The same two variables are reused
            ' for each band in turn: report header, page header, page footer and report footer.
            ' Each call must therefore come right before the values that use it.
            GetFontStyle(moReportHeader.Font, sReportHeaderFontStyle, sReportFooterFontStyle)

            sInsert = sInsert & moGlobalGen.QuotedString(sReportHeaderFontStyle) & "," & _
            moGlobalGen.QuotedString(sReportFooterFontStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moReportHeader.Align)) & "," & _
            moReportHeader.Color.ToArgb() & ","

            sInsert = sInsert & moGlobalGen.QuotedString(moPageHeader.Text) & "," & _
            moGlobalGen.QuotedString(moPageHeader.Font.Name) & "," & _
            Convert.ToString(moPageHeader.Font.Size, System.Globalization.CultureInfo.InvariantCulture) & ","

            GetFontStyle(moPageHeader.Font, sReportHeaderFontStyle, sReportFooterFontStyle)

            sInsert = sInsert & moGlobalGen.QuotedString(sReportHeaderFontStyle) & "," & _
            moGlobalGen.QuotedString(sReportFooterFontStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moPageHeader.Align)) & "," & _
            moPageHeader.Color.ToArgb() & ","

            sInsert = sInsert & moGlobalGen.QuotedString(moPageFooter.Text) & "," & _
            moGlobalGen.QuotedString(moPageFooter.Font.Name) & "," & _
            Convert.ToString(moPageFooter.Font.Size, System.Globalization.CultureInfo.InvariantCulture) & ","

            GetFontStyle(moPageFooter.Font, sReportHeaderFontStyle, sReportFooterFontStyle)

            sInsert = sInsert & moGlobalGen.QuotedString(sReportHeaderFontStyle) & "," & _
            moGlobalGen.QuotedString(sReportFooterFontStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moPageFooter.Align)) & "," & _
            moPageFooter.Color.ToArgb() & ","

            ' The stored flag means portrait. Landscape is saved as 'N', and any other orientation
            ' as 'Y'.
            If moPageSettings.Orientation = mEnumerations.EnumPageOrientation.Landscape Then
                sPortrait = moGlobalGen.QuotedString("N")
            Else
                sPortrait = moGlobalGen.QuotedString("Y")
            End If

            ' The portrait flag sits between the page footer and report footer values in the
            ' column order, not with the margins.
            sInsert = sInsert & sPortrait & "," & _
            moGlobalGen.QuotedString(moReportFooter.Text) & "," & _
            moGlobalGen.QuotedString(moReportFooter.Font.Name) & "," & _
            Convert.ToString(moReportFooter.Font.Size, System.Globalization.CultureInfo.InvariantCulture) & ","

            GetFontStyle(moReportFooter.Font, sReportHeaderFontStyle, sReportFooterFontStyle)

            sInsert = sInsert & moGlobalGen.QuotedString(sReportHeaderFontStyle) & "," & _
            moGlobalGen.QuotedString(sReportFooterFontStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(moReportFooter.Align)) & "," & _
            moReportFooter.Color.ToArgb() & ","

            ' The row ends with the section count, with no trailing comma, unlike every earlier
            ' group.
            sInsert = sInsert & moSections.Count

            sStatement = "INSERT INTO tblGeneral VALUES (" & sInsert & ")"

            moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sStatement)
            ' Success is judged only by an empty ErrorMsg after the call. Otherwise bRetVal keeps
            ' its default of False.
            If moDatabase.ErrorMsg = "" Then
                bRetVal = True

            End If
            Return bRetVal
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function


    ''' <summary>
    ''' Writes one tblSections row for the given section, keyed by mlReportId and the section's Id.
    ''' The values are positional and must follow the table's column order.
    ''' </summary>
    Private Function InsertIntoTable_Sections(ByVal oSection As cSection) As Boolean
        Dim s As String
        Dim oFont As cFont
        Dim oFontTemp As System.Drawing.Font
        Dim sStatement As String
        Dim bRetVal As Boolean
        Dim sNewPage As String
        Dim sWrap As String
        Dim sVisible As String
        Dim sFontStyle As String
        Dim sFontStyleD As String

        Try
            oFont = New cFont
            ' This cFont supplies the font size and style written for the section's body text. The
            ' title font is taken from the section itself.
            oFont.GetFont(oFontTemp)

            s = mlReportId & "," & oSection.Id & ","

            If oSection.Visible Then
                sVisible = moGlobalGen.QuotedString("Y")
            Else
                sVisible = moGlobalGen.QuotedString("N")
            End If

            s = s & sVisible & "," & _
            moGlobalGen.QuotedString(oSection.Name) & "," & _
            moGlobalGen.QuotedString(oSection.Title.Font.Name) & "," & _
            moGlobalGen.QuotedString(oSection.Title.Text & "") & "," & _
            oSection.Title.Font.Size & ","

            ' sFontStyle and sFontStyleD are filled here for the title. They are refilled further
            ' down for the default font.
            GetFontStyle(oSection.Title.Font, sFontStyle, sFontStyleD)

            s = s & moGlobalGen.QuotedString(sFontStyle) & "," & _
            moGlobalGen.QuotedString(sFontStyleD) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(oSection.Title.Align)) & "," & _
            oSection.Title.Color.ToArgb() & "," 'lists/rows

            If oSection.WrapText Then
                sWrap = moGlobalGen.QuotedString("Y")
            Else
                sWrap = moGlobalGen.QuotedString("N")
            End If

            s = s & sWrap & "," & _
                oFont.Size & ","

            GetFontStyle(oFont, sFontStyle, sFontStyleD)

            ' The wrap flag, default font size, both style strings and black colour are written,
            ' then repeated as a second identical group. A third wrap flag follows, so these
            ' columns are always filled from the same defaults. The column count closes this
            ' block.
            s = s & moGlobalGen.QuotedString(sFontStyle) & "," & _
                moGlobalGen.QuotedString(sFontStyleD) & "," & _
                System.Drawing.Color.Black.ToArgb & "," & _
                sWrap & "," & _
                oFont.Size & "," & _
                moGlobalGen.QuotedString(sFontStyle) & "," & _
                moGlobalGen.QuotedString(sFontStyleD) & "," & _
                System.Drawing.Color.Black.ToArgb & "," & _
                sWrap & "," & _
                oSection.Columns.Count & ","

            If oSection.NewPageBefore Then
                sNewPage = moGlobalGen.QuotedString("Y")
            Else
                sNewPage = moGlobalGen.QuotedString("N")
            End If

            ' BorderStyle goes through moGlobalGen.CInt1 and is stored as a number. CustomSpacing
            ' uses the invariant culture for its decimal separator. The row ends with SequenceNo,
            ' so the statement has no trailing comma.
            s = s & sNewPage & "," & _
            moGlobalGen.CInt1(oSection.BorderStyle) & "," & _
            oSection.LineSpacing & "," & _
            Convert.ToString(oSection.CustomSpacing, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            oSection.Type & "," & _
            moGlobalGen.QuotedString(GetLocationInStringFormat(oSection.PositionOnReport)) & "," & _
            oSection.SequenceNo

            sStatement = "INSERT INTO tblSections VALUES(" & s & ")"

            moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sStatement)
            ' Returns True only when the database reported no error message.
            If moDatabase.ErrorMsg = "" Then
                bRetVal = True
            Else
                bRetVal = False
            End If
            Return bRetVal

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Function



    ''' <summary>
    ''' Writes one tblReportDetails row for a column within the section given by iSectionId. The row
    ''' holds the column's identity, visibility, width, format, header and detail appearance, order
    ''' number and detail width, in the table's column order.
    ''' </summary>
    Private Function InsertIntoTable_ReportDetails(ByVal oColumn As cColumn, ByVal iSectionId As Integer) As Boolean
        Dim sVisible As String
        Dim oFont As cFont
        Dim oFontTemp As System.Drawing.Font
        Dim sStatement As String
        Dim bRetVal As Boolean
        Dim s As String
        Dim sStyle As String
        Dim sStyleD As String
        Try

            oFont = New cFont
            oFont.GetFont(oFontTemp)

            s = ""

            s = ""
            ' The row starts with the report id, then the section id, tying the column to its
            ' section row in tblSections.
            s = mlReportId & "," & iSectionId & ","
            s = s & oColumn.ColId & "," & moGlobalGen.QuotedString(oColumn.Description) & ","

            If oColumn.Visible Then
                sVisible = moGlobalGen.QuotedString("Y")
            Else
                sVisible = moGlobalGen.QuotedString("N")
            End If

            s = s & sVisible & "," & _
            Convert.ToString(oColumn.Width, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            moGlobalGen.QuotedString(oColumn.ColumnFormat) & "," & _
            moGlobalGen.QuotedString(oColumn.HeaderText) & "," & _
            moGlobalGen.QuotedString(oColumn.HeaderFont.Name) & "," & _
            oColumn.HeaderFont.Size & ","

            ' Only the first style string from GetFontStyle is stored for the header font, and
            ' again for the detail font below. sStyleD is filled but never written to this table.
            GetFontStyle(oColumn.HeaderFont, sStyle, sStyleD)

            s = s & moGlobalGen.QuotedString(sStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(oColumn.HeaderAlignment)) & "," & _
            oColumn.HeaderFontColor.ToArgb() & "," & _
            moGlobalGen.QuotedString(oColumn.DetailFont.Name) & "," & _
            oColumn.DetailFont.Size & ","

            GetFontStyle(oColumn.DetailFont, sStyle, sStyleD)

            s = s & moGlobalGen.QuotedString(sStyle) & "," & _
            moGlobalGen.QuotedString(GetAlignInStringFormat(oColumn.DetailAlignment)) & "," & _
            oColumn.DetailFontColor.ToArgb() & "," & _
            Convert.ToString(oColumn.OrderNo, System.Globalization.CultureInfo.InvariantCulture) & "," & _
            Convert.ToString(oColumn.DetailWidth, System.Globalization.CultureInfo.InvariantCulture)

            sStatement = "INSERT INTO tblReportDetails VALUES(" & s & ")"

            moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sStatement)
            If moDatabase.ErrorMsg = "" Then
                bRetVal = True
            Else
                bRetVal = False
            End If

            Return bRetVal

        Catch ex As Exception
            moException.HandleException(ex)

        End Try

    End Function


    ''' <summary>
    ''' Returns True as soon as any section in moSections is visible. An empty collection, or one
    ''' where every section is hidden, gives False. After an exception the function also returns
    ''' False.
    ''' </summary>
    Private Function ValidateForVisibleSection() As Boolean
        Dim bSectionVisibleExists As Boolean

        Dim i As Integer

        Try
            bSectionVisibleExists = False

            For i = 0 To moSections.Count - 1
                If moSections(i).Visible = True Then
                    bSectionVisibleExists = True

                    ' Stops at the first visible section, since one is enough for the result.
                    Exit For
                End If
            Next
            Return bSectionVisibleExists


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Pairs a report's name with its type. The constructor sets both at once, and the properties
    ''' read or replace each value separately.
    ''' </summary>
    Public Structure structReportList
        Private sReportName As String
        Private sReportType As String

        Public Property ReportType() As String
            Get
                Return sReportType
            End Get
            Set(ByVal Value As String)
                sReportType = Value
            End Set
        End Property

        Public Property ReportName() As String
            Get
                Return sReportName
            End Get
            Set(ByVal Value As String)
                sReportName = Value
            End Set
        End Property

        'constructor to set values 
        Public Sub New(ByVal sName As String, ByVal sType As String)
            sReportName = sName
            sReportType = sType
        End Sub
    End Structure

    ''' <summary>
    '''     Temporary structure used to sort columns
    '''     details on their order.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure SortColumns
        ''' <summary>
        ''' Position of the column in its original list, kept so that the column can be found again
        ''' after sorting by ColOrder.
        ''' </summary>
        Private iColIndex As Integer
        ''' <summary>
        ''' Sort key taken from the column's order value. A Single allows fractional orders to fall
        ''' between whole ones.
        ''' </summary>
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

    ''' <summary>
    '''     Use to service call to show/update interface c/w current action.
    '''     Caller is responsible to show/update interface c/w status
    ''' </summary>
    ''' <param name="sStatus">Current Status to be updated on interface</param>
    ''' <remarks></remarks>
    Public Delegate Sub ShowStatusEventHandler(ByVal sStatus As String)






End Class
