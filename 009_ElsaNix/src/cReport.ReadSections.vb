' Loads the stored layout of one report from the database into the section collection moSections,
' and also holds helpers that copy page and font settings onto their objects. ReadSections runs a
' single joined query with one row per section column, then hands the open reader to ReadSection.
' ReadSection builds a cSection from the current row, fetches its allowed positions through a
' separate query in ReadAvailablePos, and then passes the same reader to ReadColumns. ReadColumns
' consumes rows through ReadColumn until the SectionId changes, so each call leaves the reader on
' the first row of the next section. Every routine reports failure through its Boolean result and
' the shared msErrorMsg, and raises ShowStatus progress text that it clears again in its Finally
' block.
Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Imports PriroZo.mCommonGlobals
Imports ZenroMex.Classes
Imports ElsaNix.mEnumerations
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.XML

Partial Public Class cReport
    ''' <summary>
    ''' Copies an orientation flag, four margins and a paper-size name onto oPageSettings; returns
    ''' True unless an exception is raised, in which case msErrorMsg is filled and the exception is
    ''' passed to moException.
    ''' </summary>
    Private Function SetPageSettings(ByRef oPageSettings As cPageSetting, ByVal sPrintPotrait As String, ByVal nLeftMargin As Single, ByVal nRightMargin As Single, ByVal nTopMargin As Single, ByVal nBottomMargin As Single, ByVal sPaperSize As String) As Boolean
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            With oPageSettings
                ' Only the exact string "Y" selects portrait; any other value, including an empty
                ' string, selects landscape.
                If sPrintPotrait = "Y" Then
                    .Orientation = EnumPageOrientation.Potrait
                Else
                    .Orientation = EnumPageOrientation.Landscape
                End If

                .LeftMargin = nLeftMargin
                .RightMargin = nRightMargin
                .TopMargin = nTopMargin
                .BottomMargin = nBottomMargin

                ' The paper size is matched against localized display names from GetLangString
                ' rather than fixed codes, so the caller must pass the name in the current
                ' language; a name that matches none of the cases leaves PageType as it was.
                Select Case sPaperSize
                    Case GetLangString(280) 'Letter
                        .PageType = EnumPaperSize.PaperSize_Letter
                    Case GetLangString(281) 'A4
                        .PageType = EnumPaperSize.PaperSize_A4
                    Case GetLangString(423) 'A3
                        .PageType = EnumPaperSize.PaperSize_A3
                    Case GetLangString(424) 'B4_JIS
                        .PageType = EnumPaperSize.PaperSize_B4_JIS
                    Case GetLangString(425) 'B5_JIS
                        .PageType = EnumPaperSize.PaperSize_B5_JIS
                    Case GetLangString(426) 'Envelope
                        .PageType = EnumPaperSize.PaperSize_Envelope
                    Case GetLangString(427) 'MonarchEnvelope
                        .PageType = EnumPaperSize.PaperSize_MonarchEnvelope
                    Case GetLangString(428) 'Executive
                        .PageType = EnumPaperSize.PaperSize_Executive
                    Case GetLangString(429) 'Legal
                        .PageType = EnumPaperSize.PaperSize_Legal
                    Case GetLangString(430) 'Tabloid
                        .PageType = EnumPaperSize.PaperSize_Tabloid
                End Select
            End With

            SetPageSettings = True
        Catch excep As Exception
            SetPageSettings = False
            ' Same error pattern as the other routines here: a localized message, plus a second
            ' localized line when the exception handler writes to a log, then the exception is
            ' handed to moException.
            msErrorMsg = GetLangString(315)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            ' The cursor is reset to Default even when this is called from inside another routine
            ' that set the wait cursor, so the outer routine's wait cursor ends early.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds moSections from the database for the report in mlReportId and returns False if the
    ''' query or any section fails to load; on failure, sections that loaded before the fault stay
    ''' in moSections.
    ''' </summary>
    Private Function ReadSections() As Boolean
        Dim sSql As String
        Dim oElement As cSection
        Dim oDr As IDataReader
        Dim bContinue As Boolean
        Dim sProgress As String
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            sProgress = GetLangString(356)
            RaiseEvent ShowStatus(sProgress)

            ' The result starts as True so that a report with no rows returns True with an empty
            ' collection.
            ReadSections = True
            moSections.Clear()


            ' The inner join returns a section only if it has at least one row in
            ' tblReportDetails, with one row per column. Sorting by SequenceNo, then SectionId,
            ' then ColNumber keeps each section's rows together and in column order, which
            ' ReadColumns depends on to detect where a section ends.
            sSql = "SELECT tblSections.*,tblReportDetails.ColNumber,ColDesc,ColVisible, " _
            & " ColWidth,ColFormat,ColText,HeaderFont,HeaderSize, " _
            & " HeaderBold,HeaderAlign,HeaderColor,DetailFont,DetailSize,DetailBold,DetailAlign," _
            & " DetailColor,OrderNo,DetailWidth" _
            & " FROM tblSections" _
            & " INNER JOIN tblReportDetails" _
            & " ON tblSections.ReportId=tblReportDetails.ReportId" _
            & " AND tblSections.SectionId=tblReportDetails.SectionId" _
            & " WHERE tblSections.ReportId=" & mlReportId _
            & " ORDER BY tblSections.SequenceNo,tblSections.SectionId,tblReportDetails.ColNumber"

            oDr = moDatabase.ExecuteQuery(CommandType.ExecuteReader, sSql)
            ' The reader is used only when the database object reports no error text; otherwise
            ' its message becomes this routine's error message.
            If moDatabase.ErrorMsg = "" Then
                ' This first Read positions the reader on the first row; ReadSection expects to
                ' start on an already-read row and never calls Read itself before taking the
                ' section fields.
                If oDr.Read Then
                    bContinue = True
                    ' bContinue is set by ReadColumns. It stays True when the reader already sits
                    ' on the next section's first row, and it becomes False once Read returns no
                    ' more rows, which ends the loop.
                    Do While bContinue
                        ReadSections = ReadSection(oDr, oElement, bContinue)
                        ' A failed section is not added, and no later sections are read.
                        If Not ReadSections Then
                            Exit Do
                        End If

                        ' Each section built from stored rows is tagged with ModifyStatus.OLD_RCD
                        ' before it goes into the collection.
                        oElement.Status = ModifyStatus.OLD_RCD

                        moSections.Add(oElement)

                    Loop
                End If
            Else
                ReadSections = False
                msErrorMsg = moDatabase.ErrorMsg
            End If

            ' The reader is closed on both the success path and the database-error path, provided
            ' one was returned.
            If Not oDr Is Nothing Then
                oDr.Close()
                oDr = Nothing
            End If

        Catch excep As Exception
            ReadSections = False
            msErrorMsg = GetLangString(319)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            ' Clearing the status text in Finally blanks the progress display whether the load
            ' succeeded or failed.
            sProgress = ""
            RaiseEvent ShowStatus(sProgress)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Builds a new cSection from the reader's current row, then loads its available positions and
    ''' columns; returns the combined success. The row is not advanced here, but ReadColumns
    ''' advances it, and bContinue passes the reader state back to ReadSections.
    ''' </summary>
    Private Function ReadSection(ByVal oDataReader As IDataReader, ByRef oSection As cSection, ByRef bContinue As Boolean) As Boolean
        Dim iId, iSectionType As Integer
        Dim sSectionVisible, sSectionName As String
        Dim sProgress As String
        Dim sDefFontName As String
        Dim iDefFontSize As Integer
        Dim sNewPageBefore As String
        Dim iLineSpacing As Integer
        Dim sPosOnReport As String
        Dim iSequenceNo As Integer
        Dim sWrap As String
        Dim sTtlTxt As String = ""
        Dim sTtlFontBold As String = ""
        Dim sTtlFontItalic As String = ""
        Dim sTtlAlign As String = ""
        Dim lTtlColor As Long
        Dim iBorderStyle As Integer
        Dim sCustomSpacing As Single
        Dim uPosArray() As EnumPosOnReport = Nothing ' This array holds the available position if this section is a report details section

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            With moDatabase
                ReadSection = True

                ' A fresh object is created on every call and returned through the ByRef
                ' parameter, so the caller's previous section is never modified.
                oSection = New cSection

                'Set the section properties
                .Reader_GetFieldValue(oDataReader, iId, "SectionId")
                oSection.Id = iId

                .Reader_GetFieldValue(oDataReader, sSectionVisible, "SectionVisible")
                ' Like every flag in this file, only the exact value "Y" counts as true.
                If sSectionVisible = "Y" Then
                    oSection.Visible = True
                Else
                    oSection.Visible = False
                End If

                .Reader_GetFieldValue(oDataReader, iSectionType, "SectionType")
                oSection.Type = iSectionType

                .Reader_GetFieldValue(oDataReader, sSectionName, "SectionName")
                oSection.Name = sSectionName

                ' Progress text is the localized prefix followed by the section name; it is
                ' cleared again in Finally.
                sProgress = GetLangString(357) & " " & sSectionName
                RaiseEvent ShowStatus(sProgress)

                'Set the title of the section
                .Reader_GetFieldValue(oDataReader, sTtlTxt, "TitleText")
                .Reader_GetFieldValue(oDataReader, sDefFontName, "DefFontName")
                .Reader_GetFieldValue(oDataReader, iDefFontSize, "TitleFontSize")
                .Reader_GetFieldValue(oDataReader, sTtlFontBold, "TitleFontBold")
                .Reader_GetFieldValue(oDataReader, sTtlFontItalic, "TitleFontItalic")
                .Reader_GetFieldValue(oDataReader, sTtlAlign, "TitleAlign")
                .Reader_GetFieldValue(oDataReader, lTtlColor, "TitleColor")


                ' The title font takes its name from DefFontName but its size from TitleFontSize.
                With oSection.Title.Font
                    .Name = sDefFontName
                    .Size = iDefFontSize

                    If sTtlFontBold = "Y" Then
                        .Bold = True
                    Else
                        .Bold = False
                    End If

                    If sTtlFontItalic = "Y" Then
                        .Italic = True
                    Else
                        .Italic = False
                    End If
                End With

                With oSection.Title
                    .Text = sTtlTxt
                    ' The stored number is read as a 32-bit ARGB value whose high byte is alpha,
                    ' so a value of -16776961 (hex FF0000FF) gives opaque blue. With Option Strict
                    ' Off the Long is narrowed to Integer implicitly, so a value outside the
                    ' Integer range raises an overflow, and the Catch block then makes the section
                    ' fail.
                    .Color = System.Drawing.Color.FromArgb(lTtlColor)
                    ' The title alignment sets both the title and the section alignment; any text
                    ' other than Left, Center or Right leaves both at the cSection defaults.
                    Select Case sTtlAlign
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

                ' Set column header wrapping property
                .Reader_GetFieldValue(oDataReader, sWrap, "ColHeaderWrap")
                If sWrap = "Y" Then
                    oSection.WrapText = True
                Else
                    oSection.WrapText = False
                End If

                ' Set Border Style property
                .Reader_GetFieldValue(oDataReader, iBorderStyle, "TableBorderStyle")
                oSection.BorderStyle = iBorderStyle

                ' Set New Page Before property
                .Reader_GetFieldValue(oDataReader, sNewPageBefore, "NewpageBefore")
                If sNewPageBefore = "Y" Then
                    oSection.NewPageBefore = True
                Else
                    oSection.NewPageBefore = False
                End If

                ' Set Line Spacing Property
                .Reader_GetFieldValue(oDataReader, iLineSpacing, "LineSpacing")
                oSection.LineSpacing = iLineSpacing
                ' CustomSpacing is read only when the stored line spacing equals Spacing_Custom;
                ' for any other spacing the section keeps its default CustomSpacing.
                If oSection.LineSpacing = EnumLineSpacing.Spacing_Custom Then
                    .Reader_GetFieldValue(oDataReader, sCustomSpacing, "CustomSpacing")
                    oSection.CustomSpacing = sCustomSpacing
                End If

                ' Set Position on report property
                .Reader_GetFieldValue(oDataReader, sPosOnReport, "PosOnReport")
                ' Two-letter codes map to the position enum: RH report header, PH page header, RD
                ' report detail, PF page footer, RF report footer; any other code, including an
                ' empty one, becomes Notset.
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

                ' Set the Available Position on the report
                ' loop the tblPositions to get all the available positions on the report for this section if any
                .Reader_GetFieldValue(oDataReader, iSequenceNo, "SequenceNo")
                oSection.SequenceNo = iSequenceNo

                ' When the section has no rows in tblPositions, uPosArray is still Nothing and the
                ' property is set to Nothing; when the lookup fails, the property keeps its
                ' default.
                If ReadAvailablePos(iId, oDataReader, uPosArray) Then
                    oSection.AvailablePositionOnReport = uPosArray
                End If

                ' ReadColumns reads this row and the following rows of the same section, so the
                ' section's result depends on the columns loading as well.
                ReadSection = ReadColumns(oSection, oDataReader, bContinue)
            End With
        Catch excep As Exception
            ReadSection = False
            msErrorMsg = GetLangString(319)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            sProgress = ""
            RaiseEvent ShowStatus(sProgress)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Collects the positions listed in tblPositions for one section of the current report into
    ''' uPosArray, in the order the rows are returned; returns False on a database error or
    ''' exception. The main reader parameter is not read here.
    ''' </summary>
    Private Function ReadAvailablePos(ByVal isectionId As Integer, ByRef oDataReader As IDataReader, ByRef uPosArray() As EnumPosOnReport) As Boolean
        Dim sSql As String
        Dim oTable As System.Data.DataTable
        Dim sPos As String = ""
        Dim oPos As EnumPosOnReport

        Try
            ' loop the tblPositions to get all the available positions on the report for this section if any
            sSql = "SELECT * FROM tblPositions " _
            & "WHERE ReportId=" & mlReportId & " AND SectionId=" & isectionId

            ' This is a separate query, run while the caller's data reader is still open on the
            ' joined section rows.
            oTable = moDatabase.GetDataTableUsingDataReader(sSql, "Pos")
            If moDatabase.ErrorMsg = "" Then
                If Not oTable Is Nothing Then
                    For i As Integer = 0 To oTable.Rows.Count - 1
                        sPos = oTable.Rows(i).Item("PositionOnReport")
                        ' The array grows by one slot per row: ReDim Preserve to the old Length
                        ' adds exactly one element. For example, an array of length 2 becomes
                        ' length 3, and the new value goes into index 2.
                        If uPosArray Is Nothing Then
                            ReDim uPosArray(0)
                        Else
                            ReDim Preserve uPosArray(uPosArray.Length)
                        End If

                        Select Case sPos
                            Case "RH"
                                oPos = EnumPosOnReport.ReportHeader
                            Case "PH"
                                oPos = EnumPosOnReport.PageHeader
                            Case "RD"
                                oPos = EnumPosOnReport.ReportDetail
                            Case "PF"
                                oPos = EnumPosOnReport.PageFooter
                            Case "RF"
                                oPos = EnumPosOnReport.ReportFooter
                            Case Else
                                oPos = EnumPosOnReport.Notset
                        End Select


                        ' The newly added last slot receives the mapped position, using the same
                        ' code table as PosOnReport in ReadSection.
                        uPosArray(uPosArray.Length - 1) = oPos
                    Next
                End If
            Else
                msErrorMsg = moDatabase.ErrorMsg
                Return False
            End If
            ' True is returned even when the table has no rows or is Nothing, in which case
            ' uPosArray is left unchanged.
            Return True
        Catch excep As Exception
            ' Unlike the other routines, an exception here sets no error message and is not passed
            ' to moException.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Adds a cColumn to oSection for each consecutive reader row whose SectionId equals the
    ''' section's Id, advancing the reader after each column. On exit, bContinue is False when the
    ''' reader has run out of rows and True when the reader stopped on another section's row or a
    ''' column failed.
    ''' </summary>
    Private Function ReadColumns(ByRef oSection As cSection, ByRef oDataReader As IDataReader, ByRef bContinue As Boolean) As Boolean
        Dim iSectionId As Integer
        Dim oColumn As cColumn
        Dim sProgress As String
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            sProgress = GetLangString(358) & " " & oSection.Name
            RaiseEvent ShowStatus(sProgress)

            ReadColumns = True

            ' Any columns already on the section are discarded so that the section holds only the
            ' rows read here.
            oSection.Columns.Clear()

            bContinue = True

            Do While bContinue

                moDatabase.Reader_GetFieldValue(oDataReader, iSectionId, "SectionId")
                ' A change of SectionId marks the end of this section. The reader is left on that
                ' row with bContinue still True, so the next ReadSection starts from it without
                ' another Read.
                If iSectionId <> oSection.Id Then
                    Exit Do
                End If

                ' On failure the loop exits without advancing, and ReadSections then stops because
                ' the section result is False.
                ReadColumns = ReadColumn(oDataReader, oColumn)
                If ReadColumns Then
                    oColumn.Status = ModifyStatus.OLD_RCD

                    oSection.Columns.Add(oColumn)

                Else
                    ReadColumns = False
                    Exit Do
                End If

                ' Read returns False after the last row, which both ends this loop and tells
                ' ReadSections that no sections remain.
                bContinue = oDataReader.Read()
            Loop

        Catch excep As Exception
            ReadColumns = False
            msErrorMsg = GetLangString(320)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            sProgress = ""
            RaiseEvent ShowStatus(sProgress)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Builds a new cColumn from the current row's column and header/detail formatting fields
    ''' without moving the reader; returns False if any read or conversion raises an exception.
    ''' </summary>
    Private Function ReadColumn(ByVal oDataReader As IDataReader, ByRef oColumn As cColumn) As Boolean
        Dim iCol, iHdrFontSize, iFontSize As Integer
        Dim lFontColor As Long
        Dim sHdrFontName, sHdrFontBold, sHdrAlign As String
        Dim sFontName, sFontBold, sAlign As String
        Dim sProgress As String
        Dim sColDesc As String = ""
        Dim sColFormat As String = ""
        Dim nOrderNo, nColWidth, nColDetailWidth As Single
        Dim sColText As String = ""
        Dim sColVisible As String = ""
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            With moDatabase
                ReadColumn = True

                ' A new column object is created per call and returned by reference, so each row
                ' gives a separate column.
                oColumn = New cColumn

                ' Set the column properties and header properties
                .Reader_GetFieldValue(oDataReader, iCol, "ColNumber")
                oColumn.ColId = iCol

                sProgress = GetLangString(359) & " " & iCol
                RaiseEvent ShowStatus(sProgress)

                .Reader_GetFieldValue(oDataReader, sColDesc, "ColDesc")
                oColumn.Description = sColDesc

                ' Set the Column visibility property
                .Reader_GetFieldValue(oDataReader, sColVisible, "ColVisible")
                If sColVisible = "Y" Then
                    oColumn.Visible = True
                Else
                    oColumn.Visible = False
                End If

                ' Set column width property
                .Reader_GetFieldValue(oDataReader, nColWidth, "ColWidth")
                oColumn.Width = nColWidth

                ' Set the column order no
                .Reader_GetFieldValue(oDataReader, nOrderNo, "OrderNo")

                ' A stored OrderNo of zero falls back to the column number; for example, ColNumber
                ' 3 with OrderNo 0 gives OrderNo 3.
                If nOrderNo = 0 Then
                    nOrderNo = iCol
                End If

                oColumn.OrderNo = nOrderNo

                ' Set the column detail with property
                .Reader_GetFieldValue(oDataReader, nColDetailWidth, "DetailWidth")
                oColumn.DetailWidth = nColDetailWidth

                ' Set the column format property
                .Reader_GetFieldValue(oDataReader, sColFormat, "ColFormat")
                oColumn.ColumnFormat = sColFormat

                ' Set the column header text property
                .Reader_GetFieldValue(oDataReader, sColText, "ColText")
                oColumn.HeaderText = sColText

                ' Set header font properties
                .Reader_GetFieldValue(oDataReader, sHdrFontName, "HeaderFont")
                .Reader_GetFieldValue(oDataReader, iHdrFontSize, "HeaderSize")
                .Reader_GetFieldValue(oDataReader, sHdrFontBold, "HeaderBold") ' This field could contain Bold,Italic or Regular

                With oColumn.HeaderFont
                    .Name = sHdrFontName
                    .Size = iHdrFontSize

                    ' The style word maps to the two font flags in the same way as the style
                    ' overload of SetFontProperties; a word other than Bold, Italic, BoldItalic or
                    ' Regular leaves the cColumn defaults unchanged.
                    Select Case sHdrFontBold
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

                .Reader_GetFieldValue(oDataReader, sHdrAlign, "HeaderAlign")
                ' Alignment text other than Left, Center or Right leaves the header alignment at
                ' its default.
                Select Case sHdrAlign
                    Case "Left"
                        oColumn.HeaderAlignment = Alignments.LeftAlign
                    Case "Center"
                        oColumn.HeaderAlignment = Alignments.CenterAlign
                    Case "Right"
                        oColumn.HeaderAlignment = Alignments.RightAlign
                End Select

                .Reader_GetFieldValue(oDataReader, lFontColor, "HeaderColor")
                ' The stored colour is read as a 32-bit ARGB value, just like the section title
                ' colour, so the high byte controls transparency.
                oColumn.HeaderFontColor = Color.FromArgb(lFontColor)

                ' Set detail font properties
                .Reader_GetFieldValue(oDataReader, sFontName, "DetailFont")
                .Reader_GetFieldValue(oDataReader, iFontSize, "DetailSize")
                .Reader_GetFieldValue(oDataReader, sFontBold, "DetailBold")

                With oColumn.DetailFont
                    .Name = sFontName
                    .Size = iFontSize

                    ' The detail font style uses the same four style words as the header font.
                    Select Case sFontBold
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

                .Reader_GetFieldValue(oDataReader, sAlign, "DetailAlign")
                Select Case sAlign
                    Case "Left"
                        oColumn.DetailAlignment = Alignments.LeftAlign
                    Case "Center"
                        oColumn.DetailAlignment = Alignments.CenterAlign
                    Case "Right"
                        oColumn.DetailAlignment = Alignments.RightAlign
                End Select

                .Reader_GetFieldValue(oDataReader, lFontColor, "DetailColor")
                ' The same variable is reused for the detail colour, which is read from
                ' DetailColor.
                oColumn.DetailFontColor = Color.FromArgb(lFontColor)

            End With
        Catch excep As Exception
            ReadColumn = False
            msErrorMsg = GetLangString(320)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            ' Each column clears the status text on exit, so the section-level progress message
            ' from ReadColumns is blanked after the first column.
            sProgress = ""
            RaiseEvent ShowStatus(sProgress)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Sets the name and size of oFont and derives Bold and Italic from one style word; returns
    ''' False only if an exception is raised.
    ''' </summary>
    Private Function SetFontProperties(ByRef oFont As cFont, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sStyle As String) As Boolean
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            With oFont
                .Name = sFontName
                .Size = iFontSize

                ' Both flags are always set together for each recognized word; an unrecognized
                ' word leaves both flags as they were.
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

            SetFontProperties = True
        Catch excep As Exception
            SetFontProperties = False
            msErrorMsg = GetLangString(321)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Overload that takes separate "Y" flags for bold and italic instead of a single style word,
    ''' matching how section titles are stored.
    ''' </summary>
    Private Function SetFontProperties(ByRef oFont As cFont, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sBold As String, ByVal sItalic As String) As Boolean
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            With oFont
                .Name = sFontName
                .Size = iFontSize

                ' Each flag is set on its own, and any value other than "Y" clears it.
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

            SetFontProperties = True
        Catch excep As Exception
            SetFontProperties = False
            msErrorMsg = GetLangString(321)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(excep)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function

End Class
