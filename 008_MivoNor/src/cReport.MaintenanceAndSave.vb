' Writes a report's settings back to the database and opens its setup dialogs. SaveGeneralData
' copies page settings, logos and the four text elements into the report's single tblGeneral row.
' SaveSections passes each section to SaveSection, which acts on the section's status: a modified
' section is updated and then its positions and columns are rewritten, a new one is inserted, and
' a deleted one is removed and the Ids above it are renumbered. ShowMaintenance and
' ShowAbbMaintenance check the required names, open the connection and show a modal form, with
' global flags carrying state to and from the form. On failure each method puts a localized
' message in msErrorMsg and returns False.
Option Strict Off
Option Explicit On

Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.Collections.ObjectModel

Partial Public Class cReport
    'local Reports property variables

    'Sections property variables

    'General variables
    Private mbActiveTemplateChanged    As Boolean

    ''' <summary>
    ''' Passed into frmReportSetup.NewReport before the dialog opens and read back after it closes,
    ''' so the form can change it. When True, ShowMaintenance skips ValidateCommon.
    ''' </summary>
    Private mbNewReport                As Boolean
    ''' <summary>
    ''' Round-tripped through frmReportSetup.ForProgrammerUse in the same way as mbNewReport.
    ''' </summary>
    Private mbForProgramerUse          As Boolean

    ''' <summary>
    ''' SaveGeneralData reads orientation and margins from this object without checking it for
    ''' Nothing. If it or any of the text elements is missing, the save ends in the Catch block.
    ''' </summary>
    Private WithEvents moPageSettings  As cPageSetting
    Private WithEvents moReportHeader  As cTextElement
    Private WithEvents moReportFooter  As cTextElement
    Private WithEvents moPageHeader    As cTextElement
    ''' <summary>
    ''' The logos are optional. SaveGeneralData writes their path and alignment only when they are
    ''' set, so a missing logo leaves the stored columns as they were loaded.
    ''' </summary>
    Private WithEvents moLogo1         As cGraphics
    Private WithEvents moLogo2         As cGraphics

    '======Functions to Save General =========================================


    Private Function SaveGeneralData() As Boolean
        ' Database work happens only when the report status is MOD_RCD. For any other status the
        ' function returns True without touching tblGeneral.
        Dim oDS As New DataSet
        Dim sqlQuery As String
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Shows a status message while saving. The Finally block clears it and restores the
            ' cursor, including after a failure.
            sMsg = GetLangString(352)
            RaiseEvent ShowStatus(sMsg)

            ' Defaults to True, so a report that is not marked modified counts as saved.
            SaveGeneralData = True

            If muStatus = ModifyStatus.MOD_RCD Then
                ' The same query loads the row and is passed to Save_To_Database with the edited
                ' table. Rows(0) throws when no tblGeneral row exists for mlReportId, which ends
                ' up in the Catch block.
                sqlQuery = "SELECT * FROM tblGeneral WHERE ReportId=" & mlReportId
                oDS = moDatabase.GetDataSet(sqlQuery, "tblGeneral")
                With oDS.Tables("tblGeneral").Rows(0)
                    ' All the column assignments below sit between BeginEdit and EndEdit, so they
                    ' are committed to the row as one edit before the table is saved.
                    .BeginEdit()
                    .Item("ReportDesc") = msReportDescription

                    If Not Me.moLogo1 Is Nothing Then
                        .Item("GraphicsFileName") = moLogo1.FilePath
                        .Item("GraphicsFileAlign") = GetAlignmentForDB(Me.moLogo1.Alignment)
                    End If

                    If Not Me.moLogo2 Is Nothing Then
                        .Item("GraphicsFileName2") = Me.moLogo2.FilePath
                        .Item("GraphicsFileAlign2") = GetAlignmentForDB(Me.moLogo2.Alignment)
                    End If

                    ' Only Landscape maps to "N". Any other orientation is stored as portrait,
                    ' "Y".
                    If Me.moPageSettings.Orientation = mEnumerations.EnumPageOrientation.Landscape Then
                        .Item("PrintPortrait") = "N"
                    Else
                        .Item("PrintPortrait") = "Y"
                    End If

                    .Item("MarginLeft") = Me.moPageSettings.LeftMargin
                    .Item("MarginRight") = Me.moPageSettings.RightMargin
                    .Item("MarginTop") = Me.moPageSettings.TopMargin
                    .Item("MarginBottom") = Me.moPageSettings.BottomMargin
                    .Item("GraphicsMaxHeight") = mnLogoHeight
                    .Item("GraphicsMaxWidth") = mnLogoWidth

                    ' Only the three listed locations are written. Any other value leaves
                    ' PageLocation as it was loaded.
                    Select Case muPageNoLocation
                        Case mEnumerations.EnumPageNoLocation.Footer
                            .Item("PageLocation") = "Footer"
                        Case mEnumerations.EnumPageNoLocation.Header
                            .Item("PageLocation") = "Header"
                        Case mEnumerations.EnumPageNoLocation.None
                            .Item("PageLocation") = "None"
                    End Select

                    ' Only Header and None are mapped. Any other date location keeps the stored
                    ' value.
                    Select Case muDateLocation
                        Case mEnumerations.EnumDateLocation.Header
                            .Item("DateLocation") = "Header"
                        Case mEnumerations.EnumDateLocation.None
                            .Item("DateLocation") = "None"
                    End Select

                    ' Title, Header, Footer and Comments are stored in the same way: text, font
                    ' name, font size, bold and italic as "Y"/"N", an alignment string and an ARGB
                    ' color. Title comes from moReportHeader and Comments from moReportFooter.
                    .Item("Title") = Me.moReportHeader.Text
                    .Item("TitleFontName") = Me.moReportHeader.Font.Name
                    .Item("TitleFontSize") = Me.moReportHeader.Font.Size

                    If Me.moReportHeader.Font.Bold = True Then
                        .Item("TitleBold") = "Y"
                    Else
                        .Item("TitleBold") = "N"
                    End If

                    If Me.moReportHeader.Font.Italic = True Then
                        .Item("TitleItalic") = "Y"
                    Else
                        .Item("TitleItalic") = "N"
                    End If

                    .Item("TitleAlign") = GetAlignmentForDB(Me.moReportHeader.Align)
                    ' ToArgb packs the color into a signed 32-bit integer. For example, opaque red
                    ' is stored as -65536.
                    .Item("TitleColor") = Me.moReportHeader.Color.ToArgb

                    .Item("Header") = Me.moPageHeader.Text
                    .Item("HeaderFontName") = Me.moPageHeader.Font.Name
                    .Item("HeaderFontSize") = Me.moPageHeader.Font.Size

                    If Me.moPageHeader.Font.Bold = True Then
                        .Item("HeaderBold") = "Y"
                    Else
                        .Item("HeaderBold") = "N"
                    End If

                    If Me.moPageHeader.Font.Italic = True Then
                        .Item("HeaderItalic") = "Y"
                    Else
                        .Item("HeaderItalic") = "N"
                    End If

                    .Item("HeaderAlign") = GetAlignmentForDB(Me.moPageHeader.Align)
                    .Item("HeaderColor") = Me.moPageHeader.Color.ToArgb

                    ' moPageFooter is a member declared elsewhere in the class. It feeds the
                    ' Footer columns, while moReportFooter feeds Comments.
                    .Item("Footer") = Me.moPageFooter.Text
                    .Item("FooterFontName") = Me.moPageFooter.Font.Name
                    .Item("FooterFontSize") = Me.moPageFooter.Font.Size

                    If Me.moPageFooter.Font.Bold = True Then
                        .Item("FooterBold") = "Y"
                    Else
                        .Item("FooterBold") = "N"
                    End If

                    If Me.moPageFooter.Font.Italic = True Then
                        .Item("FooterItalic") = "Y"
                    Else
                        .Item("FooterItalic") = "N"
                    End If

                    .Item("FooterAlign") = GetAlignmentForDB(Me.moPageFooter.Align)
                    .Item("FooterColor") = Me.moPageFooter.Color.ToArgb

                    .Item("Comments") = Me.moReportFooter.Text
                    .Item("CommentsFontName") = Me.moReportFooter.Font.Name
                    .Item("CommentsFontSize") = Me.moReportFooter.Font.Size

                    If Me.moReportFooter.Font.Bold = True Then
                        .Item("CommentsBold") = "Y"
                    Else
                        .Item("CommentsBold") = "N"
                    End If

                    If Me.moReportFooter.Font.Italic = True Then
                        .Item("CommentsItalic") = "Y"
                    Else
                        .Item("CommentsItalic") = "N"
                    End If

                    .Item("CommentsAlign") = GetAlignmentForDB(Me.moReportFooter.Align)
                    .Item("CommentsColor") = Me.moReportFooter.Color.ToArgb

                    .EndEdit()

                    ' The result depends on this save. On failure the database wrapper's message
                    ' is copied to msErrorMsg for the caller.
                    SaveGeneralData = moDatabase.Save_To_Database(oDS.Tables("tblGeneral"), sqlQuery)
                    If Not SaveGeneralData Then
                        msErrorMsg = moDatabase.ErrorMsg
                    End If
                End With

                ' Reached only on the MOD_RCD path when no exception occurred.
                oDS.Dispose()
                oDS = Nothing
            End If

        Catch ex As System.Exception

            ' Any exception makes the save return False with localized message 322. Message 308 is
            ' added on a new line only when the handler writes to a log.
            SaveGeneralData = False
            msErrorMsg = GetLangString(322)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Maps an Alignments value to "Center", "Left" or "Right". Any other value returns an empty
    ''' string, which is then stored as is.
    ''' </summary>
    Private Function GetAlignmentForDB(ByVal uAlign As Alignments) As String

        GetAlignmentForDB = ""

        Select Case uAlign
            Case Alignments.CenterAlign
                GetAlignmentForDB = "Center"
            Case Alignments.LeftAlign
                GetAlignmentForDB = "Left"
            Case Alignments.RightAlign
                GetAlignmentForDB = "Right"
        End Select

    End Function


    '======Functions to show Maintenance screens=========================================

    Public Function ShowMaintenance() As Boolean

        Try
            Dim frmReportSetup As frmReportSetup

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Cleared first, so after the call it reflects only a template change made during this
            ' dialog session.
            mbActiveTemplateChanged = False

            ' A new report skips validation. An existing report must have both an application name
            ' and a report type.
            If Not mbNewReport Then
                ShowMaintenance = ValidateCommon()
            Else
                ShowMaintenance = True
            End If

            If ShowMaintenance Then
                ' Open database connection
                ShowMaintenance = moDatabase.OpenConnection()
                ' If the connection cannot be opened, the wrapper's error becomes msErrorMsg and
                ' no dialog is shown.
                If ShowMaintenance Then
                    ' The form is created without arguments, so the report type reaches it through
                    ' the global gsReportType.
                    gsReportType = msReportType
                    frmReportSetup = New frmReportSetup()

                    ' gbActiveTemplateChanged is cleared here and checked after the dialog closes.
                    ' gbMaintenanceMode is True only while the dialog is open.
                    gbActiveTemplateChanged = False
                    gbMaintenanceMode = True

                    frmReportSetup.NewReport = mbNewReport
                    frmReportSetup.ForProgrammerUse = mbForProgramerUse

                    ' ShowDialog blocks until the form closes, so the values read back below are
                    ' the form's final values.
                    frmReportSetup.ShowDialog()

                    mbNewReport = frmReportSetup.NewReport
                    mbForProgramerUse = frmReportSetup.ForProgrammerUse

                    gbMaintenanceMode = False

                    ' Copies the global flag into the instance field. If the dialog did not set
                    ' the flag, the field stays False from the reset above.
                    If gbActiveTemplateChanged Then
                        mbActiveTemplateChanged = True
                    End If
                Else

                    msErrorMsg = moDatabase.ErrorMsg
                End If
            End If

        Catch ex As System.Exception

            ' Failures return False with message 323, and the cursor is restored in Finally.
            ShowMaintenance = False
            msErrorMsg = GetLangString(323)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Abbreviated variant of ShowMaintenance. Only the application name is required, and nothing
    ''' is passed to or read back from the form. It returns True once the dialog has been shown,
    ''' whatever the user did in it.
    ''' </summary>
    Public Function ShowAbbMaintenance() As Boolean
        Dim frmAbbreviatedReportSetup As frmAbbreviatedReportSetup

        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ShowAbbMaintenance = ValidateCommonForAbbReport()
            If ShowAbbMaintenance Then
                ' Open database connection
                ShowAbbMaintenance = moDatabase.OpenConnection()
                If ShowAbbMaintenance Then
                    frmAbbreviatedReportSetup = New frmAbbreviatedReportSetup()
                    frmAbbreviatedReportSetup.ShowDialog()
                Else
                    ' When the connection fails, the wrapper's message is kept and the form is
                    ' never created.
                    msErrorMsg = moDatabase.ErrorMsg
                End If
            End If

        Catch ex As System.Exception

            ShowAbbMaintenance = False
            msErrorMsg = GetLangString(323)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' The checks run in order and stop at the first failure, so msErrorMsg names only the first
    ''' missing value. If both names are empty, only message 153, for the application name, is set.
    ''' </summary>
    Private Function ValidateCommon() As Boolean
        Try
            ValidateCommon = True

            ' Validate Application Name
            If msApplicationName = "" Then
                ValidateCommon = False
                msErrorMsg = GetLangString(153)
                Exit Function
            End If

            ' Validate Report Type
            If msReportType = "" Then
                ValidateCommon = False
                msErrorMsg = GetLangString(236)
                Exit Function
            End If

        Catch ex As System.Exception

            ValidateCommon = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Same as ValidateCommon except that the report type is not required.
    ''' </summary>
    Private Function ValidateCommonForAbbReport() As Boolean

        Try
            ValidateCommonForAbbReport = True

            ' Validate Application Name
            If msApplicationName = "" Then
                ValidateCommonForAbbReport = False
                msErrorMsg = GetLangString(153)
                Exit Function
            End If

        Catch ex As System.Exception

            ValidateCommonForAbbReport = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        End Try

    End Function

    '===Functions used to Save StyleSheets==================================================
    Private Function SaveSections() As Boolean
        Dim iMaxIndex As Integer
        Dim iMaxSubIndex As Integer
        Dim i As Integer
        Dim j As Integer

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            SaveSections = True

            ' The upper bound is computed once, so the loop visits each section present when
            ' saving starts.
            iMaxIndex = moSections.Count - 1

            For i = 0 To iMaxIndex
                ' Each section's result overwrites the previous one, and the loop exits at the
                ' first failure. Later sections are then left unsaved.
                SaveSections = SaveSection(moSections.Item(i))
                ' Deleting a section shifts the higher SectionIds in the database down by one.
                ' This loop does the same to the following sections in memory so they keep
                ' matching their rows. For example, deleting Id 2 turns the next sections' Ids 3
                ' and 4 into 2 and 3.
                If moSections.Item(i).Status = ModifyStatus.DEL_RCD Then
                    iMaxSubIndex = moSections.Count - 1
                    For j = i + 1 To iMaxSubIndex
                        moSections.Item(j).Id = moSections.Item(j).Id - 1
                    Next
                End If
                If Not SaveSections Then Exit For
            Next i


        Catch ex As System.Exception

            SaveSections = False
            ' Any exception while walking the sections returns False with message 324.
            msErrorMsg = GetLangString(324)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Acts on the section's status: MOD_RCD updates its row, positions and columns; NEW_RCD
    ''' inserts it; DEL_RCD deletes it. Any other status returns True with nothing written.
    ''' </summary>
    Private Function SaveSection(ByVal oSection As cSection)
        Dim oDS As New DataSet
        Dim sqlQuery As String
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' The status text includes the section name so the user can see which section is being
            ' saved.
            sMsg = GetLangString(360) & " " & oSection.Name
            RaiseEvent ShowStatus(sMsg)

            ' Defaults to True, so an unchanged section counts as saved.
            SaveSection = True

            ' modified section
            If oSection.Status = ModifyStatus.MOD_RCD Then
                ' Loads the single row keyed by ReportId and SectionId. The same query is passed
                ' back to Save_To_Database.
                sqlQuery = "SELECT * FROM tblSections " & _
                           "WHERE ReportId=" & mlReportId & _
                           " AND SectionId=" & oSection.Id
                oDS = moDatabase.GetDataSet(sqlQuery, "tblSections")

                With oDS.Tables("tblSections").Rows(0)

                    .BeginEdit()

                    If oSection.Visible Then
                        .Item("SectionVisible") = "Y"
                    Else
                        .Item("SectionVisible") = "N"
                    End If

                    ' The title font's name is stored in DefFontName. The title alignment comes
                    ' from oSection.Align rather than from the title element.
                    .Item("DefFontName") = oSection.Title.Font.Name
                    .Item("TitleText") = oSection.Title.Text
                    .Item("TitleFontSize") = oSection.Title.Font.Size

                    If oSection.Title.Font.Bold Then
                        .Item("TitleFontBold") = "Y"
                    Else
                        .Item("TitleFontBold") = "N"
                    End If

                    If oSection.Title.Font.Italic Then
                        .Item("TitleFontItalic") = "Y"
                    Else
                        .Item("TitleFontItalic") = "N"
                    End If

                    .Item("TitleAlign") = GetAlignmentForDB(oSection.Align)
                    .Item("TitleColor") = oSection.Title.Color.ToArgb

                    If oSection.WrapText Then
                        .Item("ColHeaderWrap") = "Y"
                    Else
                        .Item("ColHeaderWrap") = "N"
                    End If

                    If oSection.NewPageBefore Then
                        .Item("NewpageBefore") = "Y"
                    Else
                        .Item("NewpageBefore") = "N"
                    End If

                    .Item("TableBorderStyle") = oSection.BorderStyle
                    .Item("LineSpacing") = oSection.LineSpacing
                    .Item("CustomSpacing") = oSection.CustomSpacing
                    .Item("SectionType") = oSection.Type

                    ' Uses the same RH/PH/RD/PF/RF codes as SaveApplicablePosOnReport. An
                    ' unmatched value leaves PosOnReport as it was loaded.
                    Select Case oSection.PositionOnReport
                        Case mEnumerations.EnumPosOnReport.ReportHeader
                            .Item("PosOnReport") = "RH"
                        Case mEnumerations.EnumPosOnReport.PageHeader
                            .Item("PosOnReport") = "PH"
                        Case mEnumerations.EnumPosOnReport.ReportDetail
                            .Item("PosOnReport") = "RD"
                        Case mEnumerations.EnumPosOnReport.PageFooter
                            .Item("PosOnReport") = "PF"
                        Case mEnumerations.EnumPosOnReport.ReportFooter
                            .Item("PosOnReport") = "RF"
                    End Select

                    .Item("SequenceNo") = oSection.SequenceNo

                    .EndEdit()

                    SaveSection = moDatabase.Save_To_Database(oDS.Tables("tblSections"), sqlQuery)
                    If Not SaveSection Then
                        msErrorMsg = moDatabase.ErrorMsg
                    End If

                    ' The position and column saves are chained, so each runs only if every
                    ' earlier step succeeded.
                    If SaveSection Then SaveSection = SaveApplicablePosOnReport(oSection)

                    If SaveSection Then SaveSection = SaveColumns(oSection)

                End With

                oDS.Dispose()
                oDS = Nothing

                ' new Section
            ElseIf oSection.Status = ModifyStatus.NEW_RCD Then

                ' Sets NoOfSections to the new section's Id. For example, adding a section with Id
                ' 5 records 5.
                sqlQuery = "UPDATE tblGeneral SET " _
                 & "NoOfSections = " & oSection.Id _
                 & " WHERE ReportID = " & mlReportId

                ' Each following step runs only when the previous statement returns a value
                ' greater than zero.
                If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery) > 0 Then
                    If InsertIntoTable_Sections(oSection) Then
                        For i As Integer = 0 To oSection.Columns.Count - 1
                            ' Each column of the new section is inserted as a report-detail row
                            ' under the section's Id.
                            If InsertIntoTable_ReportDetails(oSection.Columns.Item(i), oSection.Id) Then SaveSection = True
                        Next
                    End If
                End If

            ElseIf oSection.Status = ModifyStatus.DEL_RCD Then

                ' Children are deleted before the parent: detail rows first, then the section row,
                ' then the section count is updated and the remaining Ids are renumbered.
                sqlQuery = "DELETE * FROM tblReportDetails WHERE ReportID  = " & _
                            mlReportId & " AND SectionID  = " & _
                            oSection.Id

                If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery) > 0 Then

                    sqlQuery = "DELETE  * FROM tblSections WHERE ReportID = " & _
                                mlReportId & " AND SectionID = " & _
                                oSection.Id

                    If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery) > 0 Then

                        ' The deleted section is still in moSections, so Count - 1 is the
                        ' remaining total. For example, four sections with one deleted stores 3.
                        sqlQuery = "UPDATE tblGeneral SET " _
                            & "NoOfSections = " & moSections.Count - 1 _
                            & " WHERE ReportID = " & mlReportId


                        If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery) > 0 Then

                            ' Closes the gap left by the deleted Id in the database. SaveSections
                            ' makes the matching change in memory.
                            sqlQuery = "UPDATE tblSections SET SectionID = SectionID - 1 " _
                                 & "WHERE ReportID = " & mlReportId _
                                 & " AND SectionID > " & oSection.Id

                            If moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery) > 0 Then
                                SaveSection = True
                            End If
                        End If
                    End If

                End If

            End If

        Catch ex As System.Exception

            SaveSection = False
            ' Any exception returns False with message 324, and the status text is cleared in
            ' Finally.
            msErrorMsg = GetLangString(324)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the section's tblPositions rows. It deletes the existing rows, reloads the
    ''' now-empty table as a template, adds one row per position code and saves the table.
    ''' </summary>
    Private Function SaveApplicablePosOnReport(ByVal oSection As cSection) As Boolean
        Dim sPosOnReport As String = ""
        Dim bFound As Boolean
        Dim dtPos As DataTable
        Dim rPos As DataRow
        Dim drExisting As DataRow()
        Dim aPos() As mEnumerations.EnumPosOnReport
        Dim sqlQuery As String

        Try
            sqlQuery = "DELETE FROM tblPositions WHERE ReportId=" & mlReportId & _
                       " AND SectionId=" & oSection.Id
            moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sqlQuery)

            ' Goes on only if the delete left no error message in the wrapper.
            If moDatabase.ErrorMsg = "" Then
                sqlQuery = "SELECT * FROM tblPositions WHERE ReportId=" & mlReportId & _
                " AND SectionId=" & oSection.Id
                ' After the delete, this select returns no rows for the section. The table
                ' supplies the column layout, and new rows are added to it.
                dtPos = moDatabase.GetDataTableUsingDataReader(sqlQuery, "Pos")

                If dtPos IsNot Nothing Then
                    aPos = oSection.AvailablePositionOnReport
                    ' If the section lists no available positions, its single PositionOnReport is
                    ' used as a one-element list.
                    If aPos IsNot Nothing Then

                    Else
                        ReDim aPos(0)
                        aPos(0) = oSection.PositionOnReport
                    End If

                    For j As Integer = 0 To aPos.Length - 1
                        bFound = False

                        Select Case aPos(j)
                            Case mEnumerations.EnumPosOnReport.ReportHeader
                                sPosOnReport = "RH"
                            Case mEnumerations.EnumPosOnReport.PageHeader
                                sPosOnReport = "PH"
                            Case mEnumerations.EnumPosOnReport.ReportDetail
                                sPosOnReport = "RD"
                            Case mEnumerations.EnumPosOnReport.PageFooter
                                sPosOnReport = "PF"
                            Case mEnumerations.EnumPosOnReport.ReportFooter
                                sPosOnReport = "RF"
                            ' A value outside the five known positions falls back to the section's
                            ' own PositionOnReport, converted to a string.
                            Case Else
                                sPosOnReport = oSection.PositionOnReport
                        End Select


                        'See if we need to add it
                        drExisting = dtPos.Select("PositionOnReport=" + moGlobalGen.QuotedString(sPosOnReport, False))
                        ' A match means the same code was already added earlier in this loop, so
                        ' duplicates in aPos produce only one row.
                        If drExisting IsNot Nothing Then
                            If drExisting.Length > 0 Then
                                bFound = True
                            End If
                        End If

                        If Not bFound Then
                            rPos = dtPos.NewRow
                            rPos("ReportId") = mlReportId
                            rPos("SectionId") = oSection.Id
                            rPos("PositionOnReport") = sPosOnReport
                            dtPos.Rows.Add(rPos)
                        End If
                    Next
                    ' Saves the added rows using the same select that loaded the table.
                    If moDatabase.Save_To_Database(dtPos, sqlQuery) Then
                        SaveApplicablePosOnReport = True
                    End If
                End If
            End If

            SaveApplicablePosOnReport = True
        Catch ex As System.Exception
            ' An exception here returns False without setting msErrorMsg or calling the exception
            ' handler, unlike the other save methods.
            SaveApplicablePosOnReport = False
        End Try
    End Function

    ''' <summary>
    ''' Saves each column of the section through SaveColumn under the section's Id and stops at the
    ''' first failure.
    ''' </summary>
    Private Function SaveColumns(ByVal oSection As cSection) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iSectionId As Integer

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            SaveColumns = True

            iSectionId = oSection.Id

            For i = 0 To oSection.Columns.Count - 1
                SaveColumns = SaveColumn(oSection.Columns.Item(i), iSectionId)
                ' This inner loop starts at i, so the deleted column's own ColId is lowered along
                ' with the ones after it. For example, deleting ColId 3 out of 1 to 5 turns 3, 4
                ' and 5 into 2, 3 and 4.
                If oSection.Columns.Item(i).Status = ModifyStatus.DEL_RCD Then
                    For j = i To oSection.Columns.Count - 1
                        oSection.Columns.Item(j).ColId = oSection.Columns.Item(j).ColId - 1
                    Next
                End If

                If Not SaveColumns Then Exit For
            Next

        Catch ex As System.Exception

            ' Column failures return False with message 325, and the cursor is restored in
            ' Finally.
            SaveColumns = False
            msErrorMsg = GetLangString(325)
            If moException.WriteToLog Then msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

End Class
