' Loads the current report's section and column layout from the database into moSections, and
' provides small helpers that copy string flags onto graphics, page and font objects. ReadSections
' runs one joined query and walks a single data reader: for each section it calls ReadSection on
' the current row. ReadSection fills the section-level fields, fetches its allowed positions with
' a separate query, and then hands the same reader to ReadColumns. ReadColumns consumes every
' consecutive row with that SectionId and leaves the reader on the first row of the next section,
' reporting through bContinue whether any row remains. Each loader shows a wait cursor and raises
' ShowStatus while it runs. On failure it sets msErrorMsg from localized strings and passes the
' exception to moException.
Option Strict Off
Option Explicit On

Imports PriroZo.mCommonGlobals

Partial Public Class cReport

    'private variables
    Private moSections As System.Collections.ObjectModel.Collection(Of cSection)

    ''' <summary>
    ''' Copies a file path, a text alignment and a size onto an existing cGraphics and returns True.
    ''' If oGraphics is Nothing, the With block raises an exception, which is caught here, so the
    ''' function returns False and msErrorMsg is set.
    ''' </summary>
    Private Function SetGraphicsProperties(ByRef oGraphics As cGraphics, ByVal sFileName As String, ByVal sAlign As String, ByVal nHeight As Single, ByVal nWidth As Single) As Boolean
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            With oGraphics
                .FilePath = sFileName
                ' Only the exact texts "Left", "Center" and "Right" are mapped. Any other value,
                ' including a different case or an empty string, leaves the Alignment that
                ' oGraphics already had.
                Select Case sAlign
                    Case "Left"
                        .Alignment = Alignments.LeftAlign
                    Case "Center"
                        .Alignment = Alignments.CenterAlign
                    Case "Right"
                        .Alignment = Alignments.RightAlign
                End Select
                .Height = nHeight
                .Width = nWidth
            End With

            'everything ok
            SetGraphicsProperties = True
        Catch ex As Exception
            SetGraphicsProperties = False
            ' msErrorMsg gets a localized message looked up by numeric id. When moException writes
            ' to a log, a second localized line is appended after a newline. The exception itself
            ' is then handed to HandleException, so callers only see the False result and
            ' msErrorMsg.
            msErrorMsg = GetLangString(CStr(314))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Copies orientation and the four margins onto an existing cPageSetting. The margins are
    ''' stored as given, with no range check. The result follows the same True/False and msErrorMsg
    ''' pattern as the other helpers.
    ''' </summary>
    Private Function SetPageSettings(ByRef oPageSettings As cPageSetting, ByVal sPrintPotrait As String, ByVal nLeftMargin As Single, ByVal nRightMargin As Single, ByVal nTopMargin As Single, ByVal nBottomMargin As Single) As Boolean
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            With oPageSettings
                ' Only an exact "Y" selects portrait. Any other value, including "N", an empty
                ' string or lowercase "y", gives landscape.
                If sPrintPotrait = "Y" Then
                    .Orientation = EnumPageOrientation.Potrait
                Else
                    .Orientation = EnumPageOrientation.Landscape
                End If

                .LeftMargin = nLeftMargin
                .RightMargin = nRightMargin
                .TopMargin = nTopMargin
                .BottomMargin = nBottomMargin
            End With

            'everything ok
            SetPageSettings = True
        Catch ex As Exception
            SetPageSettings = False
            msErrorMsg = GetLangString(CStr(315))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    'reads all sections of the report
    Private Function ReadSections() As Boolean
        Dim oDataReader As IDataReader
        Dim oTmpSection As cSection = Nothing
        Dim bContinue As Boolean
        Dim sMsg As String

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            sMsg = GetLangString(CStr(356))
            RaiseEvent ShowStatus(sMsg)
            ' Starts out True, so a report with no matching rows returns True with an empty
            ' moSections. It only becomes False through a failed query, a failed ReadSection or an
            ' exception.
            ReadSections = True

            ' Clearing first makes a repeated call replace the sections rather than append to
            ' them. moSections must already hold a collection, because calling Clear on Nothing
            ' raises an exception and gives False.
            moSections.Clear()
            Dim sSelect As String

            ' The INNER JOIN returns only sections that have at least one tblReportDetails row, so
            ' a section with no columns is never loaded. Ordering by SequenceNo and then SectionId
            ' keeps all rows of one section next to each other, which ReadColumns needs to tell
            ' where a section ends. ColNumber orders the columns within it.
            sSelect = "SELECT tblSections.*,tblReportDetails.ColNumber,ColDesc,ColVisible, " _
            & " ColWidth,ColFormat,ColText,HeaderFont,HeaderSize, " _
            & " HeaderBold,HeaderAlign,HeaderColor,DetailFont,DetailSize,DetailBold,DetailAlign," _
            & " DetailColor,OrderNo,DetailWidth " _
            & "FROM tblSections INNER JOIN tblReportDetails" _
            & " ON tblSections.ReportId=tblReportDetails.ReportId AND tblSections.SectionId=tblReportDetails.SectionId" _
            & " WHERE tblSections.ReportId=" & mlReportId _
            & " ORDER BY tblSections.SequenceNo,tblSections.SectionId,tblReportDetails.ColNumber"

            oDataReader = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSelect)
            ' An empty ErrorMsg after the call is taken as success. Otherwise the database message
            ' becomes this function's error message, and no rows are read.
            If moDatabase.ErrorMsg = "" Then
                ' The first Read positions the reader on the first section's first row. Later
                ' sections start on whatever row ReadColumns stopped at, so there is no Read
                ' between sections.
                If oDataReader.Read() Then
                    bContinue = True
                    ' bContinue comes back from ReadSection, which passes it on from ReadColumns.
                    ' It turns False only once the reader has run past the last row.
                    While bContinue = True
                        ReadSections = ReadSection(oDataReader, oTmpSection, bContinue)
                        If ReadSections Then
                            oTmpSection.Status = ModifyStatus.OLD_RCD
                            moSections.Add(oTmpSection)
                        Else
                            ' At the first section that fails, the loop stops and the function
                            ' returns False. Sections already added stay in moSections, and the
                            ' failed section is not added.
                            Exit While
                        End If
                    End While
                End If
            Else
                ReadSections = False
                msErrorMsg = moDatabase.ErrorMsg
            End If

            ' The reader is closed on the success path and when the database reported an error.
            If Not oDataReader Is Nothing Then
                oDataReader.Close()
                oDataReader = Nothing
            End If
        Catch ex As Exception
            ReadSections = False
            msErrorMsg = GetLangString(CStr(319))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            sMsg = ""
            ' Raising ShowStatus with an empty string clears the status text that the per-section
            ' and per-column messages set during loading.
            RaiseEvent ShowStatus(sMsg)
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    'reads a single section
    Private Function ReadSection(ByVal oDataReader As IDataReader, ByRef oSection As cSection, ByRef bContinue As Boolean) As Boolean
        Dim iSectionId As Integer, iType As Integer, iSeqNo As Integer
        Dim iTitleSize As Integer, iLineSpacing As Integer, iTableBorderStyle As Integer
        Dim lColor As Long
        Dim nCustomSpacing As Single
        Dim bSuccess As Boolean
        Dim sTitle As String = "", sName As String = "", sTitleAlign As String = "", sVisible As String = "", sPosOnReport As String = ""
        Dim sNewPageBefore As String = ""
        Dim sTitleFont As String = "", sTitleBold As String = "", sTitleItalic As String = "", sTitleText As String = "", sWrap As String = ""
        Dim sMsg As String
        Dim uPosArray() As EnumPosOnReport = Nothing
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            With moDatabase
                'set function default to true
                ReadSection = True

                ' A new cSection is created on every call and returned through the ByRef
                ' parameter. It is built from whichever row the reader is on now, which must be
                ' the first row of that section.
                oSection = New cSection
                .Reader_GetFieldValue(oDataReader, iSectionId, "SectionId")
                oSection.Id = iSectionId

                .Reader_GetFieldValue(oDataReader, sVisible, "SectionVisible")
                ' Only "Y" makes the section visible. A missing or any other value leaves it
                ' hidden.
                If sVisible = "Y" Then
                    oSection.Visible = True
                Else
                    oSection.Visible = False
                End If

                .Reader_GetFieldValue(oDataReader, iType, "SectionType")
                oSection.Type = iType

                .Reader_GetFieldValue(oDataReader, sName, "SectionName")
                oSection.Name = sName

                sMsg = GetLangString(CStr(357)) & " " & sName
                RaiseEvent ShowStatus(sMsg)

                .Reader_GetFieldValue(oDataReader, sTitleText, "TitleText")
                .Reader_GetFieldValue(oDataReader, sTitleFont, "DefFontName")
                .Reader_GetFieldValue(oDataReader, iTitleSize, "TitleFontSize")
                .Reader_GetFieldValue(oDataReader, sTitleBold, "TitleFontBold")
                .Reader_GetFieldValue(oDataReader, sTitleItalic, "TitleFontItalic")
                .Reader_GetFieldValue(oDataReader, sTitleAlign, "TitleAlign")
                .Reader_GetFieldValue(oDataReader, lColor, "TitleColor")

                ' The title font uses separate "Y"/"N" flags for bold and italic, the same rule as
                ' the second SetFontProperties overload. The column fonts instead use one style
                ' text.
                With oSection.Title.Font
                    .Name = sTitleFont
                    .Size = iTitleSize
                    If sTitleBold = "Y" Then
                        .Bold = True
                    Else
                        .Bold = False
                    End If
                    If sTitleItalic = "Y" Then
                        .Italic = True
                    Else
                        .Italic = False
                    End If
                End With

                With oSection.Title
                    .Text = sTitleText
                    ' The stored colour is passed to Color.FromArgb, so it is read as a packed
                    ' ARGB value.
                    .Color = System.Drawing.Color.FromArgb(lColor)

                    ' The title alignment also becomes the section's own alignment. With text
                    ' other than "Left", "Center" or "Right", both keep the defaults of a new
                    ' cSection.
                    Select Case sTitleAlign
                        Case "Left"
                            .Align = Alignments.LeftAlign
                            oSection.Align = Alignments.LeftAlign
                        Case "Center"
                            .Align = Alignments.CenterAlign
                            oSection.Align = Alignments.CenterAlign
                        Case "Right"
                            .Align = Alignments.RightAlign
                            oSection.Align = Alignments.RightAlign
                    End Select
                End With

                .Reader_GetFieldValue(oDataReader, sWrap, "ColHeaderWrap")
                If sWrap = "Y" Then
                    oSection.WrapText = True
                Else
                    oSection.WrapText = False
                End If

                .Reader_GetFieldValue(oDataReader, iTableBorderStyle, "TableBorderStyle")
                oSection.BorderStyle = iTableBorderStyle

                .Reader_GetFieldValue(oDataReader, sNewPageBefore, "NewpageBefore")
                If sNewPageBefore = "Y" Then
                    oSection.NewPageBefore = True
                Else
                    oSection.NewPageBefore = False
                End If

                'line spacing
                .Reader_GetFieldValue(oDataReader, iLineSpacing, "LineSpacing")
                oSection.LineSpacing = iLineSpacing
                ' CustomSpacing is read only when LineSpacing equals Spacing_Custom. For the other
                ' spacing values it stays at the cSection default, even if the row holds a number.
                If oSection.LineSpacing = EnumLineSpacing.Spacing_Custom Then
                    .Reader_GetFieldValue(oDataReader, nCustomSpacing, "CustomSpacing")
                    oSection.CustomSpacing = nCustomSpacing
                End If

                'postion on report
                .Reader_GetFieldValue(oDataReader, sPosOnReport, "PosOnReport")
                ' Two-letter codes are mapped to report positions. An empty, unknown or
                ' differently cased code gives Notset rather than an error.
                Select Case sPosOnReport
                    Case "RH"
                        oSection.PositionOnReport = EnumPosOnReport.ReportHeader
                    Case "PH"
                        oSection.PositionOnReport = EnumPosOnReport.PageHeader
                    Case "RD"
                        oSection.PositionOnReport = EnumPosOnReport.ReportDetail
                    Case "PF"
                        oSection.PositionOnReport = EnumPosOnReport.PageFooter
                    Case "RF"
                        oSection.PositionOnReport = EnumPosOnReport.ReportFooter
                    Case Else
                        oSection.PositionOnReport = EnumPosOnReport.Notset
                End Select

                'sequence no
                .Reader_GetFieldValue(oDataReader, iSeqNo, "SequenceNo")
                oSection.SequenceNo = iSeqNo

                'read available pos on report data
                bSuccess = ReadAvailablePos(iSectionId, oDataReader, uPosArray)
                ' uPosArray starts as Nothing on every call, so each section gets its own array.
                ' If ReadAvailablePos fails, the section keeps its default
                ' AvailablePositionOnReport and loading still goes on to the columns.
                If bSuccess Then
                    oSection.AvailablePositionOnReport = uPosArray
                End If

                'try to read in the columns
                ReadSection = ReadColumns(oSection, oDataReader, bContinue)
            End With
        Catch ex As Exception
            ReadSection = False
            msErrorMsg = GetLangString(CStr(319))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Builds one entry per tblPositions row for this section, in the order the rows come back.
    ''' uPosArray is only ever grown here, so it must come in as Nothing. With no rows it stays
    ''' Nothing and the function still returns True; a query error gives False with the database
    ''' message. Exceptions are swallowed and only give False, with no message set.
    ''' </summary>
    Private Function ReadAvailablePos(ByVal isectionId As Integer, ByRef oDataReader As IDataReader, _
      ByRef uPosArray() As EnumPosOnReport) As Boolean
        Dim oDataTable As DataTable
        Dim iRow As Integer
        Dim sPosOnReport As String = ""
        Dim uPos As EnumPosOnReport

        Try

            ' This is a separate query per section, run while the main reader is still open. The
            ' reader passed to this function is not used to get these rows.
            Dim sSelect As String = "SELECT * FROM tblPositions WHERE ReportId=" & mlReportId & " AND SectionId=" & isectionId
            oDataTable = moDatabase.GetDataTableUsingDataReader(sSelect, "Pos")
            If moDatabase.ErrorMsg = "" Then
                If Not oDataTable Is Nothing Then
                    For iRow = 0 To oDataTable.Rows.Count - 1
                        ' The field is assigned to a String through an implicit conversion. A
                        ' DBNull value raises a conversion exception, which the Catch turns into a
                        ' False result.
                        sPosOnReport = oDataTable.Rows(iRow).Item("PositionOnReport")
                        ' The array grows by one slot per row. For three rows the lengths become
                        ' 1, 2 and 3, and each new value goes into the last slot, Length - 1, so
                        ' the row order is kept.
                        If uPosArray Is Nothing Then
                            ReDim uPosArray(0)
                        Else
                            ReDim Preserve uPosArray(uPosArray.Length)
                        End If
                        Select Case sPosOnReport
                            Case "RH"
                                uPos = EnumPosOnReport.ReportHeader
                            Case "PH"
                                uPos = EnumPosOnReport.PageHeader
                            Case "RD"
                                uPos = EnumPosOnReport.ReportDetail
                            Case "PF"
                                uPos = EnumPosOnReport.PageFooter
                            Case "RF"
                                uPos = EnumPosOnReport.ReportFooter
                            Case Else
                                uPos = EnumPosOnReport.Notset
                        End Select
                        uPosArray(uPosArray.Length - 1) = uPos
                    Next iRow
                End If
            Else
                ' The database message is passed up through msErrorMsg, and the function returns
                ' False at once without building any array.
                msErrorMsg = moDatabase.ErrorMsg
                Return False
            End If
            ReadAvailablePos = True
        Catch ex As Exception
            ReadAvailablePos = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the column rows of oSection from the shared reader, starting at its current row. It
    ''' stops at the first row of a different section or at the end of the data. On return,
    ''' bContinue tells ReadSections whether a row remains for the next section.
    ''' </summary>
    Private Function ReadColumns(ByRef oSection As cSection, ByRef oDataReader As IDataReader, ByRef bContinue As Boolean) As Boolean
        Dim oColumn As cColumn
        Dim bSuccess As Boolean
        Dim iSectionId As Integer
        Dim sMsg As String
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(CStr(358)) & " " & oSection.Name
            RaiseEvent ShowStatus(sMsg)
            ReadColumns = True

            ' Clearing first makes the section's Columns hold only the rows read here, in
            ' ColNumber order from the query.
            oSection.Columns.Clear()
            bContinue = True
            ' Worked example: the rows have SectionIds 5, 5, 5, 7. For section 5, three columns
            ' are read and Read is called three times. That leaves the reader on the row for 7,
            ' which does not match, so the loop exits with bContinue still True. ReadSections then
            ' builds section 7 from that same row.
            Do While bContinue = True
                'get the section Id
                moDatabase.Reader_GetFieldValue(oDataReader, iSectionId, "SectionId")

                'chk if same as passed in 
                If iSectionId = oSection.Id Then
                    ' The first pass always matches, because ReadSection read oSection.Id from
                    ' this same row. So every section loaded here gets at least one column.
                    bSuccess = ReadColumn(oDataReader, oColumn)
                    If bSuccess Then
                        oColumn.Status = ModifyStatus.OLD_RCD
                        oSection.Columns.Add(oColumn)
                    Else
                        ReadColumns = False
                        ' Exit Function still runs the Finally block, which clears the status text
                        ' and resets the cursor. The columns read so far stay in oSection.Columns.
                        Exit Function
                    End If

                    ' Moving to the next row happens only after a matching row has been read. When
                    ' Read returns False past the last row, the loop ends and bContinue signals to
                    ' ReadSections that no further section follows.
                    bContinue = oDataReader.Read()
                Else
                    'exit the loop
                    Exit Do
                End If

            Loop

        Catch ex As Exception
            ReadColumns = False
            msErrorMsg = GetLangString(CStr(320))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    'reads a single column
    Private Function ReadColumn(ByVal oDataReader As IDataReader, ByRef oColumn As cColumn) As Boolean
        Dim sDescription As String = "", sVisible As String = "", sColFormat As String = "", sHeaderText As String = ""
        Dim sHeaderFont As String = "", sHeaderAlign As String = "", sHeaderBold As String = "", sHeaderStyle As String = ""
        Dim sDetailFont As String = "", sDetailAlign As String = "", sDetailBold As String = "", sDetailStyle As String = ""
        Dim iColNo As Integer, iHeaderSize As Integer, iDetailSize As Integer
        Dim lHeaderColor As Long, lDetailColor As Long
        Dim nColWidth As Single, nSequence As Single, nDetailWidth As Single
        Dim sMsg As String
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            With moDatabase
                'set function default to true
                ReadColumn = True

                ' A new cColumn is created per call and returned ByRef. Only the current row is
                ' read here, and the reader is never advanced; ReadColumns does that.
                oColumn = New cColumn
                .Reader_GetFieldValue(oDataReader, iColNo, "ColNumber")
                oColumn.ColId = iColNo

                sMsg = GetLangString(CStr(359)) & " " & iColNo
                RaiseEvent ShowStatus(sMsg)

                .Reader_GetFieldValue(oDataReader, sDescription, "ColDesc")
                oColumn.Description = sDescription

                .Reader_GetFieldValue(oDataReader, sVisible, "ColVisible")
                If sVisible = "Y" Then
                    oColumn.Visible = True
                Else
                    oColumn.Visible = False
                End If

                .Reader_GetFieldValue(oDataReader, nColWidth, "ColWidth")
                oColumn.Width = nColWidth

                .Reader_GetFieldValue(oDataReader, nSequence, "OrderNo")
                ' An OrderNo of 0 falls back to the column number, so a row with ColNumber 4 and
                ' OrderNo 0 gives OrderNo 4. Any non-zero OrderNo is kept as stored, fractions
                ' included.
                If nSequence = 0 Then
                    nSequence = iColNo
                End If
                oColumn.OrderNo = nSequence

                .Reader_GetFieldValue(oDataReader, nDetailWidth, "DetailWidth")
                oColumn.DetailWidth = nDetailWidth

                .Reader_GetFieldValue(oDataReader, sColFormat, "ColFormat")
                oColumn.ColumnFormat = sColFormat

                .Reader_GetFieldValue(oDataReader, sHeaderText, "ColText")
                oColumn.HeaderText = sHeaderText

                .Reader_GetFieldValue(oDataReader, sHeaderFont, "HeaderFont")
                .Reader_GetFieldValue(oDataReader, iHeaderSize, "HeaderSize")
                .Reader_GetFieldValue(oDataReader, sHeaderBold, "HeaderBold")
                With oColumn.HeaderFont
                    .Name = sHeaderFont
                    .Size = iHeaderSize
                    ' The header style is one text with four accepted values. Any other value,
                    ' including an empty one, leaves Bold and Italic as the new cColumn's font had
                    ' them.
                    Select Case sHeaderBold
                        Case "Bold"
                            .Bold = True
                            .Italic = False
                        Case "Italic"
                            .Italic = True
                            .Bold = False
                        Case "BoldItalic"
                            .Bold = True
                            .Italic = True
                        Case "Regular"
                            .Bold = False
                            .Italic = False
                    End Select
                End With

                .Reader_GetFieldValue(oDataReader, sHeaderAlign, "HeaderAlign")
                ' As with the section title, only "Left", "Center" and "Right" change the
                ' alignment, and anything else keeps the cColumn default. The detail alignment
                ' below follows the same rule.
                Select Case sHeaderAlign
                    Case "Left"
                        oColumn.HeaderAlignment = Alignments.LeftAlign
                    Case "Center"
                        oColumn.HeaderAlignment = Alignments.CenterAlign
                    Case "Right"
                        oColumn.HeaderAlignment = Alignments.RightAlign
                End Select

                .Reader_GetFieldValue(oDataReader, lHeaderColor, "HeaderColor")
                ' Header and detail colours are both read from numbers stored in the row and
                ' converted with FromArgb.
                oColumn.HeaderFontColor = System.Drawing.Color.FromArgb(lHeaderColor)

                .Reader_GetFieldValue(oDataReader, sDetailFont, "DetailFont")
                .Reader_GetFieldValue(oDataReader, iDetailSize, "DetailSize")
                .Reader_GetFieldValue(oDataReader, sDetailBold, "DetailBold")
                With oColumn.DetailFont
                    .Name = sDetailFont
                    .Size = iDetailSize
                    Select Case sDetailBold
                        Case "Bold"
                            .Bold = True
                            .Italic = False
                        Case "Italic"
                            .Italic = True
                            .Bold = False
                        Case "BoldItalic"
                            .Bold = True
                            .Italic = True
                        Case "Regular"
                            .Bold = False
                            .Italic = False
                    End Select
                End With

                .Reader_GetFieldValue(oDataReader, sDetailAlign, "DetailAlign")
                Select Case sDetailAlign
                    Case "Left"
                        oColumn.DetailAlignment = Alignments.LeftAlign
                    Case "Center"
                        oColumn.DetailAlignment = Alignments.CenterAlign
                    Case "Right"
                        oColumn.DetailAlignment = Alignments.RightAlign
                End Select

                .Reader_GetFieldValue(oDataReader, lDetailColor, "DetailColor")
                oColumn.DetailFontColor = System.Drawing.Color.FromArgb(lDetailColor)

            End With
        Catch ex As Exception
            ReadColumn = False
            msErrorMsg = GetLangString(CStr(320))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If

            moException.HandleException(ex)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Applies a name, a size and a single style text to an existing cFont. "Bold", "Italic",
    ''' "BoldItalic" and "Regular" set both flags, and any other text leaves the flags the font
    ''' already had. An exception, for example from a Nothing font, gives False with msErrorMsg set.
    ''' </summary>
    Private Function SetFontProperties(ByRef oFont As cFont, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sStyle As String) As Boolean
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'set properties
            With oFont
                .Name = sFontName
                .Size = iFontSize
                Select Case sStyle
                    Case "Bold"
                        .Bold = True
                        .Italic = False
                    Case "Italic"
                        .Italic = True
                        .Bold = False
                    Case "BoldItalic"
                        .Bold = True
                        .Italic = True
                    Case "Regular"
                        .Bold = False
                        .Italic = False
                End Select
            End With

            'everything ok
            SetFontProperties = True
        Catch ex As Exception
            SetFontProperties = False
            msErrorMsg = GetLangString(CStr(321))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If
            moException.HandleException(ex)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Overload for data that stores bold and italic as separate "Y"/"N" flags. Unlike the
    ''' style-text overload, it always sets both flags.
    ''' </summary>
    Private Function SetFontProperties(ByRef oFont As cFont, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sBold As String, ByVal sItalic As String) As Boolean
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'set properties
            With oFont
                .Name = sFontName
                .Size = iFontSize
                ' Only an exact "Y" turns a flag on. Any other value, including an empty string,
                ' turns it off.
                If sBold = "Y" Then
                    .Bold = True
                Else
                    .Bold = False
                End If

                If sItalic = "Y" Then
                    .Italic = True
                Else
                    .Italic = False
                End If
            End With

            'everything ok
            SetFontProperties = True
        Catch ex As Exception
            SetFontProperties = False
            msErrorMsg = GetLangString(CStr(321))
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbNewLine & GetLangString(CStr(308))
            End If
            moException.HandleException(ex)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function
End Class
