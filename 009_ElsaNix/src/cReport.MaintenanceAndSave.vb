' Saves an edited report definition into the report tables and opens the setup dialogs that edit
' it. SaveGeneralData writes the report-wide page, logo and text-block settings into the report's
' tblGeneral row. SaveSections passes each section in moSections to SaveSection, which updates,
' inserts or deletes rows according to the section's ModifyStatus. For an updated section,
' SaveSection then runs SaveApplicablePosOnReport and SaveColumns. Most methods show the wait
' cursor, and on an exception they put a localized message in msErrorMsg, pass the exception to
' moException and return False. ShowMaintenance and ShowAbbMaintenance validate the report's
' identifying fields, open the database connection and show a modal setup form, sharing state with
' it through form properties and module-level globals.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports PriroZo.mCommonGlobals
Imports PriroZo

Partial Public Class cReport

    ' Flag to indicate if report is new or existing

    'When programmer is using it, this property is set to True

    ' Error Handling


    Private Function SaveGeneralData() As Boolean
        'save data to table
        Dim bCheck As Boolean

        ' Returns True on success. Only a report whose muStatus is MOD_RCD is written, so for any
        ' other status nothing touches the database and the result stays True. The empty DataSet
        ' created here is replaced by the one GetDataSet returns.
        Dim oDs As DataSet = New DataSet

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The status text set here is cleared in the Finally block, which runs on both the
            ' success path and the exception path.
            RaiseEvent ShowStatus(GetLangString(352))

            bCheck = True

            If muStatus = PriroZo.mCommonGlobals.ModifyStatus.MOD_RCD Then
                'while modifying the report

                'FIRST DO ENTRIES IN tblGeneral
                'Get only the row for a particular report
                Dim sSQL As String
                ' The query filters by mlReportId alone, and Rows(0) below requires at least one
                ' matching row. With no row, the index throws and the Catch reports message 322.
                sSQL = "SELECT * FROM tblGeneral WHERE ReportId=" & mlReportId

                oDs = moDatabase.GetDataSet(sSQL, "tblGeneral")
                With oDs.Tables("tblGeneral").Rows(0)
                    .BeginEdit()

                    .Item("ReportDesc") = msReportDescription
                    ' Logo columns are written only when that logo object exists, so a Nothing
                    ' logo leaves the stored file name and alignment unchanged rather than
                    ' clearing them.
                    If moLogo1 Is Nothing = False Then
                        .Item("GraphicsFileName") = moLogo1.FilePath
                        .Item("GraphicsFileAlign") = Me.GetAlignmentForDB(moLogo1.Alignment)
                    End If
                    If moLogo2 Is Nothing = False Then
                        .Item("GraphicsFileName2") = moLogo2.FilePath
                        .Item("GraphicsFileAlign2") = Me.GetAlignmentForDB(moLogo2.Alignment)
                    End If

                    ' Any orientation other than Landscape is stored as "Y" in PrintPortrait.
                    If moPageSettings.Orientation = mEnumerations.EnumPageOrientation.Landscape Then
                        .Item("PrintPortrait") = "N"
                    Else
                        .Item("PrintPortrait") = "Y"
                    End If

                    .Item("MarginLeft") = moPageSettings.LeftMargin
                    .Item("MarginRight") = moPageSettings.RightMargin
                    .Item("MarginTop") = moPageSettings.TopMargin
                    .Item("MarginBottom") = moPageSettings.BottomMargin
                    .Item("GraphicsMaxHeight") = mnLogoHeight
                    .Item("GraphicsMaxWidth") = mnLogoWidth

                    ' An enum value not matched by any Case leaves the column unchanged.
                    ' DateLocation has no Footer case, so only Header and None are ever written to
                    ' it.
                    Select Case muPageNoLocation
                        Case mEnumerations.EnumPageNoLocation.Footer
                            .Item("PageLocation") = "Footer"

                        Case mEnumerations.EnumPageNoLocation.Header
                            .Item("PageLocation") = "Header"

                        Case mEnumerations.EnumPageNoLocation.None
                            .Item("PageLocation") = "None"

                    End Select

                    Select Case muDateLocation
                        Case mEnumerations.EnumDateLocation.Header
                            .Item("DateLocation") = "Header"

                        Case mEnumerations.EnumDateLocation.None
                            .Item("DateLocation") = "None"

                    End Select
                    ' All four text blocks are stored the same way: the report header in the Title
                    ' columns, the page header in Header, the page footer in Footer and the report
                    ' footer in Comments. Each gets its text, font name and size, Y/N bold and
                    ' italic flags, the alignment word from GetAlignmentForDB, and its color as a
                    ' ToArgb integer (opaque red, for example, is stored as -65536).
                    .Item("Title") = moReportHeader.Text
                    .Item("TitleFontName") = moReportHeader.Font.Name
                    .Item("TitleFontSize") = moReportHeader.Font.Size
                    If moReportHeader.Font.Bold = True Then
                        .Item("TitleBold") = "Y"
                    Else
                        .Item("TitleBold") = "N"
                    End If
                    If moReportHeader.Font.Italic = True Then
                        .Item("TitleItalic") = "Y"
                    Else
                        .Item("TitleItalic") = "N"
                    End If
                    .Item("TitleAlign") = Me.GetAlignmentForDB(moReportHeader.Align)
                    .Item("TitleColor") = moReportHeader.Color.ToArgb

                    .Item("Header") = moPageHeader.Text
                    .Item("HeaderFontName") = moPageHeader.Font.Name
                    .Item("HeaderFontSize") = moPageHeader.Font.Size
                    If moPageHeader.Font.Bold = True Then
                        .Item("HeaderBold") = "Y"
                    Else
                        .Item("HeaderBold") = "N"
                    End If
                    If moPageHeader.Font.Italic = True Then
                        .Item("HeaderItalic") = "Y"
                    Else
                        .Item("HeaderItalic") = "N"
                    End If
                    .Item("HeaderAlign") = Me.GetAlignmentForDB(moPageHeader.Align)
                    .Item("HeaderColor") = moPageHeader.Color.ToArgb

                    .Item("Footer") = moPageFooter.Text
                    .Item("FooterFontName") = moPageFooter.Font.Name
                    .Item("FooterFontSize") = moPageFooter.Font.Size
                    If moPageFooter.Font.Bold = True Then
                        .Item("FooterBold") = "Y"
                    Else
                        .Item("FooterBold") = "N"
                    End If
                    If moPageFooter.Font.Italic = True Then
                        .Item("FooterItalic") = "Y"
                    Else
                        .Item("FooterItalic") = "N"
                    End If
                    .Item("FooterAlign") = Me.GetAlignmentForDB(moPageFooter.Align)
                    .Item("FooterColor") = moPageFooter.Color.ToArgb

                    .Item("Comments") = moReportFooter.Text
                    .Item("CommentsFontName") = moReportFooter.Font.Name
                    .Item("CommentsFontSize") = moReportFooter.Font.Size
                    If moReportFooter.Font.Bold = True Then
                        .Item("CommentsBold") = "Y"
                    Else
                        .Item("CommentsBold") = "N"
                    End If
                    If moReportFooter.Font.Italic = True Then
                        .Item("CommentsItalic") = "Y"
                    Else
                        .Item("CommentsItalic") = "N"
                    End If
                    .Item("CommentsAlign") = Me.GetAlignmentForDB(moReportFooter.Align)
                    .Item("CommentsColor") = moReportFooter.Color.ToArgb

                    'When paper types were changed in C1Report, it causes conversion problem (from numeric to string).
                    'Hence here need to convert it to string
                    Select Case moPageSettings.PageType
                        ' The paper size is stored as the localized text GetLangString returns for
                        ' each size, so the stored value follows the language strings. A PageType
                        ' not listed here leaves PaperSize unchanged.
                        Case mEnumerations.EnumPaperSize.PaperSize_Letter
                            .Item("PaperSize") = GetLangString(280)
                        Case mEnumerations.EnumPaperSize.PaperSize_A4
                            .Item("PaperSize") = GetLangString(281)
                        Case mEnumerations.EnumPaperSize.PaperSize_A3
                            .Item("PaperSize") = GetLangString(423)
                        Case mEnumerations.EnumPaperSize.PaperSize_B4_JIS
                            .Item("PaperSize") = GetLangString(424)
                        Case mEnumerations.EnumPaperSize.PaperSize_B5_JIS
                            .Item("PaperSize") = GetLangString(425)
                        Case mEnumerations.EnumPaperSize.PaperSize_Envelope
                            .Item("PaperSize") = GetLangString(426)
                        Case mEnumerations.EnumPaperSize.PaperSize_MonarchEnvelope
                            .Item("PaperSize") = GetLangString(427)
                        Case mEnumerations.EnumPaperSize.PaperSize_Executive
                            .Item("PaperSize") = GetLangString(428)
                        Case mEnumerations.EnumPaperSize.PaperSize_Legal
                            .Item("PaperSize") = GetLangString(429)
                        Case mEnumerations.EnumPaperSize.PaperSize_Tabloid
                            .Item("PaperSize") = GetLangString(430)
                    End Select

                    ' EndEdit commits the pending edits to the row before Save_To_Database
                    ' receives the table together with the same SELECT text.
                    .EndEdit()

                    bCheck = moDatabase.Save_To_Database(oDs.Tables("tblGeneral"), sSQL)

                    ' The database object's message is copied so that callers can read the failure
                    ' reason from msErrorMsg.
                    If bCheck = False Then
                        msErrorMsg = moDatabase.ErrorMsg
                    End If
                End With

                oDs.Dispose()
                oDs = Nothing

            End If

            Return bCheck

        Catch ex As Exception
            ' On this path no Return has run, so the assignment in the Finally block is what
            ' delivers False. Message 308 is appended to 322 only when moException is set to write
            ' a log.
            bCheck = False
            msErrorMsg = GetLangString(322)

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally

            RaiseEvent ShowStatus("")

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Return the function value.
            SaveGeneralData = bCheck

        End Try

    End Function

    ''' <summary>
    ''' Maps an alignment value to the word stored in the alignment columns: "Center", "Left" or
    ''' "Right". Any other value yields an empty string.
    ''' </summary>
    Private Function GetAlignmentForDB(ByVal uAlign As PriroZo.mCommonGlobals.Alignments) As String
        Dim sTmp As String = ""

        Select Case uAlign
            Case PriroZo.mCommonGlobals.Alignments.CenterAlign
                Return "Center"
            Case PriroZo.mCommonGlobals.Alignments.LeftAlign
                Return "Left"
            Case PriroZo.mCommonGlobals.Alignments.RightAlign
                Return "Right"
            Case Else
                Return sTmp
        End Select

    End Function

    ''' <summary>
    ''' Shows the modal report setup form. Returns True when validation and the connection succeed
    ''' and the dialog has been shown. Otherwise it returns False, with msErrorMsg set.
    ''' </summary>
    Public Function ShowMaintenance() As Boolean

        Dim bCheck As Boolean

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            'Reset the property; will be set to True if the active template is changed for the report
            mbActiveTemplateChanged = False

            ' A new report skips ValidateCommon, so its dialog can open even when the application
            ' name or report type is blank.
            If mbNewReport = False Then
                bCheck = ValidateCommon()
            Else
                bCheck = True
            End If

            If bCheck = True Then

                bCheck = moDatabase.OpenConnection()

                If bCheck = True Then

                    ' These globals are set before ShowDialog. The template-changed flag is
                    ' cleared and maintenance mode is raised, so the values read after the dialog
                    ' reflect only this session.
                    gsReportType = msReportType

                    Dim ofrmReportSetup As New frmReportSetup
                    gbActiveTemplateChanged = False
                    gbMaintenanceMode = True

                    ' Both flags are passed into the form and read back after ShowDialog returns,
                    ' so whatever values the form holds when it closes replace this object's
                    ' flags.
                    ofrmReportSetup.NewReport = mbNewReport
                    ofrmReportSetup.ForProgrammerUse = mbForProgramerUse

                    ofrmReportSetup.ShowDialog()

                    mbNewReport = ofrmReportSetup.NewReport
                    mbForProgramerUse = ofrmReportSetup.ForProgrammerUse

                    ' Maintenance mode is lowered once the dialog closes. mbActiveTemplateChanged
                    ' was reset at the start and is set here only from the global, so it is True
                    ' only when this session changed the active template.
                    gbMaintenanceMode = False
                    If gbActiveTemplateChanged = True Then
                        mbActiveTemplateChanged = True
                    End If

                Else
                    ' A failed connection skips the dialog and surfaces the database object's
                    ' message.
                    msErrorMsg = moDatabase.ErrorMsg
                End If

            End If

        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(323)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ShowMaintenance = bCheck

        End Try

    End Function

    ''' <summary>
    ''' Shows the abbreviated setup form. Only the application name is checked: no report type is
    ''' required, no globals are set and no form properties are read back. Returns True once the
    ''' dialog has been shown.
    ''' </summary>
    Public Function ShowAbbMaintenance() As Boolean

        Dim bCheck As Boolean

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            bCheck = ValidateCommonForAbbReport()

            If bCheck = True Then
                bCheck = moDatabase.OpenConnection()

                If bCheck = True Then
                    Dim ofrmReportSetup As New frmAbbreviatedReportSetup
                    ofrmReportSetup.ShowDialog()

                Else
                    msErrorMsg = moDatabase.ErrorMsg
                End If

            End If

        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(323)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ShowAbbMaintenance = bCheck
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when both the application name and the report type are non-blank. Because
    ''' of the early Return, when both are blank only message 153 is set and the report type is not
    ''' checked.
    ''' </summary>
    Private Function ValidateCommon() As Boolean
        Dim bCheck As Boolean

        Try
            bCheck = True

            If msApplicationName = "" Then
                bCheck = False
                'Application Name is blank
                msErrorMsg = GetLangString(153)
                Return bCheck
            End If

            If msReportType = "" Then
                bCheck = False
                'Report Type is blank
                msErrorMsg = GetLangString(236)
            End If


        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally
            ValidateCommon = bCheck

        End Try

    End Function
    ''' <summary>
    ''' Checks only the application name. A blank name sets message 153 and returns False.
    ''' </summary>
    Private Function ValidateCommonForAbbReport() As Boolean
        Dim bCheck As Boolean

        Try
            bCheck = True

            If msApplicationName = "" Then
                bCheck = False
                'Application Name is blank
                msErrorMsg = GetLangString(153)
            End If


        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(312)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally
            ValidateCommonForAbbReport = bCheck

        End Try

    End Function

    ''' <summary>
    ''' Saves sections in collection order and stops at the first one whose save returns False.
    ''' Sections saved before that point stay written.
    ''' </summary>
    Private Function SaveSections() As Boolean

        Dim bCheck As Boolean

        Dim i As Int32
        Dim j As Int32

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            bCheck = True

            For i = 0 To moSections.Count - 1
                bCheck = SaveSection(moSections.Item(i))

                ' After a section is deleted, the Id of every later item is decremented to match
                ' the UPDATE in SaveSection that shifts higher SectionIDs down by one. For
                ' example, with Ids 1, 2 and 3, deleting Id 2 turns the stored 3 into 2, and the
                ' item at index 2 gets Id 2. Because this runs after SaveSection, the delete uses
                ' the original Id, and later sections are saved under their new Ids.
                If moSections.Item(i).Status = ModifyStatus.DEL_RCD Then
                    'On deleting the section, reorder the sections
                    For j = i + 1 To moSections.Count - 1
                        moSections.Item(j).Id = moSections.Item(j).Id - 1
                    Next
                End If

                If bCheck = False Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(324)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            SaveSections = bCheck

        End Try

    End Function

    ''' <summary>
    ''' Has no As clause, so under Option Strict Off it returns an Object holding bCheck. It
    ''' branches on Status: MOD_RCD updates the existing rows, NEW_RCD inserts new ones and DEL_RCD
    ''' deletes. For any other status nothing is written and True is returned.
    ''' </summary>
    Private Function SaveSection(ByVal oSection As cSection)
        'save data to table
        Dim bCheck As Boolean
        Dim i As Int32

        Dim oDs As DataSet = New DataSet

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The status text names the section being saved and is cleared in the Finally block.
            RaiseEvent ShowStatus(GetLangString(360) & " " & oSection.Name)
            bCheck = True

            If oSection.Status = PriroZo.mCommonGlobals.ModifyStatus.MOD_RCD Then
                'while modifying the report

                'DO ENTRIES IN tblSection
                'Get only the row for a particular report
                Dim sSQL As String

                ' The row is keyed by both ReportId and SectionId, and Rows(0) below needs that
                ' row to exist.
                sSQL = "SELECT * FROM tblSections WHERE ReportId=" & mlReportId & " AND SectionId=" & oSection.Id

                oDs = moDatabase.GetDataSet(sSQL, "tblSections")

                With oDs.Tables("tblSections").Rows(0)

                    .BeginEdit()

                    ' Boolean section settings are stored as "Y" or "N" strings, like the flags in
                    ' tblGeneral.
                    If oSection.Visible = True Then
                        .Item("SectionVisible") = "Y"
                    Else
                        .Item("SectionVisible") = "N"
                    End If


                    .Item("DefFontName") = oSection.Title.Font.Name
                    .Item("TitleText") = oSection.Title.Text
                    .Item("TitleFontSize") = oSection.Title.Font.Size

                    If oSection.Title.Font.Bold = True Then
                        .Item("TitleFontBold") = "Y"
                    Else
                        .Item("TitleFontBold") = "N"
                    End If
                    If oSection.Title.Font.Italic = True Then
                        .Item("TitleFontItalic") = "Y"
                    Else
                        .Item("TitleFontItalic") = "N"
                    End If

                    .Item("TitleAlign") = GetAlignmentForDB(oSection.Align)
                    .Item("TitleColor") = oSection.Title.Color.ToArgb
                    If oSection.WrapText = True Then
                        .Item("ColHeaderWrap") = "Y"
                    Else
                        .Item("ColHeaderWrap") = "N"
                    End If
                    If oSection.NewPageBefore = True Then
                        .Item("NewpageBefore") = "Y"
                    Else
                        .Item("NewpageBefore") = "N"
                    End If
                    ' Border style, spacing values and section type are stored exactly as the
                    ' section holds them, with no mapping.
                    .Item("TableBorderStyle") = oSection.BorderStyle
                    .Item("LineSpacing") = oSection.LineSpacing
                    .Item("CustomSpacing") = oSection.CustomSpacing

                    .Item("SectionType") = oSection.Type
                    ' These two-letter position codes are the same ones SaveApplicablePosOnReport
                    ' writes to tblPositions. An unmatched value leaves PosOnReport unchanged.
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

                    bCheck = moDatabase.Save_To_Database(oDs.Tables("tblSections"), sSQL)

                    If bCheck = False Then
                        msErrorMsg = moDatabase.ErrorMsg
                    End If

                    ' Positions are saved first and then columns, each only when the previous step
                    ' returned True, so a failed row save skips both.
                    If bCheck = True Then
                        bCheck = SaveApplicablePosOnReport(oSection)

                    End If

                    If bCheck = True Then
                        bCheck = SaveColumns(oSection)
                    End If

                End With

                oDs.Dispose()
                oDs = Nothing

            ElseIf oSection.Status = PriroZo.mCommonGlobals.ModifyStatus.NEW_RCD Then 'While Adding a new section

                Dim sSQL As String
                ' NoOfSections is set to the new section's Id. For example, a new section with Id
                ' 4 stores 4. The section and column inserts run only when this UPDATE affected at
                ' least one row.
                sSQL = "UPDATE tblGeneral SET NoOfSections = " & oSection.Id & " WHERE ReportID = " & mlReportId
                If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) > 0 Then

                    If InsertIntoTable_Sections(oSection) = True Then

                        ' Every column of the new section is inserted under oSection.Id.
                        For i = 0 To oSection.Columns.Count - 1
                            If InsertIntoTable_ReportDetails(oSection.Columns.Item(i), oSection.Id) = True Then
                                bCheck = True
                            End If  'InsertIntoTable_ReportDetails
                        Next
                    End If  'InsertIntoTable_Sections

                End If

            ElseIf oSection.Status = PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD Then
                'Delete rows into the Report Detail Table
                Dim sSQL As String
                ' Deletion runs in this order: detail rows, then the section row, then the section
                ' count, then renumbering. Each statement runs only when the previous one affected
                ' at least one row.
                sSQL = "DELETE * FROM tblReportDetails WHERE ReportID  = " & mlReportId & _
                     " AND SectionID  = " & oSection.Id

                If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) > 0 Then

                    'Delete corresponding section row into the Section Table
                    sSQL = "DELETE  * FROM tblSections WHERE ReportID = " & mlReportId & _
                         " AND SectionID = " & oSection.Id
                    If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) > 0 Then

                        'update the General Table
                        sSQL = "UPDATE tblGeneral SET NoOfSections = " & moSections.Count - 1 & " WHERE ReportID = " & mlReportId
                        ' The deleted section is still in moSections at this point, hence Count -
                        ' 1. For example, five sections with one being deleted stores 4.
                        If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) > 0 Then

                            'Update the SectionID
                            sSQL = "UPDATE tblSections SET SectionID = SectionID - 1 WHERE ReportID = " & mlReportId & " AND SectionID > " & oSection.Id

                            ' SectionIDs above the deleted one move down by one. For example,
                            ' deleting 2 out of 1 to 4 turns 3 and 4 into 2 and 3.
                            If moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) > 0 Then
                                bCheck = True  'Operation Sucessfull
                            End If

                        End If
                    End If
                End If
            End If

            Return bCheck

        Catch ex As Exception
            bCheck = False
            msErrorMsg = GetLangString(324)

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally
            RaiseEvent ShowStatus("")

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Return the function value.
            SaveSection = bCheck

        End Try

    End Function

    ''' <summary>
    ''' Rewrites a section's tblPositions rows. It deletes them all, reloads the now-empty table to
    ''' get its columns, adds one row per distinct position code and saves the table.
    ''' </summary>
    Private Function SaveApplicablePosOnReport(ByVal oSection As cSection) As Boolean

        Dim sSQL As String
        Dim dtPos As DataTable
        Dim bCheck As Boolean
        Dim drNew As DataRow
        Dim drExisting() As DataRow
        Dim sType As String = ""
        Dim bExit As Boolean
        Dim i As Int32
        Dim aPos() As mEnumerations.EnumPosOnReport

        Try

            'First remove all the previous records for a section
            'in tblPositions table.
            'In the manage reports window, if the width of a column is
            'changed, then the entries in the tblPositions are not effected.
            'Hence we need to first delete the previous records and then insert the new records

            sSQL = "DELETE FROM tblPositions WHERE ReportId=" & mlReportId & " AND " & _
                   "SectionId=" & oSection.Id

            moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

            ' Insertion proceeds only when the database object reports no error message after the
            ' delete.
            If moDatabase.ErrorMsg = "" Then

                'Now insert the records in tblPositions table
                sSQL = "SELECT * FROM tblPositions WHERE ReportId=" & mlReportId & " AND " & _
                       "SectionId=" & oSection.Id

                dtPos = moDatabase.GetDataTableUsingDataReader(sSQL, "Pos")

                If Not dtPos Is Nothing Then

                    ' Uses AvailablePositionOnReport when it is set. Otherwise it uses a
                    ' one-element array holding the section's own PositionOnReport.
                    aPos = oSection.AvailablePositionOnReport
                    If Not aPos Is Nothing Then
                    Else
                        ReDim aPos(0)
                        aPos(0) = oSection.PositionOnReport
                    End If

                    For i = 0 To aPos.Length - 1

                        bExit = False
                        Select Case aPos(i)

                            Case mEnumerations.EnumPosOnReport.ReportHeader
                                sType = "RH"

                            Case mEnumerations.EnumPosOnReport.PageHeader
                                sType = "PH"

                            Case mEnumerations.EnumPosOnReport.ReportDetail
                                sType = "RD"

                            Case mEnumerations.EnumPosOnReport.PageFooter
                                sType = "PF"

                            Case mEnumerations.EnumPosOnReport.ReportFooter
                                sType = "RF"

                            Case Else
                                ' Under Option Strict Off, the enum value is implicitly converted
                                ' to a string here.
                                sType = oSection.PositionOnReport

                        End Select

                        ' Select also sees rows added earlier in this loop, so a repeated code
                        ' yields one row. For example, PH, PH, RD adds only PH and RD.
                        drExisting = dtPos.Select("PositionOnReport=" & moGlobalGen.QuotedString(sType, False))
                        If Not drExisting Is Nothing Then
                            If drExisting.Length > 0 Then
                                bExit = True
                            End If
                        End If

                        If bExit = False Then
                            drNew = dtPos.NewRow()
                            drNew.Item("ReportId") = mlReportId
                            drNew.Item("SectionId") = oSection.Id
                            drNew.Item("PositionOnReport") = sType
                            dtPos.Rows.Add(drNew)

                        End If

                    Next

                    If moDatabase.Save_To_Database(dtPos, sSQL) = True Then
                        bCheck = True
                    End If

                End If

            End If

            bCheck = True

        Catch ex As Exception
            ' Unlike the other methods here, an exception only returns False: it sets no
            ' msErrorMsg and does not call moException.
            bCheck = False
        Finally
            SaveApplicablePosOnReport = bCheck
        End Try

    End Function
    ''' <summary>
    ''' Saves each column through SaveColumn with the section's Id and stops at the first one that
    ''' returns False.
    ''' </summary>
    Private Function SaveColumns(ByVal oSection As cSection) As Boolean
        'Save reports headers to table
        Dim bCheck As Boolean
        Dim i As Int32
        Dim k As Int32
        Dim j As Int32

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            bCheck = True
            j = oSection.Id

            'Loop through all fields and send to DB
            For i = 0 To oSection.Columns.Count - 1
                bCheck = SaveColumn(oSection.Columns.Item(i), j)
                ' After a column is deleted, ColId is decremented for that column itself and for
                ' every later column.
                If oSection.Columns.Item(i).Status = ModifyStatus.DEL_RCD Then
                    'On deleting the column, reorder the columns
                    For k = i To oSection.Columns.Count - 1
                        oSection.Columns.Item(k).ColId = oSection.Columns.Item(k).ColId - 1
                    Next
                End If
                If bCheck = False Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            bCheck = False
            ' Message 325 covers any exception raised while looping over the columns, including
            ' one from SaveColumn.
            msErrorMsg = GetLangString(325)

            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
            End If

            moException.HandleException(ex)

        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' Return the function value.
            SaveColumns = bCheck

        End Try

    End Function

End Class
