' Builds a C1 print document from report pieces that callers collect between paired Start/End
' calls, then exports it or shows it in a preview. StartReport loads the report definition, and
' EndReport renders and outputs the result. Between them, StartSection/EndSection,
' StartGraphics/EndGraphics and StartText/EndText each fill a single "current" object, which the
' End call clones into a position-specific list. ProcessReport walks those lists in a fixed order
' (report header, detail, report footer, charts) through RenderObject. It works inside a document
' that StartDoc opens with the page header and footer, and EndDoc closes it. Shared flags
' (mbReportStarted, mbSectionStarted, mbGraphicsStarted, mbTextStarted) enforce the call order,
' and errors come back as a False return with the text in msErrorMsg.
Imports C1.C1Report, System.IO
Imports ZenroMexV3
Imports ZenroMexV3.cProcess
Imports ZenroMexV3.cFileUtils
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Partial Public Class cReport

#Region " Start, End Report "

    Private Function StartDoc() As Boolean
        Dim oPageSettings As New C1.C1Preview.PageLayout()
        oPageSettings.PageSettings = New C1.C1Preview.C1PageSettings()

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim sStatus As String = mGlobal.GetLangString(368)  '"Creating report.."
            RaiseEvent ShowStatus(sStatus)
            ' A new document is created on every render, so nothing from a previous EndReport
            ' carries over; units are set to inches so the margins and widths below are read as
            ' inches.
            moDocument = New C1.C1Preview.C1PrintDocument()
            moDocument.DefaultUnit = C1.C1Preview.UnitTypeEnum.Inch
            moDocument.ResolvedUnit = C1.C1Preview.UnitTypeEnum.Inch
            moDocument.AllowNonReflowableDocs = True

            With moDocument.PageLayout.PageSettings()
                ' Width and height are first set to US Letter size; PaperKind below then replaces
                ' the paper for any page type matched in the Select, and an unmatched page type
                ' keeps this 8.5 x 11 size.
                .Width = 8.5
                .Height = 11.0#
                .LeftMargin = moPageSettings.LeftMargin
                .RightMargin = moPageSettings.RightMargin
                .TopMargin = moPageSettings.TopMargin
                .BottomMargin = moPageSettings.BottomMargin
                If moPageSettings.Orientation = mEnumerations.EnumPageOrientation.Landscape Then
                    .Landscape = True
                Else
                    .Landscape = False
                End If
                Select Case moPageSettings.PageType
                    Case mEnumerations.EnumPaperSize.PaperSize_Letter
                        .PaperKind = System.Drawing.Printing.PaperKind.Letter
                    Case mEnumerations.EnumPaperSize.PaperSize_A4
                        .PaperKind = System.Drawing.Printing.PaperKind.A4
                    Case mEnumerations.EnumPaperSize.PaperSize_A3
                        .PaperKind = System.Drawing.Printing.PaperKind.A3
                    Case mEnumerations.EnumPaperSize.PaperSize_B4_JIS
                        .PaperKind = System.Drawing.Printing.PaperKind.B4
                    Case mEnumerations.EnumPaperSize.PaperSize_B5_JIS
                        .PaperKind = System.Drawing.Printing.PaperKind.B5
                    Case mEnumerations.EnumPaperSize.PaperSize_Envelope
                        .PaperKind = System.Drawing.Printing.PaperKind.Number10Envelope
                    Case mEnumerations.EnumPaperSize.PaperSize_Executive
                        .PaperKind = System.Drawing.Printing.PaperKind.Executive
                    Case mEnumerations.EnumPaperSize.PaperSize_Legal
                        .PaperKind = System.Drawing.Printing.PaperKind.Legal
                    Case mEnumerations.EnumPaperSize.PaperSize_MonarchEnvelope
                        .PaperKind = System.Drawing.Printing.PaperKind.MonarchEnvelope
                    Case mEnumerations.EnumPaperSize.PaperSize_Tabloid
                        .PaperKind = System.Drawing.Printing.PaperKind.Tabloid
                End Select
                ' The usable width is cached here because DisplayGraphics and the chart loop in
                ' ProcessReport use it as the block width for every image.
                mnClientAreaWidth = moPageSettings.AvailablePageWidth
            End With
            ' The page header and page footer are set up before moDocument.StartDoc, and each step
            ' runs only if the one before it returned True. If SetPageHeader fails, the footer is
            ' never built and the document is never started.
            StartDoc = SetPageHeader()
            If StartDoc Then
                StartDoc = SetPageFooter()
                If StartDoc Then
                    moDocument.StartDoc()
                End If
            End If
        Catch ex As Exception
            StartDoc = False
            msErrorMsg = mGlobal.GetLangString(369)  'Unexpected error while starting report!
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more information.
            End If
            moException.HandleException(ex)
        Finally
            ' Runs on both success and failure, so the status bar is always cleared and the wait
            ' cursor always reset.
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default
        End Try

    End Function

    Private Sub EndDoc()
        moDocument.EndDoc()
    End Sub

    ''' <summary>
    ''' Called when the "default" flag of the current template may have changed. It returns True
    ''' without touching the database when mbDefaultTemplateChanged is False. Database failures are
    ''' detected through moDatabase.ErrorMsg, not through exceptions.
    ''' </summary>
    Private Function SaveAsDefault() As Boolean
        Dim sSql As String

        Try
            Cursor.Current = Cursors.WaitCursor
            SaveAsDefault = True
            If mbDefaultTemplateChanged Then
                ' Making this template the default takes two updates in order: first clear every
                ' current default of the same report type and application, then mark this
                ' ReportId. Reversing the order would clear the flag just set, because this row
                ' also matches the first WHERE clause.
                If mbDefault Then
                    'Set IsDefault = N for the same Type and Application 
                    sSql = "UPDATE tblReportName SET IsDefault='N' WHERE ReportType=" & moGlobalGen.QuotedString(Me.msReportType, False) & " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False) & " AND IsDefault='Y'"
                    moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql)
                    If moDatabase.ErrorMsg = "" Then
                        'Set this template as default 
                        sSql = "UPDATE tblReportName SET IsDefault='Y' WHERE ReportId=" & Me.mlReportId
                        moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql)
                        If moDatabase.ErrorMsg <> "" Then
                            SaveAsDefault = False
                            msErrorMsg = moDatabase.ErrorMsg
                        End If
                    Else
                        SaveAsDefault = False
                        msErrorMsg = moDatabase.ErrorMsg
                    End If
                Else
                    ' Removing the default only clears this row, and SetSystemReportAsDefault then
                    ' hands the default back to the system report(s) of the same type and
                    ' application, so the type is not left without a default.
                    sSql = "UPDATE tblReportName SET IsDefault='N' WHERE ReportId=" & Me.mlReportId
                    moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql)
                    If moDatabase.ErrorMsg = "" Then
                        SaveAsDefault = SetSystemReportAsDefault()
                    Else
                        SaveAsDefault = False
                        msErrorMsg = moDatabase.ErrorMsg
                    End If
                End If
            End If
        Catch ex As Exception
            SaveAsDefault = False
            msErrorMsg = mGlobal.GetLangString(322)  'Unexpected error while saving default profile.
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more information.
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Marks every row of this report type and application that has SystemReport='Y' as the
    ''' default. The result is True only when moDatabase.ErrorMsg is empty after the update. On a
    ''' database error it returns False without setting msErrorMsg.
    ''' </summary>
    Private Function SetSystemReportAsDefault() As Boolean
        Dim sSql As String
        Try
            Cursor.Current = Cursors.WaitCursor
            sSql = "UPDATE tblReportName SET IsDefault='Y' WHERE ReportType=" & moGlobalGen.QuotedString(Me.msReportType, False) & " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False) & " AND SystemReport='Y'"
            moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSql)
            If moDatabase.ErrorMsg = "" Then
                SetSystemReportAsDefault = True
            Else
                SetSystemReportAsDefault = False
            End If
        Catch ex As Exception
            SetSystemReportAsDefault = False
            msErrorMsg = mGlobal.GetLangString(322)  'Unexpected error while saving default profile.
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more information.
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

#End Region

#Region " Sections "
    ''' <summary>
    ''' Looks up a section template by exact Name among moSections, and only after StartReport has
    ''' succeeded. The first match wins. A clone becomes the current section, so callers can fill
    ''' CurrentSection without changing the stored definition, which later calls may reuse. Example:
    ''' StartSection("Totals") with no section named "Totals" returns False, and msErrorMsg ends
    ''' with 'Totals' in quotes.
    ''' </summary>
    Public Function StartSection(ByVal sSectionName As String) As Boolean
        Dim lCont As Integer
        Dim bFound As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            StartSection = False
            If mbReportStarted = True Then
                For lCont = 0 To moSections.Count - 1
                    If moSections(lCont).Name = sSectionName Then
                        moCurrentSection = New cSection
                        ' The working copy is a clone of the template; the cSection created on the
                        ' line above is replaced at once.
                        moCurrentSection = moSections(lCont).Clone
                        mbSectionStarted = True
                        bFound = True
                        StartSection = True
                        Exit For
                    End If
                Next lCont
                If bFound = False Then
                    'Section is not defined in the report
                    msErrorMsg = mGlobal.GetLangString(370) & " '" & sSectionName & "'" 'Undefined section
                End If
            Else
                msErrorMsg = mGlobal.GetLangString(371) 'Cannot start a section if a report was not started first.
            End If
        Catch ex As Exception
            StartSection = False
            msErrorMsg = mGlobal.GetLangString(372) 'Unexpected error while starting section!
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more information.
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Gives callers the working copy created by StartSection; it is Nothing before any
    ''' StartSection and again after EndSection.
    ''' </summary>
    Public ReadOnly Property CurrentSection() As cSection
        Get
            CurrentSection = moCurrentSection
        End Get
    End Property

    ''' <summary>
    ''' Files the current section into the list for its PositionOnReport. Header and footer lists
    ''' keep only one section per Name: a second EndSection for an existing name is silently not
    ''' added. Detail sections are appended every time, so a detail section can repeat many times,
    ''' once per call. A clone is stored, so the working copy can be dropped safely.
    ''' </summary>
    Public Function EndSection() As Boolean
        Dim lCont As Integer
        Dim bExists As Boolean = False
        Dim oPageHeaderSection As cSection
        Dim oPageFooterSection As cSection
        Dim oReportHeaderSection As cSection
        Dim oReportFooterSection As cSection

        Try
            Cursor.Current = Cursors.WaitCursor
            If mbSectionStarted Then
                ' A position that matches none of the cases adds nothing, yet the section is still
                ' closed and True is returned below.
                Select Case moCurrentSection.PositionOnReport
                    Case mEnumerations.EnumPosOnReport.ReportHeader
                        For lCont = 0 To moReportHeaderRenderObjects.Count - 1
                            oReportHeaderSection = moReportHeaderRenderObjects(lCont)
                            If oReportHeaderSection.Name = moCurrentSection.Name Then
                                bExists = True
                                Exit For
                            End If
                        Next lCont
                        If bExists = False Then
                            moReportHeaderRenderObjects.Add(moCurrentSection.Clone)
                        End If

                    Case mEnumerations.EnumPosOnReport.PageHeader
                        For lCont = 0 To moPageHeaderRenderObjects.Count - 1
                            oPageHeaderSection = moPageHeaderRenderObjects(lCont)
                            If oPageHeaderSection.Name = moCurrentSection.Name Then
                                bExists = True
                                Exit For
                            End If
                        Next lCont
                        If bExists = False Then
                            moPageHeaderRenderObjects.Add(moCurrentSection.Clone)
                        End If

                    Case mEnumerations.EnumPosOnReport.ReportDetail
                        moRenderObjects.Add(moCurrentSection.Clone)

                    Case mEnumerations.EnumPosOnReport.PageFooter
                        For lCont = 0 To moPageFooterRenderObjects.Count - 1
                            oPageFooterSection = moPageFooterRenderObjects(lCont)
                            If oPageFooterSection.Name = moCurrentSection.Name Then
                                bExists = True
                                Exit For
                            End If
                        Next lCont
                        If bExists = False Then
                            moPageFooterRenderObjects.Add(moCurrentSection.Clone)
                        End If

                    Case mEnumerations.EnumPosOnReport.ReportFooter
                        For lCont = 0 To moReportFooterRenderObjects.Count - 1
                            oReportFooterSection = moReportFooterRenderObjects(lCont)
                            If oReportFooterSection.Name = moCurrentSection.Name Then
                                bExists = True
                                Exit For
                            End If
                        Next lCont
                        If bExists = False Then
                            moReportFooterRenderObjects.Add(moCurrentSection.Clone)
                        End If
                End Select

                ' Clearing the current section and the flag lets the next StartSection begin
                ' fresh; a second EndSection without a new StartSection fails with the message
                ' below.
                moCurrentSection = Nothing
                mbSectionStarted = False
                EndSection = True
            Else
                EndSection = False
                msErrorMsg = mGlobal.GetLangString(373)   'Cannot end a section if a previous section was not started.
            End If
        Catch ex As Exception
            EndSection = False
            msErrorMsg = mGlobal.GetLangString(374)      'Unexpected error while ending section!
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more information.
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

#End Region

#Region " Report Identifcation "


#End Region

#Region "Build Report"


#End Region

#Region "Render Report"
    ''' <summary>
    ''' Opens a report for collection. Chart images left from an earlier run are dropped first.
    ''' ValidateStartReport must pass. The definition is read again only when msReportType differs
    ''' from msCurrentReportDefinition, so repeated runs of the same report type reuse the loaded
    ''' definition. mbReportStarted mirrors the result, and the other Start* methods require it.
    ''' </summary>
    Public Function StartReport() As Boolean
        Dim bOk As Boolean
        Cursor.Current = Cursors.WaitCursor
        moChartImageArray = Nothing
        bOk = ValidateStartReport()

        If bOk Then
            If msReportType <> msCurrentReportDefinition Then
                bOk = ReadReport()
            End If
        End If

        If bOk = True Then
            mbReportStarted = True
        Else
            mbReportStarted = False
        End If
        Cursor.Current = Cursors.Default
        Return mbReportStarted
    End Function

    ''' <summary>
    ''' ProcessReport renders and PrepareOutput exports or previews, in that order. mbReportStarted
    ''' is reset only when both succeed; otherwise the return keeps its default value of False. The
    ''' collected objects and chart images are cleared in every case, including failure, so a new
    ''' run must collect its sections again.
    ''' </summary>
    Public Function EndReport() As Boolean
        Cursor.Current = Cursors.WaitCursor
        If mbReportStarted Then
            If ProcessReport() Then
                If PrepareOutput() Then
                    mbReportStarted = False
                    EndReport = True
                End If
            End If
        Else
            msErrorMsg = mGlobal.GetLangString(375) 'Cannot end a report if a report was not started first.
            EndReport = False
        End If
        moChartImageArray = Nothing
        Me.moRenderObjects.Clear()
        moReportHeaderRenderObjects.Clear()
        moPageHeaderRenderObjects.Clear()
        moPageFooterRenderObjects.Clear()
        moReportFooterRenderObjects.Clear()
        Cursor.Current = Cursors.Default
        Return EndReport
    End Function

#End Region

#Region "Graphics"

    ''' <summary>
    ''' Graphics are only allowed inside a started report. Each call replaces any unfinished current
    ''' graphic with a new empty cGraphics.
    ''' </summary>
    Public Function StartGraphics() As Boolean
        Cursor.Current = Cursors.WaitCursor
        If mbReportStarted Then
            moCurrentGraphics = New cGraphics
            mbGraphicsStarted = True
            StartGraphics = True
        Else
            StartGraphics = False
            msErrorMsg = mGlobal.GetLangString(376)
        End If
        Cursor.Current = Cursors.Default
    End Function

    Public ReadOnly Property CurrentGraphics() As cGraphics
        Get
            Return moCurrentGraphics
        End Get
    End Property

    ''' <summary>
    ''' Graphics are appended to moRenderObjects, the same detail list as detail sections and text.
    ''' ProcessReport therefore renders them in the order in which the End* calls were made.
    ''' </summary>
    Public Function EndGraphics() As Boolean
        Cursor.Current = Cursors.WaitCursor

        If mbGraphicsStarted Then
            moRenderObjects.Add(moCurrentGraphics.Clone)
            moCurrentGraphics = Nothing
            mbGraphicsStarted = False
            EndGraphics = True
        Else
            EndGraphics = False
            msErrorMsg = mGlobal.GetLangString(377)
        End If
        Cursor.Current = Cursors.Default
    End Function

#End Region

#Region "Text"

    ''' <summary>
    ''' Same pattern as StartGraphics: a new empty cTextElement becomes the current text, and a
    ''' previous unfinished one is discarded.
    ''' </summary>
    Public Function StartText() As Boolean
        Cursor.Current = Cursors.WaitCursor
        If mbReportStarted Then
            moCurrentText = New cTextElement
            mbTextStarted = True
            StartText = True
        Else
            'Cannot start any elements for the report until you start a report first.
            StartText = False
            msErrorMsg = mGlobal.GetLangString(378)
        End If
        Cursor.Current = Cursors.Default
    End Function
    Public ReadOnly Property CurrentText() As cTextElement
        Get
            Return moCurrentText
        End Get

    End Property

    ''' <summary>
    ''' Stores a clone of the current text in the detail list, then clears it so a second EndText
    ''' without StartText fails.
    ''' </summary>
    Public Function EndText() As Boolean
        Cursor.Current = Cursors.WaitCursor

        If mbTextStarted Then
            moRenderObjects.Add(moCurrentText.Clone)
            moCurrentText = Nothing
            mbTextStarted = False
            EndText = True
        Else
            EndText = False
            msErrorMsg = mGlobal.GetLangString(379) 'Cannot end a text if it was not started.
        End If
        Cursor.Current = Cursors.Default
    End Function

#End Region

#Region "Private Functions"

    'Renders the collected report objects into the print document.
    Private Function ProcessReport() As Boolean
        Dim ImagePrint As C1.C1Preview.ImageAlign
        Dim lCont As Integer
        Dim lContH As Integer
        Dim sStatus As String
        Dim rimg As C1.C1Preview.RenderImage
        Dim contador As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
            sStatus = mGlobal.GetLangString(380) 'Creating report...
            RaiseEvent ShowStatus(sStatus)
            ' The page index restarts at 1 for every render.
            miPageIndex = 1
            ProcessReport = StartDoc()
            If ProcessReport = True Then
                ' The fixed report header from the definition is rendered before the report-header
                ' sections collected by EndSection. Each loop stops at the first RenderObject that
                ' returns False, and that False becomes the result.
                ProcessReport = RenderObject(moReportHeader)
                If ProcessReport Then
                    For lContH = 0 To moReportHeaderRenderObjects.Count - 1
                        ProcessReport = RenderObject(moReportHeaderRenderObjects(lContH))
                        If ProcessReport = False Then
                            Exit For
                        End If
                    Next
                End If
                If ProcessReport Then
                    For lCont = 0 To moRenderObjects.Count - 1
                        ' moCurrentRender exposes the object being rendered to other members
                        ' during RenderObject.
                        moCurrentRender = moRenderObjects(lCont)
                        ProcessReport = RenderObject(moRenderObjects(lCont))
                        If ProcessReport = False Then
                            Exit For
                        End If
                        'After we process the first object on the report set PageJustStarted to false
                        mbPageJustStarted = False
                    Next
                    If ProcessReport Then
                        ProcessReport = RenderObject(moReportFooter)
                    End If
                    If ProcessReport Then
                        For lContH = 0 To moReportFooterRenderObjects.Count - 1
                            ProcessReport = RenderObject(moReportFooterRenderObjects(lContH))
                            If ProcessReport = False Then
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' Chart images are always rendered after the report footer sections, one block
                ' each, centered as DisplayGraphics centers an image.
                ImagePrint.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Center
                If Not moChartImageArray Is Nothing Then
                    If ProcessReport = True Then
                        ' Null entries in the chart array are skipped. Each image is rendered as a
                        ' block as wide as the client area, with the image's own Height as the
                        ' block height. The array is cleared after rendering so the images are not
                        ' added again.
                        For contador = 0 To moChartImageArray.Length - 1
                            rimg = New C1.C1Preview.RenderImage(moDocument)
                            If moChartImageArray(contador) IsNot Nothing Then
                                rimg.Image = moChartImageArray(contador)
                                rimg.Height = moChartImageArray(contador).Height
                                rimg.Width = moChartImageArray(contador).Width

                                If rimg.Image IsNot Nothing Then
                                    moDocument.RenderBlockImage(rimg.Image, mnClientAreaWidth, moChartImageArray(contador).Height, ImagePrint)
                                End If
                            End If

                        Next

                        moChartImageArray = Nothing

                    End If
                End If

            End If
            ' EndDoc runs whatever StartDoc or rendering returned, so the document is closed
            ' before PrepareOutput uses it; an exception thrown before this point skips it.
            EndDoc()
        Catch ex As Exception
            ProcessReport = False
            msErrorMsg = mGlobal.GetLangString(381)  ' "Unexpected error while processing report!"
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more informaation.
            End If
            moException.HandleException(ex)
        Finally
            sStatus = ""
            RaiseEvent ShowStatus(sStatus)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    'Used to draw graphics
    Private Function DisplayGraphics(ByVal oGraphics As cGraphics) As Boolean
        Dim sStatus As String
        Dim loRenderImgH As C1.C1Preview.RenderImage
        Dim ImagePrint As C1.C1Preview.ImageAlign
        Try
            Cursor.Current = Cursors.WaitCursor
            sStatus = mGlobal.GetLangString(382) 'Displaying graphics...
            RaiseEvent ShowStatus(sStatus)

            ImagePrint = New C1.C1Preview.ImageAlign
            loRenderImgH = New C1.C1Preview.RenderImage(moDocument)
            loRenderImgH.Image = Image.FromFile(oGraphics.FilePath)
            ' An alignment other than the three listed keeps the ImageAlign default.
            Select Case oGraphics.Alignment
                Case PriroZo.mCommonGlobals.Alignments.CenterAlign
                    ImagePrint.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Center
                Case PriroZo.mCommonGlobals.Alignments.LeftAlign
                    ImagePrint.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Left
                Case PriroZo.mCommonGlobals.Alignments.RightAlign
                    ImagePrint.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Right
            End Select
            loRenderImgH.Height = oGraphics.Height
            loRenderImgH.Width = oGraphics.Width
            ' The block spans the whole client area width; the ImageAlign position places the
            ' image within that width.
            moDocument.RenderBlockImage(loRenderImgH.Image, mnClientAreaWidth, loRenderImgH.Height, ImagePrint)
            If oGraphics.SkipLineAfter = True Then
                ' A block holding a single space is the blank line that SkipLineAfter asks for.
                moDocument.RenderBlockText(" ")
            End If

            DisplayGraphics = True
        Catch ex As Exception
            DisplayGraphics = False
            msErrorMsg = mGlobal.GetLangString(383)  '"Unexpected error while displaying graphic!"
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more informaation.
            End If
            moException.HandleException(ex)
        Finally
            sStatus = ""
            RaiseEvent ShowStatus(sStatus)
            Cursor.Current = Cursors.Default
        End Try
    End Function


    'Used to display text
    Private Function DisplayText(ByVal oText As cTextElement) As Boolean
        Dim sStatus As String
        Dim loFont As System.Drawing.Font = Nothing
        Dim loRenderText As C1.C1Preview.RenderText

        Try
            Cursor.Current = Cursors.WaitCursor
            sStatus = mGlobal.GetLangString(384)  'Displaying text...
            RaiseEvent ShowStatus(sStatus)

            loRenderText = New C1.C1Preview.RenderText(moDocument)
            loRenderText.Text = oText.Text
            ' The Boolean from oText.Font.GetFont decides the whole result: on False nothing is
            ' rendered and the function returns False without setting msErrorMsg here.
            DisplayText = oText.Font.GetFont(loFont)
            If DisplayText = True Then
                loRenderText.Style.Font = loFont
                Select Case oText.Align
                    Case PriroZo.mCommonGlobals.Alignments.CenterAlign
                        loRenderText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
                    Case PriroZo.mCommonGlobals.Alignments.LeftAlign
                        loRenderText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                    Case PriroZo.mCommonGlobals.Alignments.RightAlign
                        loRenderText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                End Select
                loRenderText.Style.TextColor = oText.Color

                If oText.SkipLineAfter Then
                    ' The blank line after the text is made by appending a line break to the text
                    ' itself, not by a separate block as in DisplayGraphics.
                    loRenderText.Text = loRenderText.Text & vbCrLf
                End If
                moDocument.RenderBlock(loRenderText)
            End If
        Catch ex As Exception
            DisplayText = False
            msErrorMsg = mGlobal.GetLangString(385)  'Unexpected error while displaying text!
            If moException.WriteToLog Then
                msErrorMsg &= vbCrLf & mGlobal.GetLangString(308) 'Contact systems support for more informaation.
            End If
            moException.HandleException(ex)
        Finally
            sStatus = ""
            RaiseEvent ShowStatus(sStatus)
            Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Exports only when mbSaveToFile is set. An empty export path falls back to the application's
    ''' startup folder. The Select picks the exporter for muOutPutFormat, and any other format value
    ''' leaves the result True. The return value reflects the export only; the preview below does
    ''' not change it.
    ''' </summary>
    Private Function PrepareOutput() As Boolean
        PrepareOutput = True
        Cursor.Current = Cursors.WaitCursor

        ' first, get the output format variable
        If mbSaveToFile = True Then
            If msExportPath = "" Then
                msExportPath = Application.StartupPath
            End If
            Select Case muOutPutFormat
                Case mEnumerations.EnumOututFormat.PDF
                    PrepareOutput = ExportToPDF()
                Case mEnumerations.EnumOututFormat.WORD
                    PrepareOutput = ExportToWord()
                Case mEnumerations.EnumOututFormat.HTML
                    PrepareOutput = ExportToHTML()
                Case mEnumerations.EnumOututFormat.EXCEL
                    PrepareOutput = ExportToExcel()
            End Select
        End If
        ' The export error is appended to any message the exporter already set, so both reasons
        ' reach the caller.
        If PrepareOutput = False Then
            msErrorMsg = msErrorMsg & vbCrLf & mGlobal.GetLangString(406) '"Unable to export the selected report to file."
        End If

        Cursor.Current = Cursors.Default

        ' The preview is shown even when the export failed. ShowDialog blocks until the user
        ' closes the form, and the form is then disposed. The Show* flags are copied to the form
        ' before it opens.
        If Me.mbViewReport = True Then
            Dim oView As New frmReport
            oView.ShowPDFReport = mbShowPDF
            oView.ShowExcelReport = mbShowExcel
            oView.ShowRTFReport = mbShowRTF
            oView.C1PrintPreview.Document = moDocument
            oView.C1PrintPreview.PreviewPane.ZoomFactor = 1
            oView.ShowDialog()
            oView.Dispose()
        End If


    End Function


#End Region 'Private Functions


End Class
