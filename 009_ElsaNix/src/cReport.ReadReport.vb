' Loads a report's layout definition and the per-application customer settings from database
' tables into this object's fields, and writes the customer settings back. ReadReport validates
' first, then picks a row: the named report in maintenance mode, otherwise the default report for
' the type. ReadGeneralProperties unpacks that row into logos, page settings and text elements
' through the Set helpers, and ReadSections and ReadCustomerSettings run afterwards. Each database
' method opens moDatabase, closes it in Finally, shows a wait cursor and ShowStatus text, and
' reports failure through its Boolean result and msErrorMsg. SaveCustSettings writes back the same
' five customer fields that ReadCustomerSettings reads.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.C1Report
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports ZenroMex.cUtils

Partial Public Class cReport

#Region "Class Level Variables"
    ' For custom reports
    ' For custom reports

#End Region

    ''' <summary>
    ''' Overwrites the tblCustomerSettings row of the current application with the shared customer
    ''' fields. It issues only an UPDATE, so the row must already exist. Returns False when
    ''' validation or the connection fails, when no row is updated, or when an exception is thrown.
    ''' </summary>
    Public Function SaveCustSettings() As Boolean

        Dim sSQL As String
        Dim bResult As Boolean
        Dim bTransStarted As Boolean
        Dim bErrOccurred As Boolean
        Dim lRecsAffected As Long

        Try

            ' Returning here still runs the Finally block, so CloseConnection is called even
            ' though no connection was opened.
            If ValidateCommonForAbbReport() = False Then Return False

            ' The WHERE clause matches on application name only, so every row with that
            ' Application_Name gets the same values.
            sSQL = "UPDATE  tblCustomerSettings  " & _
                "SET UserName=" & moGlobalGen.QuotedString(msUserName, False) & _
                ",Header=" & moGlobalGen.QuotedString(msCustHeader, False) & _
                ",Comments=" & moGlobalGen.QuotedString(msCustComments, False) & _
                ",CustomerLogoFile=" & moGlobalGen.QuotedString(msCustLogoFileName, False) & _
                ",CustomerLogoAlignment=" & moGlobalGen.QuotedString(msCustLogoAlign, False) & _
                " WHERE Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

            With moDatabase

                bResult = .OpenConnection
                If bResult = True Then
                    ' Presetting the result to False means an exception thrown further on returns
                    ' False, because the Catch block never assigns the result.
                    SaveCustSettings = False
                    bTransStarted = True
                    bErrOccurred = False
                    lRecsAffected = .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                    ' Zero rows affected means no settings row exists for this application, and
                    ' that counts as failure. ErrorMsg is copied only when the database reported
                    ' one, so msErrorMsg may otherwise keep its earlier text.
                    If lRecsAffected <= 0 Then
                        bResult = False
                        bErrOccurred = True
                        If .ErrorMsg <> "" Then msErrorMsg = .ErrorMsg
                    ' Rows were changed but the database still reported an error; this is treated
                    ' as an error and leads to the rollback below.
                    ElseIf .ErrorMsg = "" Then
                        bResult = True
                    Else
                        bErrOccurred = True
                    End If
                    'Either commit or rollback
                    If bTransStarted = True Then
                        ' bErrOccurred alone decides between RollbackTrans and CommitTrans, and
                        ' the final result follows that choice.
                        If bErrOccurred = True Then
                            .RollbackTrans()
                            bResult = False
                        Else
                            .CommitTrans()
                            bResult = True
                        End If
                    End If
                Else
                    ' A failed OpenConnection leaves bResult False, so the method returns False
                    ' with the database message.
                    msErrorMsg = .ErrorMsg
                End If

            End With

            SaveCustSettings = bResult

        Catch oExcept As Exception
            moException.HandleException(oExcept)
        Finally
            ' Runs on every path, including a validation failure and an exception.
            moDatabase.CloseConnection()
        End Try

    End Function

    ''' <summary>
    ''' Collects the name and type of each report stored for msReportType and msApplicationName into
    ''' moReportList, and returns True when that list ends up non-empty.
    ''' </summary>
    Friend Function ReadReportList() As Boolean

        Dim oData As IDataReader
        Dim bResult As Boolean
        Dim sReportName As String
        Dim sReportType As String
        Dim sSQL As String
        Dim oTemp As New structReportList
        Dim sMsg As String

        Try
            Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(353)
            RaiseEvent ShowStatus(sMsg)

            'Validate Connection String
            bResult = ValidateCommon()

            'Establish Database Connection
            If bResult = True Then
                bResult = moDatabase.OpenConnection
            End If

            'Read Available Report Names
            If bResult = True Then
                ' Both filter values pass through QuotedString before being joined into the SQL
                ' text.
                sSQL = "SELECT ReportName,ReportType FROM tblReportName " & _
                " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

                oData = moDatabase.ExecuteQuery(CommandType.ExecuteReader, sSQL)

                ' The reader is used only when the query reported no error. On error oData may be
                ' unusable, and the Nothing check below guards the close.
                If moDatabase.ErrorMsg = "" Then
                    While oData.Read
                        sReportName = ""
                        sReportType = ""
                        moDatabase.Reader_GetFieldValue(oData, sReportName, "ReportName")
                        moDatabase.Reader_GetFieldValue(oData, sReportType, "ReportType")
                        ' A row with an empty name or an empty type is skipped rather than added.
                        If sReportName <> "" And sReportType <> "" Then
                            ' Entries are appended to whatever moReportList already holds, because
                            ' the list is not cleared in this method.
                            moReportList.Add(New structReportList(sReportName, sReportType))
                        End If
                    End While
                    ' The count includes entries present before this call, so a list filled
                    ' earlier still yields True even when this query adds nothing.
                    If moReportList.Count > 0 Then
                        bResult = True
                    Else
                        bResult = False
                        msErrorMsg = GetLangString(341)
                    End If
                Else
                    bResult = False
                    msErrorMsg = moDatabase.ErrorMsg
                End If

                ' The reader is closed here, before Finally closes the connection.
                If Not oData Is Nothing Then
                    oData.Close()
                    oData = Nothing
                End If

            End If

        Catch oEx As Exception
            ' Any exception gives False with a generic message; the log note is added only when
            ' the exception handler writes to a log.
            bResult = False
            msErrorMsg = GetLangString(342)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(oEx)
        Finally
            moDatabase.CloseConnection()
            ' An empty status string clears the status text that was raised at the start.
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
        Return bResult

    End Function


    ''' <summary>
    ''' Returns True once the general properties and sections have loaded, and then also loads the
    ''' customer settings. msReportName is an input in maintenance mode and an output otherwise.
    ''' </summary>
    Public Function ReadReport() As Boolean

        'Read The Report Layout Specfications Based On The Report Type (& Application Name)

        Dim bResult As Boolean
        Dim oData As IDataReader
        Dim sSQL As String = ""
        Dim sMsg As String
        Dim sIsDefaultTemplate As String = ""
        Dim sIsMasterTemplate As String = ""

        Try

            Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(354)
            RaiseEvent ShowStatus(sMsg)

            'Initialise 'SaveCustomReportDef' trigger
            msCurrentReportDefinition = ""

            ' Outside maintenance mode an empty msReportName passes validation, because the
            ' default row is chosen instead of a named one.
            bResult = ValidateReportRead()

            If bResult = True Then

                sMsg = GetLangString(355) & " " & msReportType
                RaiseEvent ShowStatus(sMsg)

                With moDatabase

                    bResult = .OpenConnection
                    If bResult = True Then

                        'Read Report General Properties First
                        If gbMaintenanceMode = True Then
                            ' Maintenance mode loads the report named in msReportName, so a
                            ' specific template can be edited.
                            sSQL = "SELECT tblGeneral.*,tblReportName.ReportName,tblReportName.SystemReport,tblReportName.IsDefault  " & _
                            "FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId=tblGeneral.ReportId " & _
                            " WHERE tblReportName.ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                            " AND tblReportName.ReportName=" & moGlobalGen.QuotedString(msReportName, False) & _
                            " AND tblReportName.Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)
                        Else
                            sSQL = "SELECT tblGeneral.*,tblReportName.ReportName,tblReportName.SystemReport,tblReportName.IsDefault  " & _
                            "FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId=tblGeneral.ReportId " & _
                            " WHERE tblReportName.ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                            " AND tblReportName.IsDefault='Y'" & _
                            " AND tblReportName.Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)
                        End If

                        oData = .ExecuteQuery(CommandType.ExecuteReader, sSQL)
                        If .ErrorMsg <> "" Then
                            msErrorMsg = .ErrorMsg
                            bResult = False
                        End If

                        If bResult = True Then
                            ' Only the first matching row is used, and any further rows are
                            ' ignored. No row at all gives the not-found message.
                            If oData.Read Then
                                .Reader_GetFieldValue(oData, msReportName, "ReportName")
                                .Reader_GetFieldValue(oData, mlReportId, "ReportId")
                                .Reader_GetFieldValue(oData, sIsMasterTemplate, "SystemReport")
                                .Reader_GetFieldValue(oData, sIsDefaultTemplate, "IsDefault")
                                ' Only the exact value "Y" sets a flag, so an empty or any other
                                ' value leaves it False.
                                If sIsMasterTemplate = "Y" Then
                                    mbMasterTemplate = True
                                Else
                                    mbMasterTemplate = False
                                End If
                                If sIsDefaultTemplate = "Y" Then
                                    mbDefault = True
                                Else
                                    mbDefault = False
                                End If
                                ' ReadGeneralProperties reads the remaining tblGeneral columns
                                ' from this same reader row, so the reader must still be open and
                                ' positioned here.
                                bResult = ReadGeneralProperties(oData)
                                If bResult = True Then
                                    ' The loaded definition is marked as an existing record.
                                    muStatus = ModifyStatus.OLD_RCD
                                End If
                            Else
                                bResult = False
                                msErrorMsg = GetLangString(343)
                            End If
                        End If

                        ' The reader is closed before ReadSections runs.
                        If Not oData Is Nothing Then
                            oData.Close()
                            oData = Nothing
                        End If

                        If bResult = True Then
                            bResult = ReadSections()
                            ' The change flag is reset after ReadSections whether or not it
                            ' succeeded.
                            mbDefaultTemplateChanged = False
                        End If

                    Else
                        msErrorMsg = .ErrorMsg
                        bResult = False
                    End If

                End With

            End If

            If bResult = True Then
                ' Set only on success, so an empty msCurrentReportDefinition shows that no
                ' definition is loaded.
                msCurrentReportDefinition = msReportType
                ' The customer settings result cannot change the outcome: on failure bResult stays
                ' True, and only msErrorMsg may hold that method's message.
                If Me.ReadCustomerSettings Then
                    bResult = True
                End If
            End If

        Catch oExcept As Exception
            bResult = False
            msErrorMsg = GetLangString(318)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(oExcept)
        Finally
            moDatabase.CloseConnection()
            ' On failure the report name and type are appended to the message. In normal mode the
            ' name may already be the one read from the default row.
            If bResult = False Then
                If msReportName <> "" Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(73) & " '" & msReportName & "'"
                If msReportType <> "" Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(74) & " '" & msReportType & "'"
            End If
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default
        End Try
        Return bResult

    End Function

    ''' <summary>
    ''' Loads the five customer fields for msApplicationName from tblCustomerSettings and sets up
    ''' moCustLogo from them. Returns False when validation, the connection or the query fails, or
    ''' when no row exists.
    ''' </summary>
    Public Function ReadCustomerSettings() As Boolean

        Dim bResult As Boolean
        Dim sSQL As String
        Dim oData As System.Data.IDataReader
        Dim sMsg As String

        Try
            bResult = False
            Cursor.Current = Cursors.WaitCursor
            'Validate Connection String
            bResult = ValidateCommonForAbbReport()

            If bResult = True Then

                sMsg = GetLangString(355) & " " & msApplicationName
                RaiseEvent ShowStatus(sMsg)

                ' SELECT * is used, and the columns are then picked by name from the first row.
                sSQL = "SELECT *  FROM tblCustomerSettings  WHERE Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

                With moDatabase

                    'Establish Database Connection
                    bResult = .OpenConnection

                    If bResult = True Then

                        'Get Customer Settings
                        oData = .ExecuteQuery(CommandType.ExecuteReader, sSQL)

                        If .ErrorMsg <> "" Then
                            msErrorMsg = .ErrorMsg
                            bResult = False
                        Else
                            bResult = True
                        End If

                        If bResult = True Then

                            ' Only the first row is read. A missing row gives the same not-found
                            ' message that ReadReport uses.
                            If oData.Read Then

                                .Reader_GetFieldValue(oData, msUserName, "UserName")
                                .Reader_GetFieldValue(oData, msCustHeader, "Header")
                                .Reader_GetFieldValue(oData, msCustComments, "Comments")
                                .Reader_GetFieldValue(oData, msCustLogoFileName, "CustomerLogoFile")
                                .Reader_GetFieldValue(oData, msCustLogoAlign, "CustomerLogoAlignment")

                                ' The customer logo gets a fixed height and width of 2 and 2, not
                                ' the mnLogoHeight and mnLogoWidth values read for the report
                                ' logos.
                                bResult = SetGraphicsProperties(moCustLogo, msCustLogoFileName, msCustLogoAlign, 2, 2)
                            Else
                                bResult = False
                                msErrorMsg = GetLangString(343)
                            End If
                        End If


                        If Not oData Is Nothing Then
                            oData.Close()
                            oData = Nothing
                        End If
                    Else
                        ' bResult is already False from OpenConnection, so only the message needs
                        ' setting.
                        msErrorMsg = .ErrorMsg
                    End If

                End With

            End If

        Catch ex As Exception
            ' An exception returns bResult as it stood, with no message and no call to
            ' HandleException. The Finally block still closes the connection and resets the cursor
            ' first.
            Return bResult
        Finally

            moDatabase.CloseConnection()

            'Set status text to empty and set cursor to default
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            Cursor.Current = Cursors.Default

        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Succeeds unless the connection details fail ValidateCommon, or maintenance mode is on with
    ''' no report name given.
    ''' </summary>
    Private Function ValidateReportRead() As Boolean

        Try
            'Indicate succss by default
            ValidateReportRead = True

            'Validate Connection String
            If ValidateCommon() = False Then
                Return False
            End If

            'Validate ReportName In Maintenance Mode
            If msReportName = "" And gbMaintenanceMode = True Then
                ValidateReportRead = False
                msErrorMsg = GetLangString(100)
            End If

        Catch oExcept As Exception
            ValidateReportRead = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(oExcept)
        Finally
            'NOP
        End Try

    End Function

    ''' <summary>
    ''' Unpacks the current row of oDataReader into the report's general settings in a fixed order.
    ''' Each stage runs only if the one before returned True, so a failure stops reading the later
    ''' columns and leaves those elements with their previous values.
    ''' </summary>
    Private Function ReadGeneralProperties(ByVal oDataReader As IDataReader) As Boolean

        Dim bResult As Boolean
        Dim oFont As cFont
        Dim oName As System.Drawing.Font
        Dim sDateLocation As String = ""
        Dim sPageLocation As String = ""
        Dim sFileName As String = ""
        Dim sFileAlign As String = ""
        Dim nMarginTop As Single
        Dim nMarginBottom As Single
        Dim nMarginLeft As Single
        Dim nMarginRight As Single
        Dim sPortrait As String = ""
        Dim lColor As Long
        Dim nFontSize As Integer
        Dim sBold As String = ""
        Dim sItalic As String = ""
        Dim sText As String = ""
        Dim sFontName As String = ""
        Dim sShortFileName As String = ""
        Dim sPaperSize As String = ""
        oName = Nothing

        Try
            oFont = New cFont

            ' oName receives a font from cFont, and its Name and Size are used below as fallbacks.
            ' This bResult is overwritten before it is ever checked.
            bResult = oFont.GetFont(oName)

            Cursor.Current = Cursors.WaitCursor

            With moDatabase

                .Reader_GetFieldValue(oDataReader, mlReportId, "ReportID")
                .Reader_GetFieldValue(oDataReader, msReportDescription, "ReportDesc")
                .Reader_GetFieldValue(oDataReader, sPageLocation, "PageLocation")

                ' A value other than these three leaves muPageNoLocation as it was.
                Select Case sPageLocation
                    Case "None"
                        muPageNoLocation = EnumPageNoLocation.None
                    Case "Header"
                        muPageNoLocation = EnumPageNoLocation.Header
                    Case "Footer"
                        muPageNoLocation = EnumPageNoLocation.Footer
                End Select

                .Reader_GetFieldValue(oDataReader, sDateLocation, "DateLocation")

                ' Only "None" and "Header" are mapped, so any other text, such as "Footer", leaves
                ' muDateLocation unchanged.
                Select Case sDateLocation
                    Case "None"
                        muDateLocation = EnumDateLocation.None
                    Case "Header"
                        muDateLocation = EnumDateLocation.Header
                End Select

                .Reader_GetFieldValue(oDataReader, mnLogoHeight, "GraphicsMaxHeight")
                .Reader_GetFieldValue(oDataReader, mnLogoWidth, "GraphicsMaxWidth")
                .Reader_GetFieldValue(oDataReader, sFileName, "GraphicsFileName")


                ' A stored path that no longer exists is retried as the bare file name in the
                ' application's startup folder. For example, a missing C:\old\logo.bmp becomes
                ' StartupPath\logo.bmp, and if that is also missing the path becomes empty.
                If Not File.Exists(sFileName) Then
                    sShortFileName = ExtractFileName(sFileName)
                    sFileName = System.Windows.Forms.Application.StartupPath & "\" & sShortFileName
                    If Not File.Exists(sFileName) Then
                        sFileName = ""
                    End If
                End If

                .Reader_GetFieldValue(oDataReader, sFileAlign, "GraphicsFileAlign")

                ' Both logos share the same maximum height and width read above.
                bResult = SetGraphicsProperties(moLogo1, sFileName, sFileAlign, mnLogoHeight, mnLogoWidth)
                If bResult = True Then

                    ' The second logo path gets no startup-folder fallback; it is passed on
                    ' exactly as read.
                    .Reader_GetFieldValue(oDataReader, sFileName, "GraphicsFileName2")
                    .Reader_GetFieldValue(oDataReader, sFileAlign, "GraphicsFileAlign2")

                    bResult = SetGraphicsProperties(moLogo2, sFileName, sFileAlign, mnLogoHeight, mnLogoWidth)
                    If bResult = True Then

                        .Reader_GetFieldValue(oDataReader, sPortrait, "PrintPortrait")
                        .Reader_GetFieldValue(oDataReader, nMarginLeft, "MarginLeft")
                        .Reader_GetFieldValue(oDataReader, nMarginRight, "MarginRight")
                        .Reader_GetFieldValue(oDataReader, nMarginTop, "MarginTop")
                        .Reader_GetFieldValue(oDataReader, nMarginBottom, "MarginBottom")
                        .Reader_GetFieldValue(oDataReader, sPaperSize, "PaperSize")

                        ' Orientation, the four margins and the paper size are handed to
                        ' SetPageSettings together.
                        bResult = SetPageSettings(moPageSettings, sPortrait, nMarginLeft, nMarginRight, nMarginTop, nMarginBottom, sPaperSize)
                        If bResult = True Then

                            .Reader_GetFieldValue(oDataReader, sText, "Title")
                            .Reader_GetFieldValue(oDataReader, sFontName, "TitleFontName")
                            .Reader_GetFieldValue(oDataReader, nFontSize, "TitleFontSize")
                            .Reader_GetFieldValue(oDataReader, sBold, "TitleBold")
                            .Reader_GetFieldValue(oDataReader, sItalic, "TitleItalic")
                            .Reader_GetFieldValue(oDataReader, sFileAlign, "TitleAlign")
                            .Reader_GetFieldValue(oDataReader, lColor, "TitleColor")

                            ' Only a single space triggers the default font name; an empty name is
                            ' passed through unchanged. A size of 0 takes the default font's
                            ' Single size, converted to Integer (for example 8.25 becomes 8).
                            If sFontName = " " Then sFontName = oName.Name
                            If nFontSize = 0 Then nFontSize = oName.Size

                            ' The Title columns fill moReportHeader, while the Header columns
                            ' below fill moPageHeader.
                            bResult = SetTextElementProperties(moReportHeader, sText, sFontName, nFontSize, sBold, sItalic, lColor, sFileAlign)
                            If bResult = True Then

                                .Reader_GetFieldValue(oDataReader, sText, "Header")
                                .Reader_GetFieldValue(oDataReader, sFontName, "HeaderFontName")
                                .Reader_GetFieldValue(oDataReader, nFontSize, "HeaderFontSize")
                                .Reader_GetFieldValue(oDataReader, sBold, "HeaderBold")
                                .Reader_GetFieldValue(oDataReader, sItalic, "HeaderItalic")
                                .Reader_GetFieldValue(oDataReader, sFileAlign, "HeaderAlign")
                                .Reader_GetFieldValue(oDataReader, lColor, "HeaderColor")

                                If sFontName = " " Then sFontName = oName.Name
                                If nFontSize = 0 Then nFontSize = oName.Size

                                ' The sText, sFontName, size, style, alignment and colour
                                ' variables are reused for each element and reloaded from that
                                ' element's own columns.
                                bResult = SetTextElementProperties(moPageHeader, sText, sFontName, nFontSize, sBold, sItalic, lColor, sFileAlign)
                                If bResult = True Then

                                    .Reader_GetFieldValue(oDataReader, sText, "Footer")
                                    .Reader_GetFieldValue(oDataReader, sFontName, "FooterFontName")
                                    .Reader_GetFieldValue(oDataReader, nFontSize, "FooterFontSize")
                                    .Reader_GetFieldValue(oDataReader, sBold, "FooterBold")
                                    .Reader_GetFieldValue(oDataReader, sItalic, "FooterItalic")
                                    .Reader_GetFieldValue(oDataReader, sFileAlign, "FooterAlign")
                                    .Reader_GetFieldValue(oDataReader, lColor, "FooterColor")

                                    If sFontName = " " Then sFontName = oName.Name
                                    If nFontSize = 0 Then nFontSize = oName.Size

                                    ' The Footer columns go to moPageFooter.
                                    bResult = SetTextElementProperties(moPageFooter, sText, sFontName, nFontSize, sBold, sItalic, lColor, sFileAlign)
                                    If bResult = True Then

                                        .Reader_GetFieldValue(oDataReader, sText, "Comments")
                                        .Reader_GetFieldValue(oDataReader, sFontName, "CommentsFontName")
                                        .Reader_GetFieldValue(oDataReader, nFontSize, "CommentsFontSize")
                                        .Reader_GetFieldValue(oDataReader, sBold, "CommentsBold")
                                        .Reader_GetFieldValue(oDataReader, sItalic, "CommentsItalic")
                                        .Reader_GetFieldValue(oDataReader, sFileAlign, "CommentsAlign")
                                        .Reader_GetFieldValue(oDataReader, lColor, "CommentsColor")

                                        If sFontName = " " Then sFontName = oName.Name
                                        If nFontSize = 0 Then nFontSize = oName.Size

                                        ' The Comments columns go to moReportFooter, and this
                                        ' final result becomes the method's result.
                                        bResult = SetTextElementProperties(moReportFooter, sText, sFontName, nFontSize, sBold, sItalic, lColor, sFileAlign)

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End With

        Catch oEx As Exception
            ' The same load-failure message as ReadReport is used, so the caller's message does
            ' not depend on which stage threw.
            bResult = False
            msErrorMsg = GetLangString(318)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(oEx)
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return bResult

    End Function

    ''' <summary>
    ''' Applies text, font, alignment and colour to the element that was passed in. Returns True, or
    ''' False when an exception occurs.
    ''' </summary>
    Private Function SetTextElementProperties(ByRef moTextElement As cTextElement, ByVal sText As String, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sBold As String, ByVal sItalic As String, ByVal lColor As Long, ByVal sAlign As String) As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            With moTextElement

                .Text = sText
                SetFontProperties(.Font, sFontName, iFontSize, sBold, sItalic)

                ' Alignment text other than Left, Center or Right leaves the element's Align
                ' unchanged.
                Select Case sAlign
                    Case "Left"
                        .Align = Alignments.LeftAlign
                    Case "Center"
                        .Align = Alignments.CenterAlign
                    Case "Right"
                        .Align = Alignments.RightAlign
                End Select

                ' The Long is narrowed to a 32-bit ARGB value, with alpha in the high byte. For
                ' example, -16777216 gives opaque black, while 255 gives blue with alpha 0. A
                ' value outside the Integer range throws and lands in the Catch block.
                .Color = Color.FromArgb(lColor)

            End With

            Return True

        Catch oEx As Exception
            ' The function result is never assigned on this path, so it returns False. Unlike the
            ' other helpers, the exception is not passed to HandleException.
            msErrorMsg = GetLangString(313)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Copies the path, alignment and size onto the given graphics object. Returns True, or False
    ''' after an exception.
    ''' </summary>
    Private Function SetGraphicsProperties(ByRef oGraphics As cGraphics, ByVal sFileName As String, ByVal sAlign As String, ByVal nHeight As Single, ByVal nWidth As Single) As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor

            With oGraphics

                .FilePath = sFileName

                ' As with text elements, unknown alignment text leaves Alignment as it was.
                Select Case sAlign
                    Case "Left"
                        .Alignment = Alignments.LeftAlign
                    Case "Center"
                        .Alignment = Alignments.CenterAlign
                    Case "Right"
                        .Alignment = Alignments.RightAlign
                End Select

                ' Height and width are stored exactly as passed. ReadGeneralProperties passes the
                ' maximum logo size, and ReadCustomerSettings passes 2 and 2.
                .Height = nHeight
                .Width = nWidth

            End With

            Return True

        Catch oEx As Exception
            ' The result stays False because it is never assigned here, and the exception is
            ' passed to HandleException.
            msErrorMsg = GetLangString(314)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(oEx)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function
End Class
