Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports PriroZo
Imports C1.C1Preview
Imports System.Data.SqlClient
Imports PriroZo.mCommonGlobals
Imports MivoNor.mEnumerations

Partial Public Class cReport

    ''' <summary>
    ''' Builds the page header as a three-column RenderTable and attaches it to moDocument's page
    ''' layout, then renders any extra objects listed in moPageHeaderRenderObjects. Rows fill from
    ''' the top: logos go in row 0, then the date, page number, header text, user name and customer
    ''' name, each taking the next row only when it applies. The return value holds the result of
    ''' the latest font or text step. Once a step fails, every later step is skipped and no header
    ''' is attached.
    ''' </summary>
    Private Function SetPageHeader() As Boolean
        Dim oPageHeaderTable As RenderTable
        Dim oText As RenderText
        Dim oPgmRenderText As RenderText
        Dim oMyFont As Font
        Dim oImage As C1.C1Preview.RenderImage
        Dim lCurCol As Integer
        Dim lAlignGrid As Integer
        Dim lCurRow As Integer
        Dim oColumn As C1.C1Preview.TableCol
        Dim oRow As C1.C1Preview.TableRow
        Dim oLineDef As New C1.C1Preview.LineDef
        Dim lLoop As Integer
        ' bIsEmpty stays True until a row gets content. If it is still True at the end, the table
        ' is not attached to the document.
        Dim bIsEmpty As Boolean
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(404)
            RaiseEvent ShowStatus(sMsg)
            ' The status text raised here stays up until the Finally block clears it, on success
            ' and on failure alike.
            SetPageHeader = True

            'Set default page header height, margins are still the same so doesn't need reset
            bIsEmpty = True

            oPageHeaderTable = New RenderTable(moDocument)
            oPgmRenderText = New RenderText(moDocument)

            oPageHeaderTable.ColumnSizingMode = TableSizingModeEnum.Fixed
            oPageHeaderTable.RowSizingMode = TableSizingModeEnum.Fixed

            lCurCol = 0

            '-- Row 1 Has two columns, the first column has the
            '-- report name or the cust logo
            oColumn = oPageHeaderTable.Cols(lCurCol)
            ' Each column takes a third of mnClientAreaWidth. For example, a width of 7.5 gives
            ' three columns of 2.5 each. Index 0 is the left column, 1 the centre and 2 the right;
            ' the logo alignments below map onto these indexes.
            oPageHeaderTable.Cols(0).Width = CDbl(mnClientAreaWidth / 3)
            lCurCol = lCurCol + 1

            oColumn = oPageHeaderTable.Cols(lCurCol)
            oPageHeaderTable.Cols(1).Width = CDbl(mnClientAreaWidth / 3)
            lCurCol = lCurCol + 1

            oColumn = oPageHeaderTable.Cols(lCurCol)
            oPageHeaderTable.Cols(2).Width = CDbl(mnClientAreaWidth / 3)

            'We are setting the rows of the grid here
            oRow = oPageHeaderTable.Rows(lCurRow)

            ' Add the logos first
            If moLogo1.FilePath <> "" And Dir(moLogo1.FilePath, FileAttribute.Normal) <> "" Then

                ' lCurRow has not been assigned yet, so it is 0 and every logo goes into row 0. A
                ' logo is used only when its path is not empty and Dir finds the file. If the file
                ' cannot be loaded as an image, FromFile throws and the whole header fails through
                ' the Catch.
                oImage = New RenderImage(moDocument)
                oImage.Image = System.Drawing.Image.FromFile(moLogo1.FilePath)
                oImage.Height = moLogo1.Height
                oImage.Width = moLogo1.Width
                ' The alignment chooses the column: left gives 0, centre 1 and right 2. A value
                ' outside these three leaves lAlignGrid as it was (0 for the first logo) and
                ' leaves the image alignment at its default.
                Select Case moLogo1.Alignment
                    Case Alignments.CenterAlign
                        lAlignGrid = 1
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                    Case Alignments.LeftAlign
                        lAlignGrid = 0
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                    Case Alignments.RightAlign
                        lAlignGrid = 2
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                End Select

                oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Fixed
                oPageHeaderTable.Rows(lCurRow).Height = moLogo1.Height
                ' When two logos share an alignment, the later one replaces the earlier one in
                ' that cell. Row 0 always takes the height of the last logo placed. For example,
                ' logo 1 with height 1 followed by a customer logo with height 0.8 leaves the row
                ' at 0.8.
                oPageHeaderTable.Cells(lCurRow, lAlignGrid).RenderObject = oImage
                bIsEmpty = False
            End If

            If moLogo2.FilePath <> "" And Dir(moLogo2.FilePath, FileAttribute.Normal) <> "" Then

                oImage = New RenderImage(moDocument)
                oImage.Image = System.Drawing.Image.FromFile(moLogo2.FilePath)
                oImage.Height = moLogo2.Height
                oImage.Width = moLogo2.Width
                ' This Right alignment stays in effect only when Alignment matches none of the
                ' cases below. The column still comes from lAlignGrid, which keeps its earlier
                ' value in that case.
                oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right

                Select Case moLogo2.Alignment
                    Case Alignments.CenterAlign
                        lAlignGrid = 1
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                    Case Alignments.LeftAlign
                        lAlignGrid = 0
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                    Case Alignments.RightAlign
                        lAlignGrid = 2
                        oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                End Select

                oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Fixed
                oPageHeaderTable.Rows(lCurRow).Height = moLogo2.Height
                oPageHeaderTable.Cells(lCurRow, lAlignGrid).RenderObject = oImage
                bIsEmpty = False
            End If

            ' A path of Nothing skips the customer logo before the string comparison and the Dir
            ' check run.
            If Not moCustLogo.FilePath Is Nothing Then
                If moCustLogo.FilePath <> "" And Dir(moCustLogo.FilePath, vbNormal) <> "" Then

                    oImage = New RenderImage(moDocument)
                    oImage.Image = System.Drawing.Image.FromFile(moCustLogo.FilePath)
                    oImage.Height = moCustLogo.Height
                    oImage.Width = moCustLogo.Width
                    oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right

                    Select Case moCustLogo.Alignment
                        Case Alignments.CenterAlign
                            lAlignGrid = 1
                            oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                        Case Alignments.LeftAlign
                            lAlignGrid = 0
                            oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                        Case Alignments.RightAlign
                            lAlignGrid = 2
                            oImage.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                    End Select
                    oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Fixed
                    oPageHeaderTable.Rows(lCurRow).Height = moCustLogo.Height

                    oPageHeaderTable.Cells(lCurRow, lAlignGrid).RenderObject = oImage
                    bIsEmpty = False
                End If
            End If


            ' GetFont's Boolean result becomes the running result, and oMyFont is the font used by
            ' every text row below. If this call fails, the date is skipped, but the second call
            ' further down tries again before the page number.
            SetPageHeader = moPageHeader.Font.GetFont(oMyFont)

            'Page date
            If muDateLocation = EnumDateLocation.Header Then
                oText = New RenderText(moDocument)
                ' The date is formatted once, when the header is built, as today's date in the
                ' short date format. Every page shows that same value.
                oText.Text = GetLangString(7) & " : " & Format(Now, "Short Date")
                If SetPageHeader = True Then
                    oText.Style.Font = oMyFont
                    oText.Style.TextColor = moPageHeader.Color
                    oText.Style.TextAlignHorz = AlignHorzEnum.Right

                    ' lCurRow is increased before it is used, so the first text row is row 1 even
                    ' when there are no logos. In that case row 0 stays empty.
                    lCurRow = lCurRow + 1
                    oRow = oPageHeaderTable.Rows(lCurRow)
                    ' The date and the page number go only in the right-hand column, index 2, and
                    ' are right-aligned there.
                    oPageHeaderTable.Cells(lCurRow, 2).Style.TextAlignHorz = AlignHorzEnum.Right
                    oPageHeaderTable.Cells(lCurRow, 2).Text = oText.Text
                    oPageHeaderTable.Cells(lCurRow, 2).Style.Font = oMyFont
                    oPageHeaderTable.Cells(lCurRow, 2).Style.TextColor = moPageHeader.Color

                    bIsEmpty = False
                End If
            End If

            SetPageHeader = moPageHeader.Font.GetFont(oMyFont)

            If SetPageHeader = True Then
                'Page Number
                If muPageNoLocation = EnumPageNoLocation.Header Then
                    oText = New RenderText(moDocument)
                    ' "[PageNo]" is a C1 preview tag that the engine replaces with the current
                    ' page number while rendering. This lets a single header table show the
                    ' correct number on every page.
                    oText.Text = GetLangString(401) & ":" & "[PageNo]"

                    If SetPageHeader = True Then
                        lCurRow = lCurRow + 1
                        oText.Style.Font = oMyFont
                        oText.Style.TextAlignHorz = AlignHorzEnum.Right

                        oRow = oPageHeaderTable.Rows(lCurRow)
                        oPageHeaderTable.Cells(lCurRow, 2).Style.TextAlignHorz = AlignHorzEnum.Right
                        oPageHeaderTable.Cells(lCurRow, 2).Text() = oText.Text
                        oPageHeaderTable.Cells(lCurRow, 2).Style.Font = oMyFont
                        oPageHeaderTable.Cells(lCurRow, 2).Style.TextColor = moPageHeader.Color

                        bIsEmpty = False
                    End If
                End If
            End If

            If SetPageHeader = True Then
                'Page Header
                If moPageHeader.Text <> "" Then
                    ' Only the Text of the RenderText from GetRenderText is used here. The cell
                    ' takes oMyFont, moPageHeader.Color and the alignment set below. If
                    ' GetRenderText fails, for example because its font cannot be obtained, this
                    ' row and all later rows are skipped.
                    SetPageHeader = GetRenderText(oText, moPageHeader)
                    If SetPageHeader = True Then
                        lCurRow = lCurRow + 1
                        oRow = oPageHeaderTable.Rows(lCurRow)
                        ' Auto sizing lets the height of this row follow its content, unlike the
                        ' fixed-height logo row.
                        oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Auto
                        ' SpanCols = 3 stretches the row's first cell across all three columns, so
                        ' the text is aligned against the full client width rather than one third
                        ' of it.
                        oPageHeaderTable.Rows(lCurRow)(0).SpanCols = 3
                        oPageHeaderTable.Rows(lCurRow)(0).Text = oText.Text
                        oPageHeaderTable.Rows(lCurRow)(0).Style.Font = oMyFont
                        oPageHeaderTable.Rows(lCurRow)(0).Style.TextColor = moPageHeader.Color
                        Select Case moPageHeader.Align
                            Case Alignments.CenterAlign
                                oPageHeaderTable.Rows(lCurRow)(0).Style.TextAlignHorz = AlignHorzEnum.Center
                            Case Alignments.RightAlign
                                oPageHeaderTable.Rows(lCurRow)(0).Style.TextAlignHorz = AlignHorzEnum.Right
                            Case Alignments.LeftAlign
                                oPageHeaderTable.Rows(lCurRow)(0).Style.TextAlignHorz = AlignHorzEnum.Left
                        End Select

                        bIsEmpty = False
                    End If
                End If
            End If

            If SetPageHeader = True Then
                'Program Username
                If msUserName <> "" Then
                    oPgmRenderText = New RenderText(moDocument)

                    oPgmRenderText.Text = msUserName

                    SetPageHeader = True
                    If SetPageHeader = True Then
                        ' The user name row is labelled with language string 82 and left-aligned
                        ' across the full width. Unlike the rows above, it does not clear
                        ' bIsEmpty. So a header holding only the user name and the customer name
                        ' is not attached.
                        lCurRow = lCurRow + 1
                        oRow = oPageHeaderTable.Rows(lCurRow)
                        oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Auto
                        oPageHeaderTable.Rows(lCurRow)(0).SpanCols = 3
                        oPageHeaderTable.Rows(lCurRow)(0).Text = GetLangString(82) & ": " & oPgmRenderText.Text
                        oPageHeaderTable.Rows(lCurRow)(0).Style.Font = oMyFont
                        oPageHeaderTable.Rows(lCurRow)(0).Style.TextColor = moPageHeader.Color
                        oPageHeaderTable.Rows(lCurRow)(0).Style.TextAlignHorz = AlignHorzEnum.Left
                    End If
                End If
            End If


            If SetPageHeader = True Then
                'Customer Name
                If msCustHeader <> "" Then
                    oPgmRenderText = New RenderText(moDocument)

                    oPgmRenderText.Text = msCustHeader

                    SetPageHeader = True
                    If SetPageHeader = True Then
                        ' The customer name row has the same layout as the user name row but no
                        ' label, and it does not clear bIsEmpty either.
                        lCurRow = lCurRow + 1
                        oRow = oPageHeaderTable.Rows(lCurRow)
                        oPageHeaderTable.Rows(lCurRow).SizingMode = TableSizingModeEnum.Auto
                        oPageHeaderTable.Rows(lCurRow)(0).SpanCols = 3
                        oPageHeaderTable.Rows(lCurRow)(0).Text = oPgmRenderText.Text
                        oPageHeaderTable.Rows(lCurRow)(0).Style.Font = oMyFont
                        oPageHeaderTable.Rows(lCurRow)(0).Style.TextColor = moPageHeader.Color
                        oPageHeaderTable.Rows(lCurRow)(0).Style.TextAlignHorz = AlignHorzEnum.Left
                    End If
                End If
            End If

            If SetPageHeader = True Then
                If bIsEmpty = False Then
                    ' ClearStyleBorders is applied to both the table style and the default cell
                    ' style before the table becomes the page header.
                    ClearStyleBorders(oPageHeaderTable.Style)
                    ClearStyleBorders(oPageHeaderTable.CellStyle)

                    moDocument.PageLayout.PageHeader = oPageHeaderTable
                    ' The height of the layout's page header is copied from the table, so the
                    ' space reserved at the top of each page matches the rows built above.
                    moDocument.PageLayout.PageHeader.Height = oPageHeaderTable.Height
                End If

                ' Extra page-header objects are rendered in list order through RenderObject. The
                ' first one that returns False stops the loop and makes the function return False,
                ' but the table attached above stays attached.
                For lLoop = 0 To moPageHeaderRenderObjects.Count - 1
                    SetPageHeader = RenderObject(moPageHeaderRenderObjects(lLoop))
                    If SetPageHeader = False Then Exit For
                Next lLoop

                '-- Set the first section top padding
                oText = New RenderText(moDocument)
                oText.Text = vbNewLine & vbNewLine
                RenderObject(oText)
            Else
                ' When an earlier step failed, nothing is attached or rendered, and the function
                ' returns False.
                oPageHeaderTable = Nothing
            End If

            ' Exit Function still runs the Finally block, which clears the status text and
            ' restores the cursor.
            Exit Function

        Catch ex As Exception
            ' Any exception ends here, for example an image file that cannot be loaded. The result
            ' is False, and msErrorMsg is replaced with language string 405, with string 308
            ' appended when WriteToLog is set.
            SetPageHeader = False
            msErrorMsg = GetLangString(405)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Adjusts the LineSpacing of oTable's own style to match a section's line-spacing setting.
    ''' Spacing_Default leaves the style unchanged. Values outside the listed cases also leave it
    ''' unchanged.
    ''' </summary>
    Private Function SetLineSpacing(ByRef oTable As RenderTable, _
                                    ByVal uLineSpacing As EnumLineSpacing, _
                                    ByVal nCustomSpacing As Single _
                                    ) As Boolean
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(407)
            RaiseEvent ShowStatus(sMsg)

            With oTable
                Select Case uLineSpacing
                    Case EnumLineSpacing.Spacing_Default
                    Case EnumLineSpacing.Spacing_Custom
                        ' The custom value is scaled by 100. For example, 1.5 becomes 150, the
                        ' same scale as the current value that the other cases multiply.
                        .Style.LineSpacing = nCustomSpacing * 100
                    Case EnumLineSpacing.Spacing_Double
                        ' The Double, Half and OneAndHalf cases scale the current value rather
                        ' than setting a fixed one. Calling this twice therefore compounds: 100
                        ' becomes 200 with Double, then 400 with a second Double.
                        .Style.LineSpacing = .Style.LineSpacing * 2
                    Case EnumLineSpacing.Spacing_Half
                        .Style.LineSpacing = .Style.LineSpacing / 2
                    Case EnumLineSpacing.Spacing_OneAndHalf
                        .Style.LineSpacing = .Style.LineSpacing * 1.5
                End Select
            End With

            SetLineSpacing = True

        Catch ex As Exception
            SetLineSpacing = False
            msErrorMsg = GetLangString(408)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' oRenderText is always replaced with a new RenderText. When the font cannot be obtained, that
    ''' object keeps no text or style and the result is False. An unrecognised alignment leaves the
    ''' default. Unlike the other methods here, this one raises no ShowStatus, so the caller's
    ''' status text stays on screen.
    ''' </summary>
    Private Function GetRenderText(ByRef oRenderText As RenderText, _
                                   ByVal oText As cTextElement) As Boolean
        Dim oFont As Font

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            GetRenderText = True

            oRenderText = New RenderText(moDocument)

            If oText.Font.GetFont(oFont) Then
                With oRenderText
                    .Text = oText.Text
                    .Style.Font = oFont
                    .Style.TextColor = oText.Color
                    Select Case oText.Align
                        Case Alignments.CenterAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Center
                        Case Alignments.LeftAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Left
                        Case Alignments.RightAlign
                            .Style.TextAlignHorz = AlignHorzEnum.Right
                    End Select
                End With
            Else
                GetRenderText = False
            End If

        Catch ex As Exception
            GetRenderText = False
            msErrorMsg = GetLangString(403)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function


    ' This function will try to add a new report by calling the other
    ' set and add routines.  If the report does not exist, this
    ' routine will insert all the report information into the database
    Public Function AddReport() As Boolean
        ' Saves the report under a newly obtained id in one transaction: first the report name,
        ' then the general attributes, then each section followed by its columns. The result is
        ' False when no id is obtained, when validation fails, when the connection does not open
        ' or when any insert fails. Exceptions are passed to HandleException and also give False.
        Dim lReportId As Long
        Dim bOK As Boolean
        Dim bInTrans As Boolean
        Dim bContinue As Boolean
        Dim lSection As Integer
        Dim lRptDetail As Integer
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(352)
            RaiseEvent ShowStatus(sMsg)

            'Get the new report id
            'Only continue if we can get a new report ID
            If GetNewReportId(lReportId) Then
                'Set the report id
                mbMasterTemplate = True

                ' mbMasterTemplate and mlReportId are set before validation and keep these values
                ' even when validation or the save fails. InsertIntoTable_ReportName reads
                ' mlReportId.
                mlReportId = lReportId

                'Validation should take place first before making any changes to db
                bContinue = ValidateReportSave()
                If bContinue Then
                    If moDatabase.OpenConnection = True Then
                        ' The transaction is started only after the connection opens. It ends in
                        ' either CommitTrans or RollbackTrans below.
                        moDatabase.BeginTrans()

                        bInTrans = True

                        bOK = InsertIntoTable_ReportName()

                        If bOK = True Then
                            'Insert report attributes
                            bOK = InsertIntoTable_General()
                        End If

                        If bOK = True Then
                            'Loop through the report settings and save
                            For lSection = 0 To moSections.Count - 1
                                ' Each section row is inserted before its columns, and every
                                ' column is given that section's Id. The first failure leaves both
                                ' loops with bOK False. The rollback then also discards the report
                                ' name row and the general rows already written.
                                bOK = InsertIntoTable_Sections(moSections(lSection))

                                If bOK = True Then
                                    For lRptDetail = 0 To moSections(lSection).Columns.Count - 1
                                        bOK = InsertIntoTable_ReportDetails(moSections(lSection).Columns(lRptDetail), moSections(lSection).Id)
                                        If Not bOK Then Exit For
                                    Next lRptDetail
                                End If
                                If Not bOK Then Exit For
                            Next lSection
                        End If

                        bInTrans = False

                        ' The commit happens only when every insert succeeded. Any failure rolls
                        ' back the whole report.
                        If bOK Then
                            moDatabase.CommitTrans()
                        Else
                            moDatabase.RollbackTrans()
                        End If
                        moDatabase.CloseConnection()
                    End If
                Else
                    'Validation failed
                End If
            End If

            AddReport = bOK

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function


    '-------------------------------------------------------------------------
    '-- Purpose: Get the String format from Enumerated Type
    '--                  Alignments
    '-------------------------------------------------------------------------
    '11/30/04 Changed to use new Alignments enumerator

    Private Function GetAlignInStringFormat(ByVal uAlign As Alignments) As String
        ' Turns an alignment into "Left", "Center" or "Right", the same strings that
        ' SetGraphicsProperties and ReadSection decode. Any other value returns an empty string.
        Dim sAlignment As String
        Dim sReturn As String

        Try
            'Initialize local variables
            sReturn = ""
            sAlignment = ""

            Select Case uAlign
                Case Alignments.CenterAlign
                    sAlignment = "Center"
                Case Alignments.LeftAlign
                    sAlignment = "Left"
                Case Alignments.RightAlign
                    sAlignment = "Right"
            End Select

            sReturn = sAlignment
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return sReturn
    End Function


    '-------------------------------------------------------------------------
    '-- Purpose: Get the String format from Enumerated Type
    '                   Location
    '-------------------------------------------------------------------------
    'Date and Page Number1 can only be used in the report header and footer
    Private Function GetLocationInStringFormat(ByVal uLocation As EnumDateLocation) As String
        ' Returns the localised label for a date location: Header gives language string 48 and
        ' None gives 282. Any other value returns an empty string. The strings are fetched before
        ' the Try block, so a failure there is not handled by this function.
        Dim sNone As String
        Dim sHeader As String
        Dim sLocation As String
        Dim sReturn As String

        sReturn = ""

        sNone = GetLangString(282)
        sHeader = GetLangString(48)

        Try
            'Initialize local variables
            sLocation = ""

            Select Case uLocation
                Case EnumDateLocation.Header
                    sLocation = sHeader
                Case EnumDateLocation.None
                    sLocation = sNone
            End Select

            sReturn = sLocation
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return sReturn
    End Function


    '-------------------------------------------------------------------------
    '-- Purpose: Get the String format from Enumerated Type
    '                   Location
    '-------------------------------------------------------------------------
    'Date and Page Number1 can only be used in the report header and footer
    Private Function GetLocationInStringFormat(ByVal uLocatoion As EnumPageNoLocation) As String
        ' This overload is chosen when the argument is an EnumPageNoLocation. It adds Footer,
        ' which gives language string 49, and otherwise maps the same way as the date overload.
        Dim sNone As String
        Dim sHeader As String
        Dim sFooter As String
        Dim sLocation As String
        Dim sReturn As String

        sReturn = ""

        sNone = GetLangString(282)
        sHeader = GetLangString(48)
        sFooter = GetLangString(49)

        Try
            'Initialize local variables
            sLocation = ""

            Select Case uLocatoion
                Case EnumPageNoLocation.Footer
                    sLocation = sFooter
                Case EnumPageNoLocation.Header
                    sLocation = sHeader
                Case EnumPageNoLocation.None
                    sLocation = sNone
            End Select

            sReturn = sLocation
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return sReturn
    End Function


    '-------------------------------------------------------------------------
    '-- Purpose: Get the String format from Enumerated Type
    '                   PosOnReport
    '-------------------------------------------------------------------------
    ' - RD = Render Object / Rectangle
    ' - RH = Report Header
    ' - RF = Report Footer
    ' - PH = Page Header
    ' - PF = Page Footer
    Private Function GetLocationInStringFormat(ByVal uLocation As EnumPosOnReport) As String
        ' Returns the two-letter code stored in the database, the inverse of the mapping in
        ' ReadSection and ReadAvailablePos. Notset or any other value returns an empty string,
        ' which those readers map back to Notset, so the value survives a save and reload.
        Dim sBottom As String
        Dim sLocation As String
        Dim sReturn As String

        sBottom = GetLangString(295)


        'Initialize local variables
        sReturn = ""

        Try
            'Initialize local variables
            sLocation = ""

            Select Case uLocation
                Case EnumPosOnReport.PageFooter
                    sLocation = "PF"
                Case EnumPosOnReport.PageHeader
                    sLocation = "PH"
                Case EnumPosOnReport.ReportDetail
                    sLocation = "RD"
                Case EnumPosOnReport.ReportFooter
                    sLocation = "RF"
                Case EnumPosOnReport.ReportHeader
                    sLocation = "RH"
            End Select

            sReturn = sLocation
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return sReturn
    End Function


    ''' <summary>
    ''' Writes "Y" or "N" flags, the form that the five-argument SetFontProperties reads back. Both
    ''' start as "N". The If chain gives the same result as setting each flag on its own; for
    ''' example, bold without italic gives "Y" and "N".
    ''' </summary>
    Private Sub GetFontStyle(ByVal oFont As cFont, ByRef sBold As String, ByRef sItalic As String)

        Try
            sBold = "N"
            sItalic = "N"

            'Set font style attributes
            If oFont.Bold = True And oFont.Italic = True Then
                sBold = "Y"
                sItalic = "Y"
            ElseIf oFont.Bold = True Then
                sBold = "Y"
            ElseIf oFont.Italic = True Then
                sItalic = "Y"
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


    '-------------------------------------------------------------------------
    '-- Method Type: Private
    '-- Last Update: 08/16/04
    '--
    '-- Purpose: This routine will insert the record into the
    '--                  ReportName table
    ' ----------------------------------------------------------------
    Private Function InsertIntoTable_ReportName() As Boolean
        ' Inserts one row using a positional VALUES list with no column names. The values must
        ' therefore follow the column order of tblReportName: the id, the report name, the
        ' application name and the report type, then two "Y" values. An exception leaves the
        ' result False.
        Dim sValue As String
        Dim sSql As String

        Try
            'Set default function return value
            InsertIntoTable_ReportName = False
            ' mlReportId is added as an unquoted number, and each text value goes through
            ' QuotedString. For example, id 12 makes the list start with "12,".
            sValue = mlReportId & "," & _
                    moGlobalGen.QuotedString(msReportName, False) & "," & _
                    moGlobalGen.QuotedString(msApplicationName, False) & "," & _
                    moGlobalGen.QuotedString(msReportType, False) & "," & _
                    moGlobalGen.QuotedString("Y", False) & "," & _
                    moGlobalGen.QuotedString("Y", False)

            sSql = "INSERT INTO tblReportName " & _
               "VALUES (" & sValue & ")"
            ' The value returned by ExecuteScalar is not used. Success is judged only by
            ' moDatabase.ErrorMsg being empty after the call.
            moDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSql)

            If moDatabase.ErrorMsg = "" Then
                InsertIntoTable_ReportName = True
            End If

            Return InsertIntoTable_ReportName

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

End Class
