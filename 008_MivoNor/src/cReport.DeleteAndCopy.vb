' Handles saving one column's edits to the database, marking the report as modified when its parts
' change, and deleting or copying a whole report. DeleteReport and CopyReport each run a
' validation function first, then open the connection and run their changes inside one
' transaction. They roll back on any failure and close the connection when done. Database failures
' are found by checking moDatabase.ErrorMsg for text rather than by catching exceptions. Failure
' text is left in msErrorMsg for the caller, and the ShowStatus event plus the wait cursor are set
' at the start of an operation and cleared in Finally.
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports ZenroMex.ConvertTools
Imports C1.C1Preview
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Partial Public Class cReport

#Region "Data Members"
    ''' <summary>
    ''' Chosen output format, checked by ValidateStartReport whenever mbSaveToFile is set; NotSet
    ''' counts as no choice made.
    ''' </summary>
    Private muOutPutFormat As mEnumerations.EnumOututFormat
    ''' <summary>
    ''' When True, the report is to be saved to a file, so ValidateStartReport requires
    ''' muOutPutFormat to be set.
    ''' </summary>
    Private mbSaveToFile As Boolean

#End Region

#Region "Internal Methods"

    ''' <summary>
    ''' Writes one column's pending change according to its Status: MOD_RCD rewrites the existing
    ''' tblReportDetails row, NEW_RCD raises the section's NoOfColumns and inserts the row, and
    ''' DEL_RCD deletes the row, lowers NoOfColumns and renumbers the later columns. The result
    ''' starts True; only the MOD_RCD save result and the Catch block change it.
    ''' </summary>
    Private Function SaveColumn(ByVal oColumn As cColumn, ByVal iSectionId As Integer) As Boolean
        Dim iCount As Integer
        Dim sSql As String
        Dim oData As DataSet
        Dim oSection As cSection
        Dim iColCount As Integer
        Dim sTempStr As String
        Dim oRow As DataRow
        Dim color As System.Drawing.Color

        Try
           
            Cursor.Current = Cursors.WaitCursor
            ' Status text is language string 361 followed by the column id, e.g. "... 3" while
            ' column 3 is saved.
            sTempStr = GetLangString(361) & " " & CStr(oColumn.ColId)
            RaiseEvent ShowStatus(sTempStr)

            SaveColumn = True
            If oColumn.Status = ModifyStatus.MOD_RCD Then
                ' Save the COlumn on the Database
                sSql = "SELECT * FROM tblReportDetails WHERE ReportId=" & mlReportId & " AND SectionId=" & CStr(iSectionId) & " AND ColNumber=" & oColumn.ColId
                ' The row is found by report, section and column number; if no row matches,
                ' Rows(0) throws and the Catch returns False with message 325.
                oData = moDatabase.GetDataSet(sSql, "tblReportDetails")
                oRow = oData.Tables("tblReportDetails").Rows(0)
                'Move the data from Collection Object into DataRow Object
                oRow.BeginEdit()
                oRow("ColDesc") = oColumn.Description
                If oColumn.Visible = True Then
                    oRow("ColVisible") = "Y"
                Else
                    oRow("ColVisible") = "N"
                End If
                oRow("ColWidth") = oColumn.Width
                oRow("ColFormat") = oColumn.ColumnFormat
                oRow("ColText") = oColumn.HeaderText
                oRow("HeaderFont") = oColumn.HeaderFont.Name
                oRow("HeaderSize") = oColumn.HeaderFont.Size
                sTempStr = ""
                ' Font style is stored as text: "Regular" when neither flag is set, otherwise
                ' "Bold", "Italic" or, with both set, "Bold" & "Italic" = "BoldItalic". The same
                ' encoding is used for the detail font below.
                If oColumn.HeaderFont.Bold = False And oColumn.HeaderFont.Italic = False Then
                    sTempStr = "Regular"
                Else
                    If oColumn.HeaderFont.Bold = True Then
                        sTempStr = "Bold"
                    End If
                    If oColumn.HeaderFont.Italic = True Then
                        sTempStr = sTempStr & "Italic"
                    End If
                End If
                oRow("HeaderBold") = sTempStr
                oRow("HeaderAlign") = GetAlignmentForDB(oColumn.HeaderAlignment)
                ' Colors are stored as signed 32-bit ARGB integers, e.g. opaque red (A=255, R=255)
                ' becomes -65536.
                oRow("HeaderColor") = oColumn.HeaderFontColor.ToArgb
                oRow("DetailFont") = oColumn.DetailFont.Name
                oRow("DetailSize") = oColumn.DetailFont.Size
                sTempStr = ""
                If oColumn.DetailFont.Bold = False And oColumn.DetailFont.Italic = False Then
                    sTempStr = "Regular"
                Else
                    If oColumn.DetailFont.Bold = True Then
                        sTempStr = "Bold"
                    End If
                    If oColumn.DetailFont.Italic = True Then
                        sTempStr = sTempStr & "Italic"
                    End If
                End If
                oRow("DetailBold") = sTempStr
                oRow("DetailAlign") = GetAlignmentForDB(oColumn.DetailAlignment)
                oRow("DetailColor") = oColumn.DetailFontColor.ToArgb
                oRow("OrderNo") = oColumn.OrderNo
                'Remove the card/row-oriented format and add a proper row label column.
                oRow("DetailWidth") = oColumn.DetailWidth
                oRow.EndEdit()
                ' The edited table is passed back with the same SELECT text that loaded it; on
                ' failure the database's error text is kept for the caller.
                SaveColumn = moDatabase.Save_To_Database(oData.Tables("tblReportDetails"), sSql)
                If SaveColumn = False Then
                    msErrorMsg = moDatabase.ErrorMsg
                End If
                oRow = Nothing
                oData.Dispose()
                oData = Nothing
            Else
                ' A new column's ColId becomes the section's column count, e.g. adding a fourth
                ' column with ColId 4 sets NoOfColumns to 4. The details row is inserted only if
                ' the section row was actually updated.
                If oColumn.Status = ModifyStatus.NEW_RCD Then
                    ' the below line is modified as per the Sec. Name (it was Section.)
                    sSql = "UPDATE tblsections SET  NoOfColumns = " & oColumn.ColId & " WHERE REportID = " & mlReportId & " AND SectionID = " & CStr(iSectionId)
                    If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql) > 0 Then
                        'Update thsi in tblReport Details 
                        InsertIntoTable_ReportDetails(oColumn, iSectionId)
                    End If
                Else
                    If oColumn.Status = ModifyStatus.DEL_RCD Then
                        'Update the Number of Column in tblSection
                        ' Back the column in Section Object, Name renaming was again made as menstioned above.
                        oSection = New cSection
                        ' The new count is taken from the in-memory section, which still holds the
                        ' column being deleted, hence the minus one: five columns give 4. If no
                        ' section id matches, iColCount stays 0.
                        For iCount = 0 To moSections.Count - 1
                            If moSections(iCount).Id = iSectionId Then
                                iColCount = moSections(iCount).Columns.Count - 1

                            End If
                        Next
                        ' The three statements form a chain, each running only if the one before
                        ' affected at least one row.
                        sSql = "DELETE  * FROM tblReportDetails WHERE ReportID = " & mlReportId & " AND SectionID = " & CStr(iSectionId) & " AND ColNumber  = " & oColumn.ColId
                        If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql) > 0 Then
                            'Number of Column Field in tblSection
                            sSql = "UPDATE tblSections SET NoOfColumns = " & iColCount & " WHERE ReportID = " & mlReportId & " AND SectionID = " & CStr(iSectionId)
                            If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql) > 0 Then
                                ' Closes the gap left by the deleted column: removing column 2 of
                                ' 5 turns 3, 4, 5 into 2, 3, 4. When the last column is deleted
                                ' this affects no rows and the result stays True.
                                sSql = "UPDATE tblReportDetails SET ColNumber = ColNumber - 1 WHERE ReportID = " & mlReportId & " AND SectionID = " & CStr(iSectionId) & " AND ColNumber > " & oColumn.ColId
                                If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql) > 0 Then
                                    SaveColumn = True
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception returns False with message 325; string 308 is added when the exception
            ' handler writes to a log.
            SaveColumn = False
            msErrorMsg = GetLangString(325)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        Finally
            sTempStr = ""
            RaiseEvent ShowStatus(sTempStr)
            Cursor.Current = Cursors.Default
            SaveColumn = SaveColumn
        End Try
    End Function

    ''' <summary>
    ''' Only an unchanged (OLD_RCD) report becomes MOD_RCD; other states, such as NEW_RCD, are left
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateStatus()
        If muStatus = ModifyStatus.OLD_RCD Then
            muStatus = ModifyStatus.MOD_RCD
        End If
    End Sub

    ''' <summary>
    ''' Changes to either logo, the page or report header and footer text, or the page settings all
    ''' mark the report as modified through UpdateStatus.
    ''' </summary>
    Private Sub moLogo1_GraphicsChanged() Handles moLogo1.GraphicsChanged
        UpdateStatus()
    End Sub

    Private Sub moLogo2_GraphicsChanged() Handles moLogo2.GraphicsChanged
        UpdateStatus()
    End Sub

    Private Sub moPageFooter_TextChanged() Handles moPageFooter.TextChanged
        UpdateStatus()
    End Sub

    Private Sub moPageHeader_TextChanged() Handles moPageHeader.TextChanged
        UpdateStatus()
    End Sub

    Private Sub moPageSettings_PageSettingChanged() Handles moPageSettings.PageSettingChanged
        UpdateStatus()
    End Sub

    Private Sub moReportFooter_TextChanged() Handles moReportFooter.TextChanged
        UpdateStatus()
    End Sub

    Private Sub moReportHeader_TextChanged() Handles moReportHeader.TextChanged
        UpdateStatus()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Removes the report named by msReportType, msReportName and msApplicationName from
    ''' tblReportName. If no default report of that type is left, it makes a system report the
    ''' default, then drops the name from moReportList. The database steps share one transaction, so
    ''' a failed default reassignment also undoes the delete.
    ''' </summary>
    Public Function DeleteReport() As Boolean
        Dim sSql As String
        Dim i As Integer
        Dim sTempStr As String
        Dim bOuterResult As Boolean
        Dim iDefaultCount As Integer
        Dim objReportList As structReportList
        Dim bTransStarted As Boolean
        Try
            sTempStr = GetLangString(362)
            RaiseEvent ShowStatus(sTempStr)
            Cursor.Current = Cursors.WaitCursor
            ' Nothing is opened or changed unless validation passes; a failed check leaves its
            ' message in msErrorMsg.
            bOuterResult = ValidateReportDelete()
            If bOuterResult = True Then
                'open the connection
                If moDatabase.OpenConnection = True Then
                    sSql = "DELETE FROM tblReportName " & _
                           " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                           " AND ReportName=" & moGlobalGen.QuotedString(msReportName, False) & _
                           " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)
                    ' bTransStarted records that a transaction is open, so the Catch block rolls
                    ' back only when there is one.
                    moDatabase.BeginTrans()
                    bTransStarted = True
                    ' i holds the number of deleted rows; ExecuteQuery reports errors through
                    ' ErrorMsg, which is checked next.
                    i = moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                    If moDatabase.ErrorMsg = "" Then
                        ' Zero rows deleted means no report matched; the message lists the type
                        ' (string 74) and name (string 73) that were looked up.
                        If i > 0 Then
                            bOuterResult = True
                            ' Counts the defaults still left for this type and application after
                            ' the delete. For example, deleting the only default leaves 0, and
                            ' SetSystemReportAsDefault then chooses a replacement.
                            sSql = "SELECT COUNT(ReportId) as DefaultCount FROM tblReportName " & _
                               " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                           " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False) & _
                           " AND IsDefault='Y'"
                            iDefaultCount = CInt(moDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSql))
                            If moDatabase.ErrorMsg = "" Then
                                If iDefaultCount = 0 Then
                                    bOuterResult = SetSystemReportAsDefault()
                                End If
                                'the reports in the drop-down list still showed after delete
                                'loop through the list of reports and only include ones that are not deleted
                                If bOuterResult = True Then
                                    ' Only the first entry with a matching name is removed. Exit
                                    ' For is required because RemoveAt shifts later items down
                                    ' while the loop's upper bound stays fixed, so continuing
                                    ' would index past the end.
                                    For i = 0 To moReportList.Count - 1
                                        objReportList = moReportList(i)
                                        If objReportList.ReportName = msReportName Then
                                            moReportList.RemoveAt(i)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                bOuterResult = False
                                msErrorMsg = moDatabase.ErrorMsg
                            End If
                        Else
                            bOuterResult = False
                            msErrorMsg = GetLangString(326)
                            msErrorMsg = msErrorMsg & vbCrLf & GetLangString(74) & " '" & msReportType & "'"
                            msErrorMsg = msErrorMsg & vbCrLf & GetLangString(73) & " '" & msReportName & "'"
                        End If
                    Else
                        bOuterResult = False
                        msErrorMsg = moDatabase.ErrorMsg
                    End If

                    ' Commit only when the delete, the default check and the default reassignment
                    ' all succeeded; any failure undoes the delete.
                    If bOuterResult = True Then
                        moDatabase.CommitTrans()
                    Else
                        moDatabase.RollbackTrans()
                    End If
                    bTransStarted = False
                Else
                    bOuterResult = False
                    msErrorMsg = moDatabase.ErrorMsg
                End If
                moDatabase.CloseConnection()
            End If
        Catch ex As Exception
            ' An exception rolls back an open transaction, closes the connection and returns False
            ' with message 327.
            bOuterResult = False
            If bTransStarted = True Then
                moDatabase.RollbackTrans()
                bTransStarted = False
            End If
            moDatabase.CloseConnection()
            msErrorMsg = GetLangString(327)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        Finally
            sTempStr = ""
            RaiseEvent ShowStatus(sTempStr)
            Cursor.Current = Cursors.Default
            ' The result is assigned in Finally, so it is returned whether or not an exception
            ' occurred.
            DeleteReport = bOuterResult
        End Try
    End Function

    ''' <summary>
    ''' A delete needs the shared checks in ValidateCommon to pass and a non-empty report name; a
    ''' missing name gives message 100.
    ''' </summary>
    Private Function ValidateReportDelete() As Boolean
        Try
            ValidateReportDelete = True
            If ValidateCommon() = False Then
                ValidateReportDelete = False
            Else
                If msReportName = "" Then
                    ValidateReportDelete = False
                    msErrorMsg = GetLangString(100)
                End If
            End If
        Catch ex As Exception
            ValidateReportDelete = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Duplicates the report sSourceRptName under sTargetRptName within the current report type and
    ''' application. It checks that the source exists and the target does not, picks the next
    ''' ReportId, and then copies its rows from five tables in one transaction.
    ''' </summary>
    Public Function CopyReport(ByVal sSourceRptName As String, ByVal sTargetRptName As String) As Boolean
        Dim newReportId As Long
        Dim oldReportId As Long
        Dim sSql As String
        Dim bResult As Boolean
        Dim sTempStr As String
        Dim bTransStarted As Boolean
        Dim lDupReportId As Long
        Try
            Cursor.Current = Cursors.WaitCursor
            sTempStr = GetLangString(363)
            RaiseEvent ShowStatus(sTempStr)
            ' Both names must be non-empty before the connection is opened.
            bResult = ValidateCopy(sSourceRptName, sTargetRptName)
            If bResult = True Then
                'open connection
                bResult = moDatabase.OpenConnection
                If bResult = True Then
                    'check if Souce Report exists
                    bResult = IsExists(sSourceRptName, oldReportId)
                    If bResult = True AndAlso oldReportId <= 0 Then
                        bResult = False
                    End If
                    If bResult = True Then
                        'Check if the target already exists
                        bResult = IsExists(sTargetRptName, lDupReportId)
                        If bResult = True Then
                            If lDupReportId > 0 Then
                                bResult = False
                                msErrorMsg = GetLangString(328)
                            End If
                            If bResult = True Then
                                'now get the New Report Id
                                bResult = GetNewReportId(newReportId)
                            End If
                        End If
                    Else
                        ' Reached when the source lookup failed or found nothing; message 329
                        ' replaces any database text set by IsExists.
                        msErrorMsg = GetLangString(329)
                    End If
                Else
                    msErrorMsg = moDatabase.ErrorMsg
                End If
            End If

            ' The copy runs only when every check passed; otherwise bResult stays False and only
            ' the connection is closed.
            If bResult = True Then
                moDatabase.BeginTrans()
                bTransStarted = True

                ' Copy from tblReportname
                sSql = "SELECT " & newReportId & " AS ReportId," & _
                        moGlobalGen.QuotedString(sTargetRptName, False) & " AS ReportName,Application_Name,ReportType,'N' AS SystemReport,'N' AS IsDefault FROM tblReportName WHERE ReportId=" & oldReportId
                sSql = "INSERT INTO tblReportName " & sSql
                ' The row count is ignored and failure is read from ErrorMsg; throwing sends
                ' control to the Catch, which rolls back every insert made so far.
                moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                If moDatabase.ErrorMsg <> "" Then
                    Throw New Exception("Error occurred while copying report")
                End If
                'Copy tblGeneral
                sSql = "SELECT " & newReportId & " AS ReportId,ReportDesc,ReportFontName," & _
                       "ReportFontSize,GraphicsFileName,GraphicsFileAlign,GraphicsFileName2,GraphicsFileAlign2,MarginUnit,MarginLeft,MarginRight," & _
                       "MarginTop,MarginBottom,GraphicsMaxHeight,GraphicsMaxWidth,PageLocation," & _
                       "DateLocation,Title,TitleFontName,TitleFontSize,TitleBold,TitleItalic,TitleAlign," & _
                       "TitleColor,Header,HeaderFontName,HeaderFontSize,HeaderBold,HeaderItalic," & _
                       "HeaderAlign,HeaderColor,Footer,FooterFontName,FooterFontSize,FooterBold," & _
                       "FooterItalic,FooterAlign,FooterColor,PrintPortrait,Comments,CommentsFontName," & _
                       "CommentsFontSize,CommentsBold,CommentsItalic,CommentsAlign,CommentsColor,NoOfSections" & _
                       " FROM tblGeneral WHERE ReportId=" & oldReportId
                sSql = "INSERT INTO tblGeneral " & sSql
                moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                If moDatabase.ErrorMsg <> "" Then
                    Throw New Exception("Error occurred while copying report")
                End If
                'Copy tblSections
                sSql = "SELECT " & newReportId & " AS ReportId,SectionId,SectionVisible,SectionName,DefFontName," & _
                      "TitleText,TitleFontSize,TitleFontBold,TitleFontItalic,TitleAlign,TitleColor,TitleWrap," & _
                      "ColHeaderFontSize,ColHeaderFontBold,ColHeaderFontItalic,ColHeaderFontColor,ColHeaderWrap," & _
                      "DetailFontSize,DetailFontBold,DetailFontItalic,DetailFontColor,DetailWrap,NoOfColumns," & _
                      "NewpageBefore,TableBorderStyle,LineSpacing,CustomSpacing,SectionType,PosOnReport,SequenceNo" & _
                      " FROM tblSections WHERE ReportId=" & oldReportId
                sSql = "INSERT INTO tblSections " & sSql
                moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                If moDatabase.ErrorMsg <> "" Then
                    Throw New Exception("Error occurred while copying report")
                End If
                ''-- 2004/02/18 Added
                'Copy tblPositions
                sSql = "SELECT " & newReportId & " AS ReportId,SectionId,PositionOnReport" & _
                       " FROM tblPositions WHERE ReportId=" & oldReportId
                sSql = "INSERT INTO tblPositions " & sSql
                moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                If moDatabase.ErrorMsg <> "" Then
                    Throw New Exception("Error occurred while copying report")
                End If

                'Copy tblReportdetails
                sSql = "SELECT " & newReportId & " AS ReportId,SectionID,ColNumber,ColDesc,ColVisible," & _
                      "ColWidth,ColFormat,ColText,HeaderFont,HeaderSize,HeaderBold,HeaderAlign," & _
                      "HeaderColor,DetailFont,DetailSize,DetailBold,DetailAlign,DetailColor,OrderNo,DetailWidth" & _
                      " FROM tblReportDetails WHERE ReportId=" & oldReportId
                sSql = "INSERT INTO tblReportDetails " & sSql
                moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                If moDatabase.ErrorMsg <> "" Then
                    Throw New Exception("Error occurred while copying report")
                End If

                ' Commit happens only after all five inserts succeed, so a copy is either complete
                ' or absent.
                moDatabase.CommitTrans()
                bTransStarted = False
            End If

            moDatabase.CloseConnection()
        Catch ex As Exception
            ' Any failure rolls back an open transaction, closes the connection and returns False
            ' with message 330.
            bResult = False
            If bTransStarted = True Then
                moDatabase.RollbackTrans()
                bTransStarted = False
            End If
            moDatabase.CloseConnection()
            msErrorMsg = GetLangString(330)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)

        Finally
            sTempStr = ""
            RaiseEvent ShowStatus(sTempStr)
            Cursor.Current = Cursors.Default
            CopyReport = bResult
        End Try
    End Function

    ''' <summary>
    ''' Returns MAX(ReportId) + 1 through lReportId, e.g. a highest id of 41 gives 42. On an empty
    ''' table MAX returns NULL, the caller's value is kept and then incremented, so CopyReport's
    ''' initial 0 becomes 1.
    ''' </summary>
    Private Function GetNewReportId(ByRef lReportId As Long) As Boolean
        Dim sSql As String
        Dim oRetVal As Object = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            sSql = "SELECT MAX(ReportId) FROM tblReportName"
            oRetVal = moDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSql)
            'exectue the query
            If Not oRetVal Is Nothing AndAlso oRetVal IsNot System.DBNull.Value Then
                lReportId = moGlobalGen.CLng1(oRetVal)
            End If
            'new entry
            If moDatabase.ErrorMsg = "" Then
                'Now Increment the new ReportId
                lReportId = lReportId + 1
                GetNewReportId = True
            Else
                ' On a database error the id is not incremented and the error text is returned to
                ' the caller.
                msErrorMsg = moDatabase.ErrorMsg
                GetNewReportId = False
            End If
        Catch ex As Exception
            GetNewReportId = False
            msErrorMsg = GetLangString(331)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
            GetNewReportId = GetNewReportId
        End Try
    End Function

    ''' <summary>
    ''' Checks run in order and the first failure sets the message: common validation, then empty
    ''' source name (316), then empty target name (317).
    ''' </summary>
    Private Function ValidateCopy(ByVal sSourceRptName As String, ByVal sTargetRptName As String) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            ValidateCopy = True
            If ValidateCommon() = False Then
                ValidateCopy = False
            Else
                If sSourceRptName = "" Then
                    ValidateCopy = False
                    msErrorMsg = GetLangString(316)
                Else
                    If sTargetRptName = "" Then
                        ValidateCopy = False
                        msErrorMsg = GetLangString(317)
                    End If
                End If
            End If

        Catch ex As Exception
            ValidateCopy = False
            msErrorMsg = GetLangString(332)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
            ValidateCopy = ValidateCopy
        End Try
    End Function

    ''' <summary>
    ''' Looks up the id of sRptName within the current report type and application. True means only
    ''' that the query ran; callers read lReportId greater than 0 as meaning the report exists.
    ''' </summary>
    Private Function IsExists(ByVal sRptName As String, ByRef lReportId As Long) As Boolean
        Dim sSql As String
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Reset first, so a stale value from the caller is never returned as a found id.
            lReportId = 0
            sSql = "SELECT ReportId FROM tblReportName " & _
                    " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                    " AND ReportName=" & moGlobalGen.QuotedString(sRptName, False) & _
                    " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)
            ' The scalar result is placed directly in the Long; callers treat a result of 0 as no
            ' matching report.
            lReportId = moDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSql)
            If moDatabase.ErrorMsg = "" Then
                IsExists = True
            Else
                msErrorMsg = moDatabase.ErrorMsg
                IsExists = False
            End If
        Catch ex As Exception
            IsExists = False
            msErrorMsg = GetLangString(333)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
            IsExists = IsExists
        End Try
    End Function

    ''' <summary>
    ''' Saving to a file requires an output format; asking for a file while the format is still
    ''' NotSet fails with message 364.
    ''' </summary>
    Private Function ValidateStartReport() As Boolean
        Try
            ValidateStartReport = True
            If mbSaveToFile = True And muOutPutFormat = mEnumerations.EnumOututFormat.NotSet Then
                msErrorMsg = GetLangString(364)
                ValidateStartReport = False
            End If
        Catch ex As Exception
            ValidateStartReport = False
            msErrorMsg = GetLangString(365)
            If moException.WriteToLog = True Then msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            moException.HandleException(ex)
        End Try
    End Function

#End Region

End Class
