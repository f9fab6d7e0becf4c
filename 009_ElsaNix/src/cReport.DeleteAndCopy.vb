' Persists and manages saved report layouts: it saves one column's row according to that column's
' modify status, deletes a report, and copies a report and all its dependent rows under a new id.
' It also tracks whether the report has been modified and draws a single section. DeleteReport
' runs ValidateReportDelete, then does its database work inside one transaction. CopyReport runs
' ValidateCopy, resolves the source and target ids with IsExists, gets a fresh id from
' GetNewReportId, and then copies rows inside one transaction. The methods share moDatabase,
' msErrorMsg and muStatus, and the public ones report failure by returning False and leaving a
' message in msErrorMsg rather than throwing.
Option Strict Off
Option Explicit On

Imports PriroZo.mCommonGlobals
Imports ZenroMex.cUtilsGeneral
Imports C1.C1Preview
Imports System.Collections.ObjectModel
Imports System.Drawing.Printing
Imports System.Drawing


Partial Public Class cReport

#Region " Declarations "

#End Region

#Region " Private Functions/Sub "

    ''' <summary>
    ''' Chooses its action from oColumn.Status. MOD_RCD rewrites the existing tblReportDetails row
    ''' through a DataSet. NEW_RCD first raises the section's NoOfColumns and then inserts the row.
    ''' DEL_RCD deletes the row, lowers the count and renumbers the later columns. Any other status
    ''' takes no branch.
    ''' </summary>
    Private Function SaveColumn(ByVal oColumn As cColumn, ByVal iSectionId As Integer) As Boolean
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim iIndex As Integer
            Dim iCnt As Integer
            Dim sSqlString As String = ""
            Dim sMsg As String
            Dim oDataSet As DataSet
            Dim oSection As cSection
            Dim sFont As String = ""

            ' Puts the column id in the status text so the caller can show which column is being
            ' written.
            sMsg = GetLangString(CLng(361)) & " " & oColumn.ColId
            RaiseEvent ShowStatus(sMsg)

            ' Starts as True, so a column whose status matches none of the three branches (for
            ' example OLD_RCD) counts as saved without touching the database.
            SaveColumn = True 'Default value
            If oColumn.Status = ModifyStatus.MOD_RCD Then

                ' Fetches the single row keyed by report, section and column number. Rows(0) needs
                ' that row to exist; if it is absent, the index error lands in the Catch, which
                ' returns False with message 325.
                sSqlString = "SELECT * FROM tblReportDetails WHERE ReportId=" & mlReportId & _
                            " AND SectionId=" & iSectionId & _
                            " AND ColNumber=" & CStr(oColumn.ColId)

                oDataSet = moDatabase.GetDataSet(sSqlString, "tblReportDetails")
                With oDataSet.Tables("tblReportDetails").Rows(0)

                    ' BeginEdit and EndEdit bracket all field changes, so the row is updated as
                    ' one edit before it is handed to Save_To_Database.
                    .BeginEdit()
                    .Item("ColDesc") = oColumn.Description
                    If oColumn.Visible Then
                        .Item("ColVisible") = "Y"
                    Else
                        .Item("ColVisible") = "N"
                    End If
                    .Item("ColWidth") = oColumn.Width
                    .Item("ColFormat") = oColumn.ColumnFormat
                    .Item("ColText") = oColumn.HeaderText

                    'For HeaderFont 
                    .Item("HeaderFont") = oColumn.HeaderFont.Name
                    .Item("HeaderSize") = oColumn.HeaderFont.Size
                    ' Encodes the font style as text: "Regular" when neither flag is set, "Bold",
                    ' "Italic", or "BoldItalic" when both are set, because "Bold" is set first and
                    ' "Italic" is then appended.
                    sFont = ""
                    If Not oColumn.HeaderFont.Bold And Not oColumn.HeaderFont.Italic Then
                        sFont = "Regular"
                    Else
                        If oColumn.HeaderFont.Bold Then
                            sFont = "Bold"
                        End If
                        If oColumn.HeaderFont.Italic Then
                            sFont = sFont & "Italic"
                        End If
                    End If
                    .Item("HeaderBold") = sFont

                    ' The alignment goes through GetAlignmentForDB, and the colour is stored as
                    ' its ARGB integer, so opaque black is stored as -16777216.
                    .Item("HeaderAlign") = GetAlignmentForDB(oColumn.HeaderAlignment)
                    .Item("HeaderColor") = oColumn.HeaderFontColor.ToArgb()

                    'For Detail
                    .Item("DetailFont") = oColumn.DetailFont.Name
                    .Item("DetailSize") = oColumn.DetailFont.Size
                    ' Cleared again so the header's style text cannot carry over into the detail
                    ' style.
                    sFont = ""
                    If Not oColumn.DetailFont.Bold And Not oColumn.DetailFont.Italic Then
                        sFont = "Regular"
                    Else
                        If oColumn.DetailFont.Bold Then
                            sFont = "Bold"
                        End If
                        If oColumn.DetailFont.Italic Then
                            sFont = sFont & "Italic"
                        End If
                    End If
                    .Item("DetailBold") = sFont
                    .Item("DetailAlign") = GetAlignmentForDB(oColumn.DetailAlignment)
                    .Item("DetailColor") = oColumn.DetailFontColor.ToArgb()

                    .Item("OrderNo") = oColumn.OrderNo
                    .Item("DetailWidth") = oColumn.DetailWidth
                    .EndEdit()

                End With

                ' Passes the edited table together with the same SELECT text that loaded it. The
                ' Boolean result becomes the method's return value.
                SaveColumn = moDatabase.Save_To_Database(oDataSet.Tables("tblReportDetails"), sSqlString)

                If Not SaveColumn Then
                    msErrorMsg = moDatabase.ErrorMsg
                End If
                ' The DataSet is disposed only after the save, because Save_To_Database still
                ' reads its table.
                oDataSet.Dispose()
                oDataSet = Nothing

            ElseIf oColumn.Status = ModifyStatus.NEW_RCD Then
                ' Uses the new column's ColId as the section's column count, so adding column 3
                ' stores NoOfColumns = 3. The detail row is inserted only when this update touched
                ' a section row.
                sSqlString = "UPDATE tblsections SET  NoOfColumns = " & oColumn.ColId & _
                    " WHERE REportID = " & mlReportId & _
                    " AND SectionID = " & iSectionId

                If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString) > 0 Then
                    InsertIntoTable_ReportDetails(oColumn, iSectionId)
                End If

            ElseIf oColumn.Status = ModifyStatus.DEL_RCD Then

                oSection = New cSection

                ' Finds the in-memory section with this id and takes its current column count
                ' minus one, so a section with 5 columns becomes 4. If no section matches, iCnt
                ' stays 0.
                For iIndex = 0 To moSections.Count - 1
                    If moSections.Item(iIndex).Id = iSectionId Then
                        iCnt = moSections.Item(iIndex).Columns.Count - 1
                    End If
                Next

                ' Runs three statements in order: delete the row, store the new count, then shift
                ' every higher ColNumber down by one. Each step runs only if the previous one
                ' affected rows. Deleting column 2 of 4 turns columns 3 and 4 into 2 and 3, which
                ' keeps the numbering contiguous.
                sSqlString = "DELETE  * FROM tblReportDetails WHERE ReportID = " & _
                                mlReportId & " AND SectionID = " & iSectionId & _
                                " AND ColNumber  = " & oColumn.ColId

                If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString) > 0 Then
                    sSqlString = "UPDATE tblSections SET NoOfColumns = " & _
                                    iCnt & " WHERE ReportID = " & mlReportId & _
                                    " AND SectionID = " & iSectionId

                    If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString) > 0 Then
                        sSqlString = "UPDATE tblReportDetails SET ColNumber = ColNumber - 1" & _
                                        " WHERE ReportID = " & mlReportId & _
                                        " AND SectionID = " & iSectionId & _
                                        " AND ColNumber > " & oColumn.ColId

                        ' Deleting the last column leaves nothing to renumber, so this update
                        ' affects zero rows; the result stays True from the default set above.
                        If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString) > 0 Then
                            SaveColumn = True
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ' An exception makes the result False and replaces any earlier message with message
            ' 325. Message 308 is appended when the exception is written to the log.
            SaveColumn = False
            msErrorMsg = GetLangString(325)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            ' The Finally block clears the status text and restores the cursor on every path,
            ' including errors.
            RaiseEvent ShowStatus("")
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Only an unchanged (OLD_RCD) report is promoted to MOD_RCD, so a NEW_RCD or DEL_RCD status is
    ''' never overwritten by an edit notification.
    ''' </summary>
    Private Sub UpdateStatus()
        If muStatus = ModifyStatus.OLD_RCD Then
            muStatus = ModifyStatus.MOD_RCD
        End If
    End Sub

    ''' <summary>
    ''' Each of these handlers marks the report modified when a logo, a header or footer text, or
    ''' the page settings raise their change event.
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

    ''' <summary>
    ''' Deletes the current report's tblReportName row inside a transaction. If that leaves no
    ''' default report of this type for the application, it makes the system report the default.
    ''' Only after that succeeds is the entry removed from moReportList.
    ''' </summary>
    Public Function DeleteReport() As Boolean

        Dim bInTrans As Boolean
        Dim bSuccess As Boolean
        Dim iCnt As Integer
        Dim iIndex As Integer
        Dim sSqlString As String
        Dim sMsg As String

        Try

            sMsg = GetLangString(362)
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' When validation fails, nothing is opened and msErrorMsg already holds the validation
            ' message.
            bSuccess = ValidateReportDelete()

            If bSuccess Then

                If moDatabase.OpenConnection() Then
                    ' The report is identified by its type, name and application name, each passed
                    ' through QuotedString before being placed in the SQL.
                    sSqlString = "DELETE FROM tblReportName " & _
                        " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                        " AND ReportName=" & moGlobalGen.QuotedString(msReportName, False) & _
                        " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

                    moDatabase.BeginTrans()

                    bInTrans = True

                    ' ExecuteQuery returns the number of affected rows. Database errors show up in
                    ' moDatabase.ErrorMsg rather than as exceptions, so that is checked before the
                    ' count.
                    iCnt = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                    If moDatabase.ErrorMsg = "" Then
                        ' Zero rows deleted means no such report exists; the message then names
                        ' the report type and report name.
                        If iCnt > 0 Then
                            bSuccess = True
                            ' Check whether this report was default for system
                            ' If no default is left then make the system report default
                            sSqlString = "SELECT COUNT(ReportId) as DefaultCount FROM tblReportName " & _
                                        " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                                        " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False) & _
                                        " AND IsDefault='Y'"

                            ' Counts the remaining default reports of this type inside the same
                            ' transaction. When the count is 0, SetSystemReportAsDefault runs
                            ' before the commit, so a rollback also undoes the default change.
                            iCnt = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString)
                            If moDatabase.ErrorMsg = "" Then
                                If iCnt = 0 Then
                                    bSuccess = SetSystemReportAsDefault()
                                End If

                                If bSuccess Then
                                    ' Exit For is required: RemoveAt shifts the later items down
                                    ' while the loop's upper bound stays fixed, so continuing
                                    ' would step past the end. Only the first entry with this name
                                    ' is removed.
                                    For iIndex = 0 To moReportList.Count - 1
                                        If moReportList(iIndex).ReportName = msReportName Then
                                            moReportList.RemoveAt(iIndex)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                bSuccess = False
                                msErrorMsg = moDatabase.ErrorMsg
                            End If
                        Else
                            bSuccess = False
                            msErrorMsg = GetLangString(326)
                            msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                                GetLangString(74) & " '" & msReportType & "'"
                            msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                                GetLangString(73) & " '" & msReportName & "'"
                        End If
                    Else
                        bSuccess = False
                        msErrorMsg = moDatabase.ErrorMsg
                    End If

                    ' The commit happens only when every step succeeded; any failure rolls back
                    ' the delete along with any default change.
                    If bSuccess Then
                        moDatabase.CommitTrans()
                    Else
                        moDatabase.RollbackTrans()
                    End If

                    bInTrans = False
                Else
                    bSuccess = False
                    msErrorMsg = moDatabase.ErrorMsg
                End If

                ' The connection is closed even when OpenConnection failed.
                moDatabase.CloseConnection()
            End If

        Catch ex As Exception
            bSuccess = False
            ' bInTrans records whether BeginTrans ran, so the Catch rolls back only a transaction
            ' that is actually open.
            If bInTrans Then
                moDatabase.RollbackTrans()
                bInTrans = False
            End If
            moDatabase.CloseConnection()
            msErrorMsg = GetLangString(327)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' The result is assigned in Finally, so every path, including the Catch, returns
            ' bSuccess.
            DeleteReport = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Runs ValidateCommon first and keeps that method's message if it fails; otherwise it requires
    ''' a non-empty msReportName.
    ''' </summary>
    Private Function ValidateReportDelete() As Boolean
        Dim bSuccess As Boolean

        Try
            bSuccess = True
            If Not ValidateCommon() Then
                bSuccess = False
                Exit Try
            End If

            If msReportName = "" Then
                bSuccess = False
                msErrorMsg = GetLangString(100)
            End If

        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            ValidateReportDelete = bSuccess
        End Try
    End Function
    ''' <summary>
    ''' Copies a report stored under sSourceRptName to a new report named sTargetRptName. The source
    ''' must exist and the target name must be free. Every table is then copied under a newly
    ''' allocated id inside one transaction.
    ''' </summary>
    Public Function CopyReport(ByVal sSourceRptName As String, _
                        ByVal sTargetRptName As String) As Boolean
        Dim bInTrans As Boolean
        Dim bSuccess As Boolean
        Dim sSqlString As String
        Dim lSourceId As Long
        Dim lTargetId As Long
        Dim lNewReportId As Long
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(363)
            RaiseEvent ShowStatus(sMsg)
            bSuccess = ValidateCopy(sSourceRptName, sTargetRptName)

            If bSuccess Then
                bSuccess = moDatabase.OpenConnection

                If bSuccess Then
                    ' Get the Source ReportId
                    bSuccess = IsExists(sSourceRptName, lSourceId) AndAlso lSourceId > 0

                    If bSuccess Then
                        bSuccess = IsExists(sTargetRptName, lTargetId)
                        If bSuccess Then
                            ' A target id above 0 means the name is already taken, so the copy
                            ' stops with message 328.
                            If lTargetId > 0 Then
                                bSuccess = False
                                msErrorMsg = GetLangString(328)
                            End If
                            If bSuccess Then
                                bSuccess = GetNewReportId(lNewReportId)
                            End If
                        End If
                    Else
                        msErrorMsg = GetLangString(329)
                    End If
                Else
                    msErrorMsg = moDatabase.ErrorMsg
                End If

            End If

            ' Each copy is an INSERT ... SELECT that puts the new id into the ReportId column as a
            ' literal. Any database error throws, which sends control to the Catch and rolls back
            ' every table copied so far.
            If bSuccess Then
                moDatabase.BeginTrans()

                bInTrans = True

                ' Copy the report Name
                sSqlString = "SELECT " & lNewReportId & " AS ReportId," & moGlobalGen.QuotedString(sTargetRptName, False) & " AS ReportName,Application_Name,ReportType,'N' AS SystemReport,'N' AS IsDefault FROM tblReportName" & _
                            " WHERE ReportId=" & lSourceId

                sSqlString = "INSERT INTO tblReportName " & sSqlString
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                If moDatabase.ErrorMsg <> "" Then Throw New Exception("Error occurred while copying report")

                ' Now copy the tblgeneral
                sSqlString = "SELECT " & lNewReportId & " AS ReportId," & _
                        "ReportDesc,ReportFontName,ReportFontSize,GraphicsFileName,GraphicsFileAlign" & _
                        ",GraphicsFileName2,GraphicsFileAlign2,MarginUnit,MarginLeft" & _
                        ",MarginRight,MarginTop,MarginBottom,GraphicsMaxHeight,GraphicsMaxWidth,PageLocation,DateLocation" & _
                        ",Title,TitleFontName,TitleFontSize,TitleBold,TitleItalic,TitleAlign,TitleColor" & _
                        ",Header,HeaderFontName,HeaderFontSize,HeaderBold,HeaderItalic,HeaderAlign,HeaderColor" & _
                        ",Footer,FooterFontName,FooterFontSize,FooterBold,FooterItalic,FooterAlign,FooterColor" & _
                        ",PrintPortrait,Comments,CommentsFontName,CommentsFontSize,CommentsBold,CommentsItalic" & _
                        ",CommentsAlign,CommentsColor,NoOfSections" & _
                        " FROM tblGeneral WHERE ReportId=" & lSourceId

                sSqlString = "INSERT INTO tblGeneral " & sSqlString
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                If moDatabase.ErrorMsg <> "" Then Throw New Exception("Error occurred while copying report")

                ' Now copy the sections
                sSqlString = "SELECT " & lNewReportId & " AS ReportId," & _
                        "SectionId,SectionVisible,SectionName,DefFontName,TitleText" & _
                        ",TitleFontSize,TitleFontBold,TitleFontItalic,TitleAlign,TitleColor,TitleWrap" & _
                        ",ColHeaderFontSize,ColHeaderFontBold,ColHeaderFontItalic,ColHeaderFontColor" & _
                        ",ColHeaderWrap,DetailFontSize,DetailFontBold,DetailFontItalic,DetailFontColor" & _
                        ",DetailWrap,NoOfColumns,NewpageBefore,TableBorderStyle,LineSpacing,CustomSpacing" & _
                        ",SectionType,PosOnReport,SequenceNo" & _
                        " FROM tblSections WHERE ReportId=" & lSourceId

                sSqlString = "INSERT INTO tblSections " & sSqlString
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                If moDatabase.ErrorMsg <> "" Then Throw New Exception("Error occurred while copying report")

                ' Now delete tblPositions
                sSqlString = "DELETE FROM tblPositions WHERE ReportId=" & lNewReportId
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)

                sSqlString = "SELECT " & lNewReportId & " AS ReportId," & _
                            "SectionId,PositionOnReport" & _
                             " FROM tblPositions WHERE ReportId=" & lSourceId

                sSqlString = "INSERT INTO tblPositions " & sSqlString
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                If moDatabase.ErrorMsg <> "" Then Throw New Exception("Error occurred while copying report")

                ' Column rows keep their SectionID and ColNumber, so the copy has the same column
                ' order and numbering as the source.
                sSqlString = "SELECT " & lNewReportId & " AS ReportId," & _
                            "SectionID,ColNumber,ColDesc,ColVisible,ColWidth,ColFormat,ColText" & _
                            ",HeaderFont,HeaderSize,HeaderBold,HeaderAlign,HeaderColor" & _
                            ",DetailFont,DetailSize,DetailBold,DetailAlign,DetailColor" & _
                            ",OrderNo,DetailWidth" & _
                            " FROM tblReportDetails WHERE ReportId=" & lSourceId

                sSqlString = "INSERT INTO tblReportDetails " & sSqlString
                moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlString)
                If moDatabase.ErrorMsg <> "" Then Throw New Exception("Error occurred while copying report")

                ' Everything went fine
                moDatabase.CommitTrans()
                bInTrans = False

            End If

            ' This close also runs when validation or the id lookups failed and no transaction was
            ' started.
            moDatabase.CloseConnection()

        Catch ex As Exception
            ' An exception rolls back an open transaction and replaces msErrorMsg with message
            ' 330.
            bSuccess = False
            If bInTrans Then
                moDatabase.RollbackTrans()
                bInTrans = False
            End If
            moDatabase.CloseConnection()
            msErrorMsg = GetLangString(330)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            CopyReport = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Computes the next id as MAX(ReportId) + 1 over tblReportName; a maximum of 17 gives 18. When
    ''' the table is empty, MAX returns DBNull, lReportId keeps the value the caller passed in, and
    ''' that value is incremented; CopyReport passes 0, so the result is 1.
    ''' </summary>
    Private Function GetNewReportId(ByRef lReportId As Long) As Boolean
        Dim bSuccess As Boolean
        Dim sSqlString As String
        Dim objReportId As Object = Nothing

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Get the ReportId, then increment the same and use it as ReportId
            sSqlString = "SELECT MAX(ReportId) FROM tblReportName"
            objReportId = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString)

            ' Guards against both Nothing and DBNull before converting with CLng1.
            If Not objReportId Is Nothing AndAlso objReportId IsNot System.DBNull.Value Then
                lReportId = moGlobalGen.CLng1(objReportId)
            End If

            ' The increment applies only when the query reported no error; otherwise the database
            ' message is kept and False is returned.
            If moDatabase.ErrorMsg = "" Then
                lReportId += 1
                bSuccess = True
                Exit Try
            Else
                msErrorMsg = moDatabase.ErrorMsg
                bSuccess = False
                Exit Try
            End If

        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(331)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            GetNewReportId = bSuccess
        End Try
    End Function
    ''' <summary>
    ''' Checks in this order: ValidateCommon, then the source name, then the target name. The first
    ''' failure sets msErrorMsg and stops the remaining checks.
    ''' </summary>
    Private Function ValidateCopy(ByVal sSourceRptName As String, _
            ByVal sTargetRptName As String) As Boolean

        Dim bSuccess As Boolean

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            bSuccess = True
            If Not ValidateCommon() Then
                bSuccess = False
                Exit Try
            End If

            If sSourceRptName = "" Then
                bSuccess = False
                msErrorMsg = GetLangString(316)
                Exit Try
            End If

            If sTargetRptName = "" Then
                bSuccess = False
                msErrorMsg = GetLangString(317)
                Exit Try
            End If

        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(332)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ValidateCopy = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Looks up a report id by name within the current report type and application. It returns True
    ''' whenever the query runs without error, and callers read lReportId = 0 as "not found".
    ''' </summary>
    Private Function IsExists(ByVal sRptName As String, ByRef lReportId As Long) As Boolean

        Dim sSqlString As String
        Dim bSuccess As Boolean

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Reset first, so a failed lookup never leaves an id from an earlier call in the ByRef
            ' argument.
            lReportId = 0
            sSqlString = "SELECT ReportId FROM tblReportName " & _
                " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                " AND ReportName=" & moGlobalGen.QuotedString(sRptName, False) & _
                " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

            lReportId = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString)
            If moDatabase.ErrorMsg = "" Then
                bSuccess = True
                Exit Try
            Else
                msErrorMsg = moDatabase.ErrorMsg
                bSuccess = False
                Exit Try
            End If

        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(333)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            IsExists = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Saving to a file requires an output format, so mbSaveToFile with muOutPutFormat still NotSet
    ''' fails with message 364.
    ''' </summary>
    Private Function ValidateStartReport() As Boolean
        Dim bSuccess As Boolean

        Try
            bSuccess = True

            If mbSaveToFile And muOutPutFormat = EnumOututFormat.NotSet Then
                msErrorMsg = GetLangString(364)
                bSuccess = False
            End If

        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(365)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & _
                        GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            ValidateStartReport = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Marks the report, every section and every column as OLD_RCD and clears
    ''' mbDefaultTemplateChanged. After this, SaveColumn does nothing for these columns until an
    ''' edit changes their status.
    ''' </summary>
    Private Sub SetStatus()
        Dim iSectionCount As Integer
        Dim iColumnCount As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        muStatus = ModifyStatus.OLD_RCD
        mbDefaultTemplateChanged = False
        For iSectionCount = 0 To moSections.Count - 1
            moSections.Item(iSectionCount).Status = ModifyStatus.OLD_RCD
            For iColumnCount = 0 To moSections.Item(iSectionCount).Columns.Count - 1
                moSections.Item(iSectionCount).Columns(iColumnCount).Status = ModifyStatus.OLD_RCD
            Next
        Next
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' A hidden section returns True without drawing anything. A visible one may start a new page,
    ''' prints its title only when it sits in the report detail, then uses the row layout that
    ''' matches its Type.
    ''' </summary>
    Private Function DisplaySection(ByVal oSection As cSection) As Boolean

        Dim bSuccess As Boolean

        If oSection.Visible Then

            If oSection.NewPageBefore Then
                ' Logic here: 
                ' In the report if there are more than 1 section and the section which does not have the initial 
                ' page break then we have to check.
                ' The new page should be created when the page is not created
                If mbPageJustStarted = False Then
                    ' mbResetPageNoOnEveryBreak is set from this section just before its page
                    ' break, so the numbering rule follows whichever section forced the break.
                    If oSection.ResetPageNo Then
                        mbResetPageNoOnEveryBreak = True
                    Else
                        mbResetPageNoOnEveryBreak = False
                    End If
                    moDocument.NewPage()
                    ' miPageIndex restarts at 0 after a forced break; when the page was just
                    ' started and no break is made, it is incremented instead.
                    miPageIndex = 0
                Else
                    miPageIndex = miPageIndex + 1
                End If
            End If

            ' Only sections placed in the report detail print their title here; sections in any
            ' other position skip it and count as successful.
            If oSection.PositionOnReport = EnumPosOnReport.ReportDetail Then
                bSuccess = DisplayText(oSection.Title)
            Else
                bSuccess = True
            End If

            If bSuccess Then
                ' ValueOnSameRow sections go to DisplaySectionValueOnSameRow; every other section
                ' type goes to DisplaySectionValueOnNextRow.
                If oSection.Type = EnumSectionType.ValueOnSameRow Then
                    bSuccess = DisplaySectionValueOnSameRow(oSection)
                Else
                    bSuccess = DisplaySectionValueOnNextRow(oSection)
                End If
            End If

        Else
            bSuccess = True
        End If

        Return bSuccess

    End Function

#End Region

#Region " Properties "
#Region " Private Properties "
#End Region

#End Region

#Region " Declarations "
#End Region

#Region " New Properties "

#End Region
End Class
