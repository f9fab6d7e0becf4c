' Builds the page header of the preview document and saves a report definition to the database,
' with small helpers that turn alignments, locations and font flags into strings. SetPageHeader
' lays out a three-column RenderTable. Row 0 holds up to three logos placed by their alignment,
' and the date, page number, header text, user name and custom header rows follow in that order,
' each one row lower. It takes text formatting from GetRenderText and, once the table is attached,
' renders the extra header objects. AddReport gets a new id, validates the data, then runs every
' insert inside one transaction that is committed only if all of them succeed.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms
Imports PriroZo
Imports C1.C1Preview

Partial Public Class cReport

#Region "Class Variables"
    'Object's properties

    'Object variables
#End Region
#Region "Private Functions"
    ''' <summary>
    ''' Builds the header table and attaches it as moDocument's page header. Returns False if a font
    ''' cannot be produced, GetRenderText fails, an extra header object fails to render, or an
    ''' exception is thrown.
    ''' </summary>
    Private Function SetPageHeader() As Boolean
        'this routine will format the render text object

        'routine level variables
        Dim nLogoAlignment As Integer
        Dim oFont As Font
        Dim bSuccess As Boolean
        ' Set False by the logos, date, page number and header text; the table is attached only
        ' once it is False.
        Dim bIsPageHeaderEmpty As Boolean
        Dim oLineDef As New LineDef
        Dim oRTDate, oRTPageNo, oRTText As RenderText
        Dim oRenderImage As RenderImage
        Dim oTable As RenderTable
        Dim oCol As TableCol
        Dim oRow As TableRow
        Dim nLoop2 As Integer
        Dim nCol, nRow As Integer
        Dim sTime As String = ""
        Dim sDate As String = ""

        Try
            'change cursor
            Cursor.Current = Cursors.WaitCursor
            'show status
            Dim sMessage As String = GetLangString(404)  '"Setting page header..."
            ' The status text raised here and the wait cursor are both reset in Finally, whatever
            ' the outcome.
            RaiseEvent ShowStatus(sMessage)

            bSuccess = True

            'initialize variable
            bIsPageHeaderEmpty = True

            'create a new table for the page header
            oTable = New RenderTable(moDocument)
            oRTText = New RenderText(moDocument)

            'set sizing mode of table to fixed
            oTable.ColumnSizingMode = TableSizingModeEnum.Fixed
            ' Fixed sizing keeps the widths and heights assigned below instead of letting the
            ' table size them from content.
            oTable.RowSizingMode = TableSizingModeEnum.Fixed

            'set up the number of columns
            nCol = 0
            oCol = oTable.Cols.Item(nCol)

            'set width of the 1st column
            oTable.Cols.Item(0).Width = mnClientAreaWidth / 3
            nCol = nCol + 1
            oCol = oTable.Cols.Item(nCol)

            'set width of the 2nd column
            oTable.Cols.Item(1).Width = mnClientAreaWidth / 3
            nCol = nCol + 1
            oCol = oTable.Cols.Item(nCol)

            'the 3rd column will contain date
            oTable.Cols.Item(2).Width = mnClientAreaWidth / 3
            ' nRow has not been assigned yet, so it holds VB's default of 0 and the logos go in
            ' the first row.
            oRow = oTable.Rows.Item(nRow)

            'set logo no 1
            If moLogo1.FilePath <> "" And Dir(moLogo1.FilePath) <> "" Then
                oRenderImage = New RenderImage(moDocument)
                oRenderImage.Image = Image.FromFile(moLogo1.FilePath)
                oRenderImage.Height = moLogo1.Height
                oRenderImage.Width = moLogo1.Width

                ' The alignment picks both the column (left 0, centre 1, right 2) and the image's
                ' placement inside that cell; a value outside these three leaves nLogoAlignment
                ' unchanged, which is 0 for the first logo.
                Select Case moLogo1.Alignment
                    Case mCommonGlobals.Alignments.CenterAlign
                        nLogoAlignment = 1
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                    Case mCommonGlobals.Alignments.LeftAlign
                        nLogoAlignment = 0
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                    Case mCommonGlobals.Alignments.RightAlign
                        nLogoAlignment = 2
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                End Select

                oTable.Rows.Item(nRow).SizingMode = TableSizingModeEnum.Fixed
                ' The row is fixed height and takes the height of the last logo placed, so logos
                ' of height 40 then 60 leave it 60 high.
                oTable.Rows(nRow).Height = moLogo1.Height
                ' Logos are placed in the order logo 1, logo 2, customer logo, so a later logo
                ' with the same alignment takes over that cell.
                oTable.Cells(nRow, nLogoAlignment).RenderObject = oRenderImage
                bIsPageHeaderEmpty = False
            End If

            'set logo no 2
            If moLogo2.FilePath <> "" And Dir(moLogo2.FilePath) <> "" Then
                oRenderImage = New RenderImage(moDocument)
                oRenderImage.Image = Image.FromFile(moLogo2.FilePath)
                oRenderImage.Height = moLogo2.Height
                oRenderImage.Width = moLogo2.Width
                ' Right is kept only if the Alignment below matches none of the three cases.
                oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right

                Select Case moLogo2.Alignment
                    Case mCommonGlobals.Alignments.CenterAlign
                        nLogoAlignment = 1
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                    Case mCommonGlobals.Alignments.LeftAlign
                        nLogoAlignment = 0
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                    Case mCommonGlobals.Alignments.RightAlign
                        nLogoAlignment = 2
                        oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                End Select

                oTable.Rows.Item(nRow).SizingMode = TableSizingModeEnum.Fixed
                oTable.Rows(nRow).Height = moLogo2.Height
                oTable.Cells(nRow, nLogoAlignment).RenderObject = oRenderImage
                bIsPageHeaderEmpty = False
            End If

            'set customer logo
            If moCustLogo.FilePath IsNot Nothing Then
                If moCustLogo.FilePath <> "" And Dir(moCustLogo.FilePath) <> "" Then
                    oRenderImage = New RenderImage(moDocument)
                    oRenderImage.Image = Image.FromFile(moCustLogo.FilePath)
                    oRenderImage.Height = moCustLogo.Height
                    oRenderImage.Width = moCustLogo.Width
                    oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right

                    Select Case moCustLogo.Alignment
                        Case mCommonGlobals.Alignments.CenterAlign
                            nLogoAlignment = 1
                            oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                        Case mCommonGlobals.Alignments.LeftAlign
                            nLogoAlignment = 0
                            oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                        Case mCommonGlobals.Alignments.RightAlign
                            nLogoAlignment = 2
                            oRenderImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                    End Select

                    oTable.Rows.Item(nRow).SizingMode = TableSizingModeEnum.Fixed
                    oTable.Rows(nRow).Height = moCustLogo.Height
                    oTable.Cells(nRow, nLogoAlignment).RenderObject = oRenderImage
                    bIsPageHeaderEmpty = False
                End If
            End If

            'get the rendering font
            bSuccess = moPageHeader.Font.GetFont(oFont)

            'set date
            'Check for date Location
            If muDateLocation = mEnumerations.EnumDateLocation.Header Then
                oRTDate = New RenderText(moDocument)
                If mbDisplayTimeOnReport = False Then
                    oRTDate.Text = GetLangString(7) & " : " & Format(Now(), "Short Date")
                Else
                    sDate = Format(Now(), "Short Date")
                    sTime = Format(Now(), "Short Time")
                    oRTDate.Text = GetLangString(7) & " : " & sDate & " " & sTime
                End If

                If bSuccess Then 'if the font is handled successful then
                    oRTDate.Style.Font = oFont
                    oRTDate.Style.TextColor = moPageHeader.Color
                    oRTDate.Style.TextAlignHorz = AlignHorzEnum.Right 'justify to the most right side
                    ' The date goes one row below the logo row, in row 1 even when no logo was
                    ' placed.
                    nRow = nRow + 1
                    oRow = oTable.Rows.Item(nRow)
                    oTable.Cells(nRow, 2).Style.TextAlignHorz = AlignHorzEnum.Right
                    ' The cell gets its own right alignment, font and colour; only the text is
                    ' taken from oRTDate.
                    oTable.Cells(nRow, 2).Text = oRTDate.Text
                    oTable.Cells(nRow, 2).Style.Font = oFont
                    oTable.Cells(nRow, 2).Style.TextColor = moPageHeader.Color
                    bIsPageHeaderEmpty = False
                End If
            End If

            'get the rendering font
            bSuccess = moPageHeader.Font.GetFont(oFont)

            'set PageNumber
            If bSuccess Then
                If muPageNoLocation = mEnumerations.EnumPageNoLocation.Header Then
                    oRTPageNo = New RenderText(moDocument)
                    ' The bracketed PageNo tag is left in the text for C1 Preview to replace with
                    ' each page's number when it renders.
                    oRTPageNo.Text = GetLangString(401) & ":" & "[PageNo]"

                    If bSuccess Then
                        ' The page number sits one row below the date, or in row 1 when there is
                        ' no date row.
                        nRow = nRow + 1
                        oRTPageNo.Style.Font = oFont
                        oRTPageNo.Style.TextAlignHorz = AlignHorzEnum.Right
                        oRow = oTable.Rows.Item(nRow)
                        oTable.Cells(nRow, 2).Style.TextAlignHorz = AlignHorzEnum.Right
                        oTable.Cells(nRow, 2).Text = oRTPageNo.Text
                        oTable.Cells(nRow, 2).Style.Font = oFont
                        oTable.Cells(nRow, 2).Style.TextColor = moPageHeader.Color
                        bIsPageHeaderEmpty = False
                    End If
                End If
            End If

            'get header text
            If bSuccess Then
                If moPageHeader.Text <> "" Then
                    ' GetRenderText replaces oRTText, through its argument, with a new object
                    ' holding moPageHeader's text; a False result, meaning no font, ends the
                    ' remaining rows.
                    bSuccess = GetRenderText(oRTText, moPageHeader)

                    If bSuccess Then
                        nRow = nRow + 1
                        oRow = oTable.Rows.Item(nRow)
                        ' Auto sizing lets this row grow to fit wrapped text, while the logo row
                        ' keeps its fixed height.
                        oTable.Rows(nRow).SizingMode = TableSizingModeEnum.Auto
                        ' Spanning all three columns gives the header text the full client width,
                        ' unlike the date and page number, which sit in column 2.
                        oTable.Rows.Item(nRow).Item(0).SpanCols = 3
                        oTable.Rows.Item(nRow).Item(0).Text = oRTText.Text
                        oTable.Rows.Item(nRow).Item(0).Style.Font = oFont
                        oTable.Rows.Item(nRow).Item(0).Style.TextColor = moPageHeader.Color
                        ' An alignment outside these three leaves the cell's default horizontal
                        ' alignment.
                        Select Case moPageHeader.Align
                            Case mCommonGlobals.Alignments.CenterAlign
                                oTable.Rows(nRow).Item(0).Style.TextAlignHorz = AlignHorzEnum.Center
                            Case mCommonGlobals.Alignments.RightAlign
                                oTable.Rows(nRow).Item(0).Style.TextAlignHorz = AlignHorzEnum.Right
                            Case mCommonGlobals.Alignments.LeftAlign
                                oTable.Rows(nRow).Item(0).Style.TextAlignHorz = AlignHorzEnum.Left
                        End Select
                        bIsPageHeaderEmpty = False
                    End If
                End If
            End If

            'set user name
            If bSuccess Then
                If msUserName <> "" Then
                    oRTText = New RenderText(moDocument)
                    oRTText.Text = msUserName
                    bSuccess = True

                    If bSuccess Then
                        nRow = nRow + 1
                        oRow = oTable.Rows.Item(nRow)
                        oTable.Rows(nRow).SizingMode = TableSizingModeEnum.Auto
                        oTable.Rows.Item(nRow).Item(0).SpanCols = 3
                        ' The user name is prefixed with language string 82 and is always
                        ' left-aligned.
                        oTable.Rows.Item(nRow).Item(0).Text = GetLangString(82) & ": " & oRTText.Text
                        oTable.Rows.Item(nRow).Item(0).Style.Font = oFont
                        oTable.Rows.Item(nRow).Item(0).Style.TextColor = moPageHeader.Color
                        oTable.Rows(nRow).Item(0).Style.TextAlignHorz = AlignHorzEnum.Left
                    End If
                End If
            End If

            'get custom header
            If bSuccess Then
                If msCustHeader <> "" Then
                    oRTText = New RenderText(moDocument)
                    oRTText.Text = msCustHeader
                    bSuccess = True

                    If bSuccess Then
                        nRow = nRow + 1
                        oRow = oTable.Rows.Item(nRow)
                        oTable.Rows(nRow).SizingMode = TableSizingModeEnum.Auto
                        oTable.Rows.Item(nRow).Item(0).SpanCols = 3
                        ' The custom header text goes in unchanged and left-aligned, one row below
                        ' the user name row when both are present.
                        oTable.Rows.Item(nRow).Item(0).Text = oRTText.Text
                        oTable.Rows.Item(nRow).Item(0).Style.Font = oFont
                        oTable.Rows.Item(nRow).Item(0).Style.TextColor = moPageHeader.Color
                        oTable.Rows(nRow).Item(0).Style.TextAlignHorz = AlignHorzEnum.Left
                    End If
                End If
            End If

            If bSuccess = True Then
                If bIsPageHeaderEmpty = False Then
                    ' Borders are cleared on both the table style and the cell style so the header
                    ' has no grid lines; the page header then takes the table's height.
                    ClearStyleBorders(oTable.Style)
                    ClearStyleBorders(oTable.CellStyle)
                    moDocument.PageLayout.PageHeader = oTable
                    moDocument.PageLayout.PageHeader.Height = oTable.Height
                End If

                ' Extra header objects are rendered only after the table is attached, in list
                ' order, stopping at the first one that fails; that failure becomes the method's
                ' result.
                For nLoop2 = 0 To moPageHeaderRenderObjects.Count - 1
                    bSuccess = RenderObject(moPageHeaderRenderObjects(nLoop2))
                    If bSuccess = False Then
                        Exit For
                    End If
                Next
                ' Two line breaks are rendered after the extra objects, and the result of that
                ' call is not checked.
                oRTText = New RenderText(moDocument)
                oRTText.Text = vbCrLf & vbCrLf
                RenderObject(oRTText)
            Else
                oTable = Nothing
            End If

        Catch err As Exception

            bSuccess = False
            ' Language string 405 is the error text; language string 308 is appended when the
            ' exception handler writes to a log.
            msErrorMsg = GetLangString(405) '"Failure while setting page header."

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(err)

        Finally
            ' clear the status bar
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default
            ' Assigned in Finally so the result is returned whether the body finished or threw.
            SetPageHeader = bSuccess
        End Try

    End Function


    ''' <summary>
    ''' Scales the LineSpacing of the table's style according to uLineSpacing, and Default leaves it
    ''' unchanged. Custom replaces it with nCustomSpacing*100, so 1.5 gives 150; Double, Half and
    ''' OneAndHalf multiply the current value, so 100 becomes 200, 50 or 150.
    ''' </summary>
    Private Function SetLineSpacing(ByRef oTable As RenderTable, _
        ByVal uLineSpacing As mEnumerations.EnumLineSpacing, _
        ByVal nCustomSpacing As Single) As Boolean
        Dim bSuccess As Boolean

        Try

            'change cursor
            Cursor.Current = Cursors.WaitCursor
            'show status
            Dim sMessage As String = GetLangString(407) '"Setting line spacing..."
            RaiseEvent ShowStatus(sMessage)

            With oTable
                Select Case uLineSpacing
                    Case mEnumerations.EnumLineSpacing.Spacing_Default

                    Case mEnumerations.EnumLineSpacing.Spacing_Custom
                        .Style.LineSpacing = nCustomSpacing * 100

                    Case mEnumerations.EnumLineSpacing.Spacing_Double
                        .Style.LineSpacing = .Style.LineSpacing * 2

                    Case mEnumerations.EnumLineSpacing.Spacing_Half
                        .Style.LineSpacing = .Style.LineSpacing / 2

                    Case mEnumerations.EnumLineSpacing.Spacing_OneAndHalf
                        .Style.LineSpacing = .Style.LineSpacing * 1.5
                End Select
            End With
            bSuccess = True

        Catch err As Exception

            bSuccess = False
            msErrorMsg = GetLangString(408) '"Failure while setting line spacing."

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(err)

        Finally
            ' clear the status bar
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default
            SetLineSpacing = bSuccess
        End Try

    End Function


    ''' <summary>
    ''' Puts a new RenderText in oRenderText carrying oText's text, font, colour and alignment.
    ''' Returns False, leaving an empty new object, when oText's font cannot be produced; unlike the
    ''' other routines here it raises no status message.
    ''' </summary>
    Private Function GetRenderText(ByRef oRenderText As RenderText, ByVal oText As cTextElement) As Boolean
        'this routine will format the render text object

        'routine level variables
        Dim oFont As Font
        Dim bSuccess As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor
            bSuccess = True

            ' The caller's reference is replaced rather than modified, so an object passed in
            ' keeps its old contents.
            oRenderText = New RenderText(moDocument)
            If oText.Font.GetFont(oFont) Then
                With oRenderText
                    .Text = oText.Text
                    .Style.Font = oFont
                    .Style.TextColor = oText.Color
                    Select Case oText.Align
                        Case mCommonGlobals.Alignments.CenterAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Center
                        Case mCommonGlobals.Alignments.LeftAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Left
                        Case mCommonGlobals.Alignments.RightAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Right
                    End Select
                End With
            Else
                bSuccess = False
            End If

        Catch err As Exception

            bSuccess = False
            msErrorMsg = GetLangString(403) '"Failure while getting text."

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(err)

        Finally
            Cursor.Current = Cursors.Default
            GetRenderText = bSuccess
        End Try

    End Function


    'V2 code
    Public Function AddReport() As Boolean
        'add the specified report
        'and all lines and columns (using current id)

        'routine level variables
        Dim bInTrans As Boolean
        ' Stays False unless the inserts run, so AddReport returns False when no new id is
        ' obtained, validation fails or the connection cannot be opened; after an exception the
        ' function's default of False is returned.
        Dim bSuccess As Boolean
        Dim bOK As Boolean
        Dim nRow As Integer
        Dim nCol As Integer
        Dim lNewID As Long

        Try

            'change cursor
            Cursor.Current = Cursors.WaitCursor

            'show status
            Dim sMessage As String = GetLangString(352) 'Adding Template... 
            RaiseEvent ShowStatus(sMessage)

            ' get the new report1id and database
            If GetNewReportId(lNewID) Then

                'set report1id to new value
                mbMasterTemplate = True
                ' mbMasterTemplate and mlReportId keep these values even if validation later
                ' fails; InsertIntoTable_ReportName reads mlReportId, so the assignment must come
                ' first.
                mlReportId = lNewID

                'test data is ok to be written
                bOK = ValidateReportSave()

                If bOK Then

                    'open the database
                    If moDatabase.OpenConnection Then

                        'begin the transaction
                        moDatabase.BeginTrans()
                        ' Every insert below runs inside this one transaction.
                        bInTrans = True

                        'add records to tblReportName
                        bSuccess = InsertIntoTable_ReportName()

                        'then if ok add records to tblGenMaster
                        If bSuccess Then
                            bSuccess = InsertIntoTable_General()

                            'then if ok add records to tblReportSection
                            If bSuccess Then
                                ' Each section is inserted before its columns, which are linked to
                                ' it through the section's Id; the first failed insert exits both
                                ' loops.
                                For nRow = 0 To moSections.Count - 1
                                    bSuccess = InsertIntoTable_Sections(moSections(nRow))

                                    'then if ok add records to tblReportDetails
                                    If bSuccess Then
                                        For nCol = 0 To moSections(nRow).Columns.Count - 1
                                            bSuccess = InsertIntoTable_ReportDetails(moSections(nRow).Columns(nCol), moSections(nRow).Id)
                                            If Not bSuccess Then Exit For
                                        Next nCol
                                    End If
                                    If Not bSuccess Then Exit For
                                Next nRow
                            End If
                        End If

                        'end the transaction, undoing every insert if one failed
                        bInTrans = False
                        ' The transaction is committed only when every insert succeeded; otherwise
                        ' it is rolled back so no partial report stays in the database.
                        If bSuccess Then
                            moDatabase.CommitTrans()
                        Else
                            moDatabase.RollbackTrans()
                        End If

                        'close the database
                        moDatabase.CloseConnection()
                    End If
                End If
            End If

            AddReport = bSuccess

        Catch err As Exception

            moException.HandleException(err)

        End Try

    End Function

    ''' <summary>
    ''' Maps an alignment to "Center", "Left" or "Right"; any other value gives an empty string.
    ''' </summary>
    Private Function GetAlignInStringFormat(ByVal uAlign As mCommonGlobals.Alignments) As String
        'This function will take an alignment enumeration type
        'it will translate to String and return the value back

        'routine level variables
        Dim sResult As String

        Try
            sResult = ""
            Dim sCenter As String = ""
            Select Case uAlign
                Case mCommonGlobals.Alignments.CenterAlign
                    sCenter = "Center"
                Case mCommonGlobals.Alignments.LeftAlign
                    sCenter = "Left"
                Case mCommonGlobals.Alignments.RightAlign
                    sCenter = "Right"
            End Select
            sResult = sCenter
        Catch err As Exception
            moException.HandleException(err)
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Gives the localized label for a date location: language string 48 for Header, 282 for None,
    ''' and an empty string for any other value. The labels are fetched before the Try block.
    ''' </summary>
    Private Function GetLocationInStringFormat(ByVal uLocation As mEnumerations.EnumDateLocation) As String
        'this functino will take a location type
        'it will translate to string and return the value back
        Dim sResult As String = ""


        Dim sNone As String = GetLangString(282) '"None"
        Dim sHeader As String = GetLangString(48)  '"Header"

        Try

            'routine level variables

            Dim sReturnValue As String = ""

            Select Case uLocation

                Case mEnumerations.EnumDateLocation.Header
                    sReturnValue = sHeader

                Case mEnumerations.EnumDateLocation.None
                    sReturnValue = sNone

            End Select

            sResult = sReturnValue

        Catch err As Exception
            moException.HandleException(err)
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Page-number version of the lookup above, which also maps Footer to language string 49.
    ''' </summary>
    Private Function GetLocationInStringFormat(ByVal uLocatoion As mEnumerations.EnumPageNoLocation) As String
        'this functino will take a location type
        'it will translate to string and return the value back
        Dim sResult As String = ""


        Dim sNone As String = GetLangString(282) '"None"
        Dim sHeader As String = GetLangString(48)  ' "Header"
        Dim sFooter As String = GetLangString(49)  '"Footer"

        Try

            'routine level variables

            Dim sReturnValue As String = ""

            Select Case uLocatoion

                Case mEnumerations.EnumPageNoLocation.Footer
                    sReturnValue = sFooter

                Case mEnumerations.EnumPageNoLocation.Header
                    sReturnValue = sHeader

                Case mEnumerations.EnumPageNoLocation.None
                    sReturnValue = sNone

            End Select

            sResult = sReturnValue

        Catch err As Exception
            moException.HandleException(err)
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Maps a report position to a two-letter code (PH, PF, RH, RF, RD); Notset and any unmatched
    ''' value give an empty string.
    ''' </summary>
    Private Function GetLocationInStringFormat(ByVal uLocation As mEnumerations.EnumPosOnReport) As String
        'this functino will take a location type
        'it will translate to string and return the value back
        Dim sResult As String = ""


        Dim sNone As String = GetLangString(295) '"Not Set"

        Try

            'routine level variables

            Dim sReturnValue As String = ""

            Select Case uLocation

                Case mEnumerations.EnumPosOnReport.Notset

                Case mEnumerations.EnumPosOnReport.PageFooter
                    sReturnValue = "PF"

                Case mEnumerations.EnumPosOnReport.PageHeader
                    sReturnValue = "PH"

                Case mEnumerations.EnumPosOnReport.ReportDetail
                    sReturnValue = "RD"

                Case mEnumerations.EnumPosOnReport.ReportFooter
                    sReturnValue = "RF"

                Case mEnumerations.EnumPosOnReport.ReportHeader
                    sReturnValue = "RH"

            End Select

            sResult = sReturnValue

        Catch err As Exception
            moException.HandleException(err)
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Sets each flag to "Y" or "N" from oFont's Bold and Italic, so a bold, non-italic font gives
    ''' sBold "Y" and sItalic "N". Both are reset to "N" first, so a value passed in by the caller
    ''' is never left behind.
    ''' </summary>
    Private Sub GetFontStyle(ByVal oFont As cFont, ByRef sBold As String, ByRef sItalic As String)
        'this routine will test the two items and set both (or either)
        'to true if required

        'routine level variables

        Try

            sBold = "N"
            sItalic = "N"
            If oFont.Bold = True And oFont.Italic = True Then
                sBold = "Y"
                sItalic = "Y"
            ElseIf oFont.Bold = True Then
                sBold = "Y"
            ElseIf oFont.Italic = True Then
                sItalic = "Y"
            End If

        Catch err As Exception
            moException.HandleException(err)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one row into tblReportName, matching values to columns by position rather than by
    ''' column name.
    ''' </summary>
    Private Function InsertIntoTable_ReportName() As Boolean
        'this insert record adds the id and name to the tblReportName
        '插入到表报中的Id和名称

        'routine level variables
        Dim bSuccess As Boolean
        Dim sFieldNames As String
        Dim sSQL As String
        Dim bOK As Boolean

        Try
            ' The values are mlReportId unquoted, then the quoted report name, application name
            ' and report type, and two "Y" values; their order must match the table's column
            ' order.
            sFieldNames = mlReportId & "," & moGlobalGen.QuotedString(msReportName, False) & "," & moGlobalGen.QuotedString(msApplicationName, False) & "," & moGlobalGen.QuotedString(msReportType, False) & "," & moGlobalGen.QuotedString("Y", False) & "," & moGlobalGen.QuotedString("Y", False)
            sSQL = "INSERT INTO tblReportName VALUES (" & sFieldNames & ")"
            moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
            ' Success is judged by moDatabase.ErrorMsg being empty after the query runs; an
            ' exception also leaves bOK False.
            If moDatabase.ErrorMsg = "" Then
                bSuccess = True
            End If
            bOK = bSuccess

        Catch err As Exception
            moException.HandleException(err)
        End Try

        Return bOK

    End Function

#End Region

End Class
