' Builds a report as a C1PrintDocument from pieces the caller queues between StartReport and
' EndReport, and records which stored report is the default of its type. Callers open a report,
' then bracket each piece with StartSection/EndSection, StartGraphics/EndGraphics or
' StartText/EndText, filling it through the matching Current property. Each End call queues a
' clone into per-position lists. EndReport then renders the lists in document order through
' ProcessReport, exports or previews the result in PrepareOutput, and clears every list. Failures
' return False and leave a localized message in msErrorMsg.
Option Explicit On
Imports PriroZo.mCommonGlobals

Partial Public Class cReport
	'local base variables

	Private moPageHeaderRenderObjects As System.Collections.ObjectModel.Collection(Of Object)
	''' <summary>
	''' Sections queued by position on the report; header and footer lists hold at most one clone
	''' per section name, and all are emptied by EndReport.
	''' </summary>
	Private moReportHeaderRenderObjects As System.Collections.ObjectModel.Collection(Of Object)
	Private moReportFooterRenderObjects As System.Collections.ObjectModel.Collection(Of Object)
	''' <summary>
	''' Detail sections, graphics and text elements share this list, so they render in the order
	''' their End calls were made.
	''' </summary>
	Private moRenderObjects As System.Collections.ObjectModel.Collection(Of Object)

	''' <summary>
	''' Working copies that callers fill between a Start call and its End call; each is set to
	''' Nothing once its End call has queued a clone.
	''' </summary>
	Private moCurrentSection As cSection
	Private moCurrentGraphics As cGraphics
	Private moCurrentText As cTextElement

	'-------------------
	Private mbViewReport As Boolean
  ''' <summary>
  ''' Report, section, graphics and text states are tracked separately; sections, graphics and text
  ''' each need only mbReportStarted, not each other.
  ''' </summary>
  Private mbReportStarted As Boolean
  Private mbSectionStarted As Boolean
  Private mbGraphicsStarted As Boolean
  Private mbTextStarted As Boolean

  ''' <summary>
  ''' Chart images rendered at the very end of the document, after the report footer; cleared both
  ''' when a report starts and when it ends.
  ''' </summary>
  Private moChartImageArray As Image()

  ' error handling stuff 

  ' --------------------------------------------------------------
  '*** The Document start and docs
  ' --------------------------------------------------------------
  Private Function StartDoc() As Boolean

    ' This local layout is never attached; the settings below go straight onto the document's own
    ' PageLayout.
    Dim oPageLayout As New C1.C1Preview.PageLayout
    oPageLayout.PageSettings = New C1.C1Preview.C1PageSettings
    Dim sStatus As String

    Try
      Cursor.Current = Cursors.WaitCursor

      sStatus = GetLangString(368)
      RaiseEvent ShowStatus(sStatus)

      moDocument = New C1.C1Preview.C1PrintDocument()
      ' Inches are the unit for everything below, so the page is fixed at US Letter, 8.5 by 11,
      ' and margins are read in inches.
      moDocument.DefaultUnit = C1.C1Preview.UnitTypeEnum.Inch
      moDocument.ResolvedUnit = C1.C1Preview.UnitTypeEnum.Inch
      moDocument.AllowNonReflowableDocs = True

      With moDocument.PageLayout.PageSettings
        .Width = 8.5
        .Height = 11
        .LeftMargin = moPageSettings.LeftMargin
        .RightMargin = moPageSettings.RightMargin
        .TopMargin = moPageSettings.TopMargin
        .BottomMargin = moPageSettings.BottomMargin
        If moPageSettings.Orientation = EnumPageOrientation.Landscape Then
          .Landscape = True
        Else
          .Landscape = False
        End If

        ' Full-width images in ProcessReport and DisplayGraphics take their width from this value,
        ' so it has to be set before anything is rendered.
        mnClientAreaWidth = moPageSettings.AvailablePageWidth

      End With
      ' Page header, then page footer, then moDocument.StartDoc; a failure stops the chain, so the
      ' document is never started without both.
      StartDoc = SetPageHeader()
      If StartDoc Then
        StartDoc = SetPageFooter()
        If StartDoc Then
          moDocument.StartDoc()
        End If
      End If
    Catch oEx As Exception
      StartDoc = False
			msErrorMsg = GetLangString(369)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
			moException.HandleException(oEx)
    Finally
      ' Runs on both success and failure, so the status line is always cleared.
      sStatus = ""
      RaiseEvent ShowStatus(sStatus)
      Cursor.Current = Cursors.Default
    End Try
  End Function

  Private Sub EndDoc()
    moDocument.EndDoc()
  End Sub

  ''' <summary>
  ''' Changes the database only when mbDefaultTemplateChanged is set; otherwise it returns True at
  ''' once.
  ''' </summary>
  Private Function SaveAsDefault() As Boolean

    Try

      '**** Setup so that we can mark all reports not default and then we mark the one we want default on 

      Dim sSQL As String

      Cursor.Current = Cursors.WaitCursor

      SaveAsDefault = True
      ' With mbDefault set, the current default of the same type and application is cleared before
      ' this report is marked; otherwise this report is unmarked and the system report of its type
      ' is marked instead.
      If mbDefaultTemplateChanged Then

        If mbDefault Then
          ' ********** We want to make this one the Default of its type
          ' first we make the current one in the database not defult
          sSQL = "UPDATE tblReportName SET IsDefault='N' WHERE ReportType=" _
               & moGlobalGen.QuotedString(msReportType, False) _
               & " AND Application_Name=" _
               & moGlobalGen.QuotedString(msApplicationName, False) _
               & " AND IsDefault='Y'"

          ' Success is judged by an empty ErrorMsg on moDatabase, not by an exception. The two
          ' updates run separately, so if the second fails the first has already cleared the old
          ' default.
          moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
          If moDatabase.ErrorMsg = "" Then
            ' then make the current one default
            sSQL = "UPDATE tblReportName SET IsDefault='Y' WHERE ReportId=" & mlReportId
            moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
            If Not moDatabase.ErrorMsg = "" Then
              SaveAsDefault = False
              msErrorMsg = moDatabase.ErrorMsg
            End If
          Else
            SaveAsDefault = False
            msErrorMsg = moDatabase.ErrorMsg
          End If
        Else

          sSQL = "UPDATE tblReportName SET IsDefault='N' WHERE ReportId=" & mlReportId
          moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)

          If moDatabase.ErrorMsg = "" Then

            ' On failure SetSystemReportAsDefault returns False without copying the database
            ' message into msErrorMsg.
            SaveAsDefault = SetSystemReportAsDefault()
          Else
            SaveAsDefault = False
            msErrorMsg = moDatabase.ErrorMsg
          End If

        End If
      End If

    Catch oEx As Exception
      SaveAsDefault = False
      msErrorMsg = GetLangString(322)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      Cursor.Current = Cursors.Default
    End Try

  End Function

  Private Function SetSystemReportAsDefault() As Boolean
    Try

      Dim sSQL As String

      Cursor.Current = Cursors.WaitCursor

      ' Marks every row of this type and application flagged SystemReport='Y'; if none exists, the
      ' statement still succeeds and no report of the type stays default.
      sSQL = "UPDATE tblReportName SET IsDefault='Y' WHERE ReportType=" _
        & moGlobalGen.QuotedString(msReportType, False) _
        & " AND Application_Name=" _
        & moGlobalGen.QuotedString(msApplicationName, False) _
        & " AND SystemReport='Y'"

      moDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
      If moDatabase.ErrorMsg = "" Then

        ' if every thing works well
        SetSystemReportAsDefault = True
      Else
        ' if there was a probelm
        SetSystemReportAsDefault = False
      End If

    Catch oEx As Exception
      SetSystemReportAsDefault = False
      msErrorMsg = GetLangString(322)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      Cursor.Current = Cursors.Default
    End Try
  End Function

  ' --------------------------------------------------------------
  '*** Sections in the Report 
  ' --------------------------------------------------------------

  Public Function StartSection(ByVal sSectionName As String) As Boolean
    ' Requires StartReport to have succeeded. The first section in moSections whose name matches
    ' exactly is used.
    Try
      Dim iCounter As Integer

      Cursor.Current = Cursors.WaitCursor

      StartSection = False
      If mbReportStarted Then
        For iCounter = 0 To moSections.Count - 1

          If moSections.Item(iCounter).Name = sSectionName Then
            moCurrentSection = New cSection
            ' Works on a clone so that callers changing CurrentSection never alter the stored
            ' section definition. A second StartSection before EndSection replaces this clone,
            ' which is then never queued.
            moCurrentSection = DirectCast(moSections(iCounter).Clone(), cSection)
            mbSectionStarted = True
            StartSection = True
            Exit For
          End If
        Next
        If StartSection = False Then
					' A name with no match leaves the section state unchanged and reports the
					' missing name.
					msErrorMsg = GetLangString(370) & " '" & sSectionName & "'"
        End If
      Else
				msErrorMsg = GetLangString(371)
      End If
    Catch oEx As Exception
      StartSection = False
			msErrorMsg = GetLangString(372)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      Cursor.Current = Cursors.Default
    End Try
  End Function

  ''' <summary>
  ''' Nothing unless StartSection has succeeded and EndSection has not yet run.
  ''' </summary>
  Public ReadOnly Property CurrentSection() As cSection
    Get
      CurrentSection = moCurrentSection
    End Get
  End Property

  ''' <summary>
  ''' Routes the working section by its PositionOnReport. For report/page headers and footers, a
  ''' section whose name is already queued is skipped; for example, ending a page-header section
  ''' "Title" twice queues it once.
  ''' </summary>
  Public Function EndSection() As Boolean
    EndSection = False
    Dim oEndSection As cSection
    Dim iPageHeaderCounter As Integer, _
        iPageFooterCounter As Integer, _
        iReportHeaderCounter As Integer, _
        iReportFooterCounter As Integer
    Dim bFound As Boolean

    Try
      Cursor.Current = Cursors.WaitCursor
      If mbSectionStarted Then
        Select Case moCurrentSection.PositionOnReport

          Case EnumPosOnReport.ReportHeader   'posReportHeader
            For iReportHeaderCounter = 0 To moReportHeaderRenderObjects.Count - 1
              oEndSection = DirectCast(moReportHeaderRenderObjects(iReportHeaderCounter), cSection)
              If oEndSection.Name = moCurrentSection.Name Then
                bFound = True
                Exit For
              End If
            Next
            If bFound = False Then
              moReportHeaderRenderObjects.Add(moCurrentSection.Clone())
            End If

          Case EnumPosOnReport.PageHeader  'posPageHeader

            For iPageHeaderCounter = 0 To moPageHeaderRenderObjects.Count - 1
              oEndSection = DirectCast(moPageHeaderRenderObjects(iPageHeaderCounter), cSection)
              If oEndSection.Name = moCurrentSection.Name Then
                bFound = True
                Exit For
              End If
            Next
            If bFound = False Then
              moPageHeaderRenderObjects.Add(moCurrentSection.Clone())
            End If

          ' Detail sections are always appended, so ending the same detail section three times
          ' renders it three times, in order among graphics and text.
          Case EnumPosOnReport.ReportDetail  'posDetailData

            moRenderObjects.Add(moCurrentSection.Clone())

          Case EnumPosOnReport.PageFooter   'posPageFooter

            For iPageFooterCounter = 0 To moPageFooterRenderObjects.Count - 1
              oEndSection = DirectCast(moPageFooterRenderObjects(iPageFooterCounter), cSection)
              If oEndSection.Name = moCurrentSection.Name Then
                bFound = True
                Exit For
              End If
            Next
            If bFound = False Then
              moPageFooterRenderObjects.Add(moCurrentSection.Clone())
            End If

          Case EnumPosOnReport.ReportFooter  'posReportFooter

            For iReportFooterCounter = 0 To moReportFooterRenderObjects.Count - 1
              oEndSection = DirectCast(moReportFooterRenderObjects(iReportFooterCounter), cSection)
              If oEndSection.Name = moCurrentSection.Name Then
                bFound = True
                Exit For
              End If
            Next
            If bFound = False Then
              moReportFooterRenderObjects.Add(moCurrentSection.Clone())
            End If

          ' An unknown position queues nothing, yet the section is still closed and True is
          ' returned.
          Case Else

        End Select
        ' Clearing the working section lets the next StartSection begin cleanly; queued clones are
        ' unaffected.
        moCurrentSection = Nothing
        mbSectionStarted = False
        EndSection = True
      Else
        EndSection = False
				msErrorMsg = GetLangString(373)
      End If
    Catch oEx As Exception
			EndSection = False
			msErrorMsg = GetLangString(374)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
			End If
			moException.HandleException(oEx)
    Finally
			Cursor.Current = Cursors.Default
		End Try
  End Function

  ' --------------------------------------------------------------
  '*** Report
  ' --------------------------------------------------------------
  Public Function StartReport() As Boolean

		Cursor.Current = Cursors.WaitCursor

		'UPGRADE_NOTE: Object moChartImageArray may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="F6E2DC24-F7A3-45D3-9A5F-6FD34D1A99ED"'
		moChartImageArray = Nothing

		' Validation runs first, and ReadReport runs only when the requested type differs from the
		' definition already loaded, so repeated reports of one type reuse it.
		Dim bStarted As Boolean = ValidateStartReport()
		If bStarted Then
			If msReportType <> msCurrentReportDefinition Then
				bStarted = ReadReport()
			End If
		End If

		If bStarted Then
			' Only this flag opens the report. The render lists are not cleared here, only in
			' EndReport.
			mbReportStarted = True
		Else
			mbReportStarted = False
		End If

		Cursor.Current = Cursors.Default

		StartReport = mbReportStarted

  End Function

  ''' <summary>
  ''' If ProcessReport or PrepareOutput fails, the result stays at its default False and
  ''' mbReportStarted stays True, with msErrorMsg left by the failing step.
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
			msErrorMsg = GetLangString(375)
      EndReport = False
    End If
    'UPGRADE_NOTE: Object moChartImageArray may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="F6E2DC24-F7A3-45D3-9A5F-6FD34D1A99ED"'
    moChartImageArray = Nothing
    ' Clearing runs on every path, so queued pieces never carry over into the next report, even
    ' after a failed render.
    moRenderObjects.Clear()
    moReportHeaderRenderObjects.Clear()
    moPageHeaderRenderObjects.Clear()
    moPageFooterRenderObjects.Clear()
    moReportFooterRenderObjects.Clear()
    Cursor.Current = Cursors.Default
  End Function

  ' --------------------------------------------------------------
  ' Graphics
  ' --------------------------------------------------------------
  Public Function StartGraphics() As Boolean
    ' Nothing is loaded here; the caller fills CurrentGraphics (file path, size, alignment) before
    ' EndGraphics.
    Cursor.Current = Cursors.WaitCursor
    If mbReportStarted Then
      StartGraphics = True
      moCurrentGraphics = New cGraphics
      mbGraphicsStarted = True
    Else
      StartGraphics = False
			msErrorMsg = GetLangString(376)
    End If
    Cursor.Current = Cursors.Default
  End Function

  Public ReadOnly Property CurrentGraphics() As cGraphics
    Get
      CurrentGraphics = moCurrentGraphics
    End Get
  End Property

  Public Function EndGraphics() As Boolean
    Cursor.Current = Cursors.WaitCursor
    If mbGraphicsStarted Then
      ' Graphics join the detail list, where RenderObject later draws them in call order.
      moRenderObjects.Add(moCurrentGraphics.Clone())
      'UPGRADE_NOTE: Object moCurrentGraphics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="F6E2DC24-F7A3-45D3-9A5F-6FD34D1A99ED"'
      moCurrentGraphics = Nothing
      mbGraphicsStarted = False
      EndGraphics = True
    Else
      EndGraphics = False
			msErrorMsg = GetLangString(377)
    End If
    Cursor.Current = Cursors.Default
  End Function
  ' --------------------------------------------------------------

  ' --------------------------------------------------------------
  ' TextElement
  ' --------------------------------------------------------------

  Public Function StartText() As Boolean
    Cursor.Current = Cursors.WaitCursor
    If mbReportStarted Then
      StartText = True
      ' The caller fills CurrentText (text, font, alignment, color) before EndText queues it.
      moCurrentText = New cTextElement
      mbTextStarted = True
    Else
      StartText = False
			msErrorMsg = GetLangString(378)
    End If
    Cursor.Current = Cursors.Default
  End Function

  Public ReadOnly Property CurrentText() As cTextElement
    Get
      CurrentText = moCurrentText
    End Get
  End Property

  Public Function EndText() As Boolean
    Cursor.Current = Cursors.WaitCursor
    If mbTextStarted Then
      ' Text joins the same detail list as sections and graphics, keeping the order of the calls.
      moRenderObjects.Add(moCurrentText.Clone())
      'UPGRADE_NOTE: Object moCurrentText may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="F6E2DC24-F7A3-45D3-9A5F-6FD34D1A99ED"'
      moCurrentText = Nothing
      mbTextStarted = False
      EndText = True
    Else
      EndText = False
			msErrorMsg = GetLangString(379)
    End If
    Cursor.Current = Cursors.Default
  End Function
  ' --------------------------------------------------------------


  Private Function ProcessReport() As Boolean
    Dim iRenderCounter As Integer
    Dim iReportHeaderCounter As Integer
    Dim rimg As C1.C1Preview.RenderImage
    Dim iReportFooterCounter As Integer
    Dim alignImage As C1.C1Preview.ImageAlign
    Dim iChartImageArrayCounter As Integer
    Dim sStatus As String
    Try

      Cursor.Current = Cursors.WaitCursor

      sStatus = GetLangString(380)
      RaiseEvent ShowStatus(sStatus)

      ' Page numbering restarts at 1 for each run.
      miPageIndex = 1

      ' Render order: report header, queued report-header sections, detail list, report footer,
      ' queued report-footer sections, then chart images. Each stage runs only if every earlier
      ' one succeeded.
      ProcessReport = StartDoc()
      If ProcessReport Then

        ProcessReport = RenderObject(moReportHeader)
        If ProcessReport Then
          For iReportHeaderCounter = 0 To moReportHeaderRenderObjects.Count - 1
            ProcessReport = RenderObject((moReportHeaderRenderObjects.Item(iReportHeaderCounter)))
            If Not ProcessReport Then
              Exit For
            End If
          Next
        End If
        If ProcessReport Then
          For iRenderCounter = 0 To moRenderObjects.Count - 1
            ' moCurrentRender exposes the object being drawn to RenderObject and the code it
            ' calls; mbPageJustStarted is cleared after each detail object is drawn.
            moCurrentRender = moRenderObjects(iRenderCounter)

            ProcessReport = RenderObject((moRenderObjects.Item(iRenderCounter)))
            If Not ProcessReport Then
              Exit For
            End If
            mbPageJustStarted = False
          Next

        End If
        If ProcessReport Then
          ProcessReport = RenderObject(moReportFooter)
          If ProcessReport Then
            For iReportFooterCounter = 0 To moReportFooterRenderObjects.Count - 1
              ProcessReport = RenderObject((moReportFooterRenderObjects.Item(iReportFooterCounter)))
              If Not ProcessReport Then
                Exit For
              End If
            Next
          End If
        End If


        ' Chart images are always left-aligned and scaled to the full client width.
        alignImage.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Left

        '*** # of charts
        If Not moChartImageArray Is Nothing Then
          If ProcessReport = True Then
            For iChartImageArrayCounter = 0 To moChartImageArray.Length - 1
              rimg = New C1.C1Preview.RenderImage(moDocument)
              ' Empty slots in the array are skipped rather than failing the report.
              If Not moChartImageArray(iChartImageArrayCounter) Is Nothing Then
                rimg.Image = moChartImageArray(iChartImageArrayCounter)
                rimg.Height = moChartImageArray(iChartImageArrayCounter).Height
                rimg.Width = moChartImageArray(iChartImageArrayCounter).Width
                If Not rimg.Image Is Nothing Then
                  moDocument.RenderBlockImage(rimg.Image, mnClientAreaWidth, moChartImageArray(iChartImageArrayCounter).Height, alignImage)
                End If
              End If
            Next
            ' Releases the images once drawn, so a later ProcessReport does not draw them again.
            moChartImageArray = Nothing
          End If
        End If
      End If
      ' Reached after the rendering steps whatever their result, unless an exception was thrown.
      EndDoc()

    Catch oEx As Exception
      ProcessReport = False
      msErrorMsg = GetLangString(381)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      sStatus = ""
      RaiseEvent ShowStatus(sStatus)
      Cursor.Current = Cursors.Default
    End Try
  End Function

  ''' <summary>
  ''' Loads the image from oGraphics.FilePath on each call; a missing or unreadable file throws,
  ''' which returns False with a message.
  ''' </summary>
  Private Function DisplayGraphics(ByVal oGraphics As cGraphics) As Boolean
    Dim rimg As C1.C1Preview.RenderImage
    Dim sStatus As String
    Try

      Cursor.Current = Cursors.WaitCursor

      sStatus = GetLangString(382)
      RaiseEvent ShowStatus(sStatus)

      Dim alignImage As New C1.C1Preview.ImageAlign
      rimg = New C1.C1Preview.RenderImage(moDocument)
      rimg.Image = Image.FromFile(oGraphics.FilePath)

      ' An alignment outside the three listed values keeps the default horizontal alignment of
      ' ImageAlign.
      Select Case oGraphics.Alignment
        Case Alignments.LeftAlign
          alignImage.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Left
        Case Alignments.CenterAlign
          alignImage.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Center
        Case Alignments.RightAlign
          alignImage.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Right
      End Select

      rimg.Height = oGraphics.Height
      rimg.Width = oGraphics.Width

      ' The block is given the full client width with the graphic's own height, and alignImage
      ' places the image inside that block.
      moDocument.RenderBlockImage(rimg.Image, mnClientAreaWidth, rimg.Height, alignImage)

      ' A one-space text block adds the blank line, since an image block has no text to append a
      ' line break to.
      If oGraphics.SkipLineAfter Then
        moDocument.RenderBlockText(" ")
      End If
      DisplayGraphics = True

    Catch oEx As Exception
      DisplayGraphics = False
			msErrorMsg = GetLangString(383)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      sStatus = ""
      RaiseEvent ShowStatus(sStatus)
      Cursor.Current = Cursors.Default
    End Try
  End Function

  Private Function DisplayText(ByVal oText As cTextElement) As Boolean
    Dim renderableText As C1.C1Preview.RenderText
    Dim oFont As System.Drawing.Font
    Dim sStatus As String
    Try

      Cursor.Current = Cursors.WaitCursor

      sStatus = GetLangString(384)
      RaiseEvent ShowStatus(sStatus)

      renderableText = New C1.C1Preview.RenderText(moDocument)

      renderableText.Text = oText.Text

      ' GetFont reports success and supplies the font through its argument. When it fails, nothing
      ' is rendered and False is returned without a message from this method.
      DisplayText = oText.Font.GetFont(oFont)
      If DisplayText Then
        renderableText.Style.Font = oFont
        Select Case oText.Align
          Case Alignments.LeftAlign
            renderableText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
          Case Alignments.CenterAlign
            renderableText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
          Case Alignments.RightAlign
            renderableText.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
        End Select
        renderableText.Style.TextColor = oText.Color

        ' A trailing line break inside the same block gives the blank line after the text.
        If oText.SkipLineAfter Then
          renderableText.Text = renderableText.Text & vbCrLf
        End If

        moDocument.RenderBlock(renderableText)
      End If


    Catch oEx As Exception
      DisplayText = False
			msErrorMsg = GetLangString(385)
      If moException.WriteToLog = True Then
        msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
      End If
      moException.HandleException(oEx)
    Finally
      sStatus = ""
      RaiseEvent ShowStatus(sStatus)
      Cursor.Current = Cursors.Default
    End Try
  End Function

	''' <summary>
	''' When nothing is saved to file, the result stays True. An unlisted output format also leaves
	''' it True.
	''' </summary>
	Private Function PrepareOutput() As Boolean
		Dim frm As frmReport
		PrepareOutput = True
		Cursor.Current = Cursors.WaitCursor
		If mbSaveToFile Then
			' An empty export path falls back to the application's startup folder.
			If msExportPath = "" Then msExportPath = Application.StartupPath
			Select Case muOutPutFormat

				Case EnumOututFormat.PDF
					PrepareOutput = ExportToPDF()

				Case EnumOututFormat.WORD
					PrepareOutput = ExportToWord()

				Case EnumOututFormat.HTML
					PrepareOutput = ExportToHTML()

				Case EnumOututFormat.Excel
					PrepareOutput = ExportToExcel()
			End Select
		End If
		' The export step's own message is kept, and a general note is added after it.
		If PrepareOutput = False Then
			msErrorMsg = msErrorMsg & vbCrLf & GetLangString(406)
		End If

		Cursor.Current = Cursors.Default

		' The preview opens whether or not the export succeeded. It shows modally at zoom factor 1
		' and is disposed once closed.
		If mbViewReport Then
			frm = New frmReport
			frm.ShowPDFReport = mbShowPDF
			frm.ShowExcelReport = mbShowExcel
      frm.ShowRTFReport = mbShowRTF
			frm.C1PrintPreview.Document = moDocument
			With frm.C1PrintPreview
				.PreviewPane.ZoomFactor = 1
			End With
			frm.ShowDialog()
			frm.Dispose()
		End If
	End Function

End Class
