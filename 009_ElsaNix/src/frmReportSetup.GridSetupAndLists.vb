' Sets up the report setup form: it loads localized strings into ms* fields, applies them to
' captions, tooltips and combo lists, builds the columns of grdDetails, and draws grouped two-tier
' column headers on that grid. The list, caption and column builders read the ms* fields, so
' SetGetLangString has to run before them for their text to appear. The two layout options switch
' grdDetails between two column-width tables of 18 entries. CellPainting draws each caption from
' miColHeadFont onward in the lower half of its header cell, and Paint then draws a group band
' across the upper half; Scroll and ColumnWidthChanged force a full repaint so that band follows
' the columns.
Imports ZenroMex.clsDataBaseUtils
Imports ZenroMex.clsCValues
Imports GalleNo
Imports PriroZo.mCommonGlobals
Imports ZenroMex.mDeclares
Imports C1.C1Report

Partial Public Class frmReportSetup
  Inherits System.Windows.Forms.Form

#Region "Other Functions"

  ''' <summary>
  ''' Loads every caption string used elsewhere in this class into form-level fields, mostly by
  ''' numeric language ID. If one lookup throws, the assignments after it are skipped and those
  ''' fields keep whatever they held before.
  ''' </summary>
  Private Sub SetGetLangString()
    Try
      msLeft = mGlobal.GetLangString(32)
      msRight = mGlobal.GetLangString(33)
      msBottom = mGlobal.GetLangString(35)
      msCenter = mGlobal.GetLangString(86)
      msRegular = mGlobal.GetLangString(271)
      msBold = mGlobal.GetLangString(43)
      msItalic = mGlobal.GetLangString(44)
      msBoldItalic = mGlobal.GetLangString(272)
      msNone = mGlobal.GetLangString(282)
      msHeader = mGlobal.GetLangString(48)
      msFooter = mGlobal.GetLangString(49)
      msNotSet = mGlobal.GetLangString(295)
      msPageFooter = mGlobal.GetLangString(262)
      msPageHeader = mGlobal.GetLangString(261)
      msReportDetails = mGlobal.GetLangString(58)
      msReportFooter = mGlobal.GetLangString(263)
      msReportHeader = mGlobal.GetLangString(216)
      msAll = mGlobal.GetLangString(288)
      msBelowHeader = mGlobal.GetLangString(283)
      msBox = mGlobal.GetLangString(285)
      msBoxColumns = mGlobal.GetLangString(287)
      msBoxRows = mGlobal.GetLangString(286)
      msColumns = mGlobal.GetLangString(59)
      msTop = mGlobal.GetLangString(34)
      msTopBottom = mGlobal.GetLangString(284)
      ' This one entry is looked up by a string key instead of a numeric ID.
      msTableHeaderFooter = mGlobal.GetLangString("TableHeaderFooter")
      msSelect = mGlobal.GetLangString(64)
      msWidth = mGlobal.GetLangString(65)
      msHeight = mGlobal.GetLangString(293)
      msFont = mGlobal.GetLangString(41)
      msSize = mGlobal.GetLangString(68)
      msStyle = mGlobal.GetLangString(69)
      msAlign = mGlobal.GetLangString(29)
      msColor = mGlobal.GetLangString(45)
      msCustom = mGlobal.GetLangString(245)
      msDefault = mGlobal.GetLangString(241)
      msDoubleLineSpacing = mGlobal.GetLangString(243)
      msHalfLineSpacing = mGlobal.GetLangString(244)
      msOneHalfLineSpacing = mGlobal.GetLangString(242)
      msBrowseGraphicsFile = mGlobal.GetLangString(28)
      msFontSize = mGlobal.GetLangString(22)
      msFileName = mGlobal.GetLangString(27)
      msColumnHeader = mGlobal.GetLangString(60)
      msColumnDetail = mGlobal.GetLangString(61)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  Private Sub SetValidationHandlers_ForControls()
    AddValidation_EventHandler(grpMargins)
    AddValidation_EventHandler(grpGraphicsSize)
    AddValidation_EventHandler(grpSection)
  End Sub

  ''' <summary>
  ''' Each of the seven combos gets its own freshly built list from AddAlign, and each one starts on
  ''' the Center entry.
  ''' </summary>
  Private Sub SetAlignList_ForComboBoxes()
    AddAlign(cboGraAlign)
    AddAlign(cboGraAlign2)
    AddAlign(cboTitleAlign)
    AddAlign(cboHeaderAlign)
    AddAlign(cboFooterAlign)
    AddAlign(cboCommentsAlign)
    AddAlign(cboSectionTitleAlign)
  End Sub

  ''' <summary>
  ''' Prepares grdDetails for the two-tier headers: the doubled height leaves the upper half for a
  ''' group band and the lower half for the column caption.
  ''' </summary>
  Private Sub SetHandlers_ForGridColumnGrouping()

    Try

      ' Set before the height so that automatic header sizing does not replace the doubled value.
      grdDetails.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
      ' Doubles whatever height is current, so a second call would quadruple it.
      grdDetails.ColumnHeadersHeight = grdDetails.ColumnHeadersHeight * 2
      ' Columns left of miColHeadFont are not custom painted, so bottom alignment keeps their
      ' captions in the lower half under the band area.
      grdDetails.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

      ' These are attached with AddHandler, so calling this method twice would run each handler
      ' twice per event.
      AddHandler grdDetails.CellPainting, New DataGridViewCellPaintingEventHandler(AddressOf grdDetails_CellPainting)
      AddHandler grdDetails.Paint, New PaintEventHandler(AddressOf grdDetails_Paint)
      AddHandler grdDetails.Scroll, New ScrollEventHandler(AddressOf grdDetails_Scroll)
      AddHandler grdDetails.ColumnWidthChanged, New DataGridViewColumnEventHandler(AddressOf grdDetails_ColumnWidthChanged)

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Setting Text on these combos picks the entry whose display text matches, so AddAlign must
  ''' already have filled them. The color swatches start black here, whereas ClearAll makes them
  ''' transparent.
  ''' </summary>
  Private Sub DisplaysDefaultValue()

    Try

      cboGraAlign2.Text = msRight
      cboFooterAlign.Text = msLeft
      lblTitleColorDisp.BackColor = System.Drawing.Color.Black
      lblHeadColorDisp.BackColor = System.Drawing.Color.Black
      lblFootColorDisp.BackColor = System.Drawing.Color.Black
      lblCommentsColor.BackColor = System.Drawing.Color.Black
      lblSectionTitleColorValue.BackColor = System.Drawing.Color.Black

    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Builds every grdDetails column by inserting at an explicit index. Insert throws when the index
  ''' is greater than the current column count, so each miCol* index must be no larger than the
  ''' number of columns present at its call. The width tables in SetColumnWidthFor* assume the 18
  ''' columns this produces.
  ''' </summary>
  Private Sub SetGrid()

    Try

      AddColumnStyle(0, GetLangString(269), grdDetails, "TextBox")
      AddColumnStyle(1, GetLangString(63), grdDetails, "TextBox")
      AddColumnStyle(2, GetLangString(270), grdDetails, "TextBox")
      AddColumnStyle(3, msSelect, grdDetails, "CheckBox")
      AddColumnStyle(4, msWidth, grdDetails, "TextBox")
      AddColumnStyle(5, GetLangString(66), grdDetails, "FormatComboBox")
      AddColumnStyle(6, GetLangString(98), grdDetails, "Button")

      'Make Column Heading column to readonly column
      grdDetails.Columns.Item(0).ReadOnly = True

      AddColumnStyle(7, msFont, grdDetails, "Button")
      AddColumnStyle(8, msSize, grdDetails, "TextBox")
      AddColumnStyle(9, msStyle, grdDetails, "StyleComboBox")
      AddColumnStyle(miColHeadAlign, msAlign, grdDetails, "AlignComboBox")
      AddColumnStyle(miColHeadColor, msColor, grdDetails, "Button")

      ' Both size columns (8 here and miColDetailSize below) are read-only, so their values can
      ' only be set by code.
      grdDetails.Columns.Item(8).ReadOnly = True

      AddColumnStyle(miColDetailFont, msFont, grdDetails, "Button")
      AddColumnStyle(miColDetailSize, msSize, grdDetails, "TextBox")
      AddColumnStyle(miColDetailStyle, msStyle, grdDetails, "StyleComboBox")
      AddColumnStyle(miColDetailAlign, msAlign, grdDetails, "AlignComboBox")
      AddColumnStyle(miColDetailColor, msColor, grdDetails, "Button")
      AddColumnStyle(miColDetailWidth, msWidth, grdDetails, "TextBox")

      grdDetails.Columns.Item(miColDetailSize).ReadOnly = True

      ' Centers the check box of the Select column.
      grdDetails.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

      ' Or evaluates both sides, so mocReport.MasterTemplate is read even when mbNewReport is
      ' True. A new report, or a master template opened in programmer mode, gets an editable grid
      ' that can grow. Any other report gets three fixed rows.
      If mbNewReport Or (mbForProgramerUse = True And mocReport.MasterTemplate) Then

        grdDetails.RowCount = 1
        'To avoid pressing of insert button in each new record row
        grdDetails.AllowUserToDeleteRows = True
        grdDetails.AllowUserToAddRows = True

      Else

        ' RowCount counts the new-row placeholder while adding rows is still allowed, and
        ' SetSerialNo stops at RowCount - 2. With 3 rows, rows 0 and 1 get 1 and 2, and the last
        ' row is left unnumbered.
        grdDetails.RowCount = 3

        SetSerialNo()

        grdDetails.AllowUserToDeleteRows = False
        grdDetails.AllowUserToAddRows = False

      End If

      ' Keeps the grid's current font family but forces it to 8.25 pt regular, and records that
      ' family name in mocFont.
      mocFont.Name = grdDetails.DefaultCellStyle.Font.Name
      grdDetails.DefaultCellStyle.Font = New Font(mocFont.Name, 8.25F, Drawing.FontStyle.Regular)

      grdDetails.DefaultCellStyle.BackColor = PriroZo.cColorSetting.OddColor
      grdDetails.AlternatingRowsDefaultCellStyle.BackColor = PriroZo.cColorSetting.EvenColor

    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Writes 1-based numbers into column 0 for every row except the last. With RowCount 0 or 1 the
  ''' loop bound is negative and nothing is written; with RowCount 4 the rows get 1, 2 and 3.
  ''' </summary>
  Private Sub SetSerialNo()

    Try

      For iRowIndex As Integer = 0 To grdDetails.RowCount - 2

        grdDetails.Item(0, iRowIndex).Value = iRowIndex + 1

      Next

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Applies the same-row widths by column index. The table has 18 entries, so a grid with more
  ''' columns makes the index fail and the handler stops partway. The final entry, 45, belongs to
  ''' the detail width column, which this layout shows.
  ''' </summary>
  Private Sub SetColumnWidthForSectionOnSameRow()

    Dim iCounter As Integer
    Dim iColumnWidth() As Integer = {35, 85, 40, 40, 45, 50, 90, 55, 40, 60, 60, 35, 55, 40, 60, 60, 35, 45}

    Try

      For iCounter = 0 To grdDetails.ColumnCount - 1
        grdDetails.Columns.Item(iCounter).Width = iColumnWidth(iCounter)
      Next

      grdDetails.Columns.Item(miColDetailWidth).Visible = True

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' The new-row layout is slightly wider for most columns and gives the detail width column (the
  ''' last entry) a width of 0. It also hides that column, so the detail group band ends at the
  ''' detail color column.
  ''' </summary>
  Private Sub SetColumnWidthForSectionOnNewRow()

    Dim iCounter As Integer
    Dim iColumnWidth() As Integer = {40, 90, 40, 50, 50, 50, 100, 60, 40, 60, 60, 35, 60, 40, 60, 60, 35, 0}

    Try
      For iCounter = 0 To grdDetails.ColumnCount - 1
        grdDetails.Columns.Item(iCounter).Width = iColumnWidth(iCounter)
      Next

      grdDetails.Columns.Item(miColDetailWidth).Visible = False

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Inserts one column of the kind named by ColumnStyle at iColIndex. All four column objects are
  ''' created up front, but only the matching one is inserted. An unrecognised style inserts
  ''' nothing, yet the sort-mode step at the end still runs.
  ''' </summary>
  Private Sub AddColumnStyle(ByVal iColIndex As Integer, ByVal sHeaderText As String, ByVal grdName As System.Windows.Forms.DataGridView, ByVal ColumnStyle As String)
    Dim oButtonColumn As New DataGridViewButtonColumn
    Dim oCheckBoxColumn As New DataGridViewCheckBoxColumn
    Dim oColComboBox As New DataGridViewComboBoxColumn
    Dim oColTextBox As New DataGridViewTextBoxColumn
    Dim oList As New ArrayList

    Try

      Select Case ColumnStyle
        Case "TextBox"
          With oColTextBox
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewTextBoxCell
          End With

          grdName.Columns.Insert(iColIndex, oColTextBox)
          oColTextBox = Nothing

        Case "StyleComboBox"
          With oColComboBox
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewComboBoxCell
            .Width = 90
            ' The cells store the FontStyle value of the chosen cFontStyle and show its
            ' FontStyleText. With DisplayStyle Nothing, no drop-down button is drawn until the
            ' cell is edited.
            oList.Add(New cFontStyle(msRegular, EnumFontStyle.Regular))
            oList.Add(New cFontStyle(msItalic, EnumFontStyle.Italic))
            oList.Add(New cFontStyle(msBold, EnumFontStyle.Bold))
            oList.Add(New cFontStyle(msBoldItalic, EnumFontStyle.BoldItalic))
            .DataSource = oList
            .DisplayMember = "FontStyleText"
            .ValueMember = "FontStyle"
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
          End With

          grdName.Columns.Insert(iColIndex, oColComboBox)
          oColComboBox = Nothing

        Case "AlignComboBox"
          With oColComboBox
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewComboBoxCell
            .Width = 90
            ' This is the same three-item list that AddAlign builds for ordinary combos, so grid
            ' cells hold the same Alignments values.
            oList.Add(New cAlignItem(msLeft, Alignments.LeftAlign))
            oList.Add(New cAlignItem(msCenter, Alignments.CenterAlign))
            oList.Add(New cAlignItem(msRight, Alignments.RightAlign))
            .DataSource = oList
            .DisplayMember = "AlignText"
            .ValueMember = "Align"
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
          End With

          grdName.Columns.Insert(iColIndex, oColComboBox)
          oColComboBox = Nothing

        Case "FormatComboBox"
          With oColComboBox
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewComboBoxCell
            .Width = 90
            ' The list holds plain strings with no value member, so the cell value is the text
            ' itself. The first and last entries are localized text; the rest are .NET custom
            ' numeric formats, e.g. "#0.00" renders 3.14159 as 3.14 and "$#0.0" renders it as
            ' $3.1. A cell value that is not in this list makes the grid raise DataError.
            oList.Add(GetLangString(273))
            oList.Add("#0")
            oList.Add("#0.0")
            oList.Add("#0.00")
            oList.Add("#0.000")
            oList.Add("#0.0000")
            oList.Add("$#0")
            oList.Add("$#0.0")
            oList.Add("$#0.00")
            oList.Add("$#0.000")
            oList.Add("$#0.0000")
            oList.Add(GetLangString(7))
            .DataSource = oList
          End With

          grdName.Columns.Insert(iColIndex, oColComboBox)
          oColComboBox = Nothing
          oList = Nothing

        Case "CheckBox"
          With oCheckBoxColumn
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewCheckBoxCell
          End With

          grdName.Columns.Insert(iColIndex, oCheckBoxColumn)
          oCheckBoxColumn = Nothing

        Case "Button"
          With oButtonColumn
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewButtonCell
            ' The popup flat style and left alignment apply to every button cell in the column.
            .FlatStyle = Windows.Forms.FlatStyle.Popup
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
          End With

          grdName.Columns.Insert(iColIndex, oButtonColumn)
          oButtonColumn = Nothing
      End Select

      'to prevent column sorting on column heading click
      grdDetails.Columns(grdDetails.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Shows a color picker and reports whether a color was taken. oColor is changed only when the
  ''' result is not Cancel. Cancel or an exception returns False, and the dialog is disposed on
  ''' every path.
  ''' </summary>
  Private Function ColorDialogResult(ByRef oColor As Color) As Boolean

    Dim oColorDialog As ColorDialog = Nothing

    Try

      oColorDialog = New ColorDialog()

      ' Only Cancel counts as a refusal; any other result is taken as acceptance.
      If oColorDialog.ShowDialog() = DialogResult.Cancel Then
        Return False
      Else
        oColor = oColorDialog.Color
        Return True
      End If

    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      If oColorDialog IsNot Nothing Then oColorDialog.Dispose()
    End Try

    Return False

  End Function

  ''' <summary>
  ''' Creates a new ToolTip on each call and assigns localized tips to the toolbar and section
  ''' buttons; the browse buttons share msBrowseGraphicsFile.
  ''' </summary>
  Private Sub SetToolTip()

    Dim mocToolTip As New ToolTip

    Try

      mocToolTip.SetToolTip(Me.btnRptLookup, GetLangString(126))
      mocToolTip.SetToolTip(Me.btnCopyReport, GetLangString(228))
      mocToolTip.SetToolTip(Me.btnSave, GetLangString(125))
      mocToolTip.SetToolTip(Me.btnDelete, GetLangString(127))
      mocToolTip.SetToolTip(Me.btnCancel, GetLangString(11))

      mocToolTip.SetToolTip(Me.btnGraFile, msBrowseGraphicsFile)
      mocToolTip.SetToolTip(Me.btnGraFile2, msBrowseGraphicsFile)
      mocToolTip.SetToolTip(Me.btnTitleColor, GetLangString(168))
      mocToolTip.SetToolTip(Me.btnTitleFont, GetLangString(167))
      mocToolTip.SetToolTip(Me.btnHeadColor, GetLangString(170))
      mocToolTip.SetToolTip(Me.btnHeadFont, GetLangString(169))
      mocToolTip.SetToolTip(Me.btnFootColor, GetLangString(172))
      mocToolTip.SetToolTip(Me.btnFootFont, GetLangString(171))
      mocToolTip.SetToolTip(Me.btnCommentsColor, GetLangString(174))
      mocToolTip.SetToolTip(Me.btnCommentsFont, GetLangString(173))
      mocToolTip.SetToolTip(btnDetailDefaultFontSelect, GetLangString(54))

      mocToolTip.SetToolTip(Me.btnSectionTitleColor, GetLangString(182))
      mocToolTip.SetToolTip(Me.btnSectionDelete, GetLangString(177))

      mocToolTip = Nothing

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Labels that repeat across the header, footer, title and comments panels share the same ms*
  ''' strings, so those strings must already be loaded.
  ''' </summary>
  Private Sub SetCaption()

    Try

      lblReportDescription.Text = GetLangString(232)
      lblReportType.Text = GetLangString(74)
      lblRpt.Text = GetLangString(19)
      chkSetDefault.Text = GetLangString(230)
      grpGraphics.Text = GetLangString(26) '"Graphics"
      grpGraphicsSize.Text = GetLangString(36) '"Graphics Size"
      grpMargins.Text = GetLangString(30) '"Margins"
      grpOrientation.Text = GetLangString(23) '"Orientation"
      grpPageFooter.Text = msPageFooter
      grpPageHeader.Text = msPageHeader
      grpReportFooter.Text = msReportFooter
      grpReportHeader.Text = msReportHeader

      lblLeft.Text = msLeft
      lblRight.Text = msRight
      lblBottom.Text = msBottom
      lblTop.Text = msTop
      lblCommentsAlignp.Text = msAlign
      lblCommentsColorp.Text = msColor
      lblCommentsFontp.Text = msFont
      lblCommentsFontSizep.Text = msFontSize
      lblDatelocation.Text = GetLangString(191)
      lblFootAlign.Text = msAlign
      lblFootColor.Text = msColor
      lblFootFont.Text = msFont
      lblFootFontSize.Text = msFontSize
      lblGraAlign.Text = msAlign
      lblGraAlign2.Text = msAlign
      lblGraFile.Text = msFileName
      lblGraFile2.Text = msFileName
      lblGraMaxHeightp.Text = msHeight
      lblGraMaxWidthp.Text = msWidth
      lblHeadAlign.Text = msAlign
      lblHeadColor.Text = msColor
      lblHeadFont.Text = msFont
      lblHeadFontSize.Text = msFontSize
      lblTitleAlign.Text = msAlign
      lblTitleColor.Text = msColor
      lblTitleFont.Text = msFont
      lblTitleFontSize.Text = msFontSize
      optLandScape.Text = GetLangString(25)
      optPortrait.Text = GetLangString(24)

      chkCommentsBold.Text = msBold
      chkCommentsItalic.Text = msItalic
      chkFootBold.Text = msBold
      chkFootItalic.Text = msItalic
      chkHeadBold.Text = msBold
      chkHeadItalic.Text = msItalic
      chkTitleBold.Text = msBold
      chkTitleItalic.Text = msItalic
      grpSectionTitle.Text = GetLangString(144) '"Section Title"
      grpSectionType.Text = GetLangString(251) '"Section Type"
      lblDefaultFont.Text = msFont
      lblLineSpacing.Text = GetLangString(240) '"Line Spacing"
      lblNoCols.Text = GetLangString(55) '"No.of Cols"
      lblNoOfSections.Text = GetLangString(124) '"No.of Sections"
      lblPageNoLocation.Text = GetLangString(190) 'Page No. Location
      lblSection.Text = GetLangString(123) '"Section"
      lblSectionPosition.Text = GetLangString(254) '"Position"
      lblSectionTitleAlign.Text = msAlign
      lblSectionTitleColor.Text = msColor
      lblSectionTitleFontSize.Text = msFontSize
      lblTableBorder.Text = GetLangString(156) '"Table Border"
      optValueOnNextRow.Text = GetLangString(252) 'value on next row
      optValueOnSameRow.Text = GetLangString(253) 'value on same row
      chkColHeaderWrap.Text = GetLangString(294)
      chkNewPage.Text = GetLangString(157) 'New Page
      chkSectionTitleFontBold.Text = msBold
      chkSectionTitleFontItalic.Text = msItalic
      chkSelectSection.Text = msSelect
      lblSectionSeqNo.Text = GetLangString(255) 'SeqNo

    Catch ex As Exception
      moException.HandleException(ex)
    End Try

  End Sub

  Private Sub optValueOnNextRow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optValueOnNextRow.CheckedChanged
    ' CheckedChanged also fires on the option that is being unchecked, so the Checked test makes
    ' each switch apply only one layout.
    If optValueOnNextRow.Checked Then SetColumnWidthForSectionOnNewRow()
  End Sub

  Private Sub optValueOnSameRow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optValueOnSameRow.CheckedChanged
    If optValueOnSameRow.Checked Then SetColumnWidthForSectionOnSameRow()
  End Sub

  ''' <summary>
  ''' Header cells of the font columns paint their caption in the lower half only; grdDetails_Paint
  ''' draws the group captions in the upper half.
  ''' </summary>
  Private Sub grdDetails_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
    ' Row index -1 is the header row, and the row-header cell has column index -1, so only header
    ' cells from miColHeadFont rightward are handled. For a 46-pixel header the caption box starts
    ' 23 down and is 23 tall; for 45 pixels it starts 22 down and is 23 tall. The whole cell
    ' background is painted first, and Handled stops the default drawing from covering the upper
    ' half.
    If e.RowIndex = -1 AndAlso e.ColumnIndex >= miColHeadFont Then
      Dim oRect As Rectangle = e.CellBounds
      oRect.Y += oRect.Height \ 2
      oRect.Height -= oRect.Height \ 2
      e.PaintBackground(e.CellBounds, False)
      e.PaintContent(oRect)
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Runs after the grid has painted and overlays the two group bands onto the empty upper halves
  ''' of the header cells.
  ''' </summary>
  Private Sub grdDetails_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
    Try
      PaintColumnGroup(e.Graphics, miColHeadFont, miColHeadColor, msColumnHeader)
      PaintColumnGroup(e.Graphics, miColDetailFont, miColDetailWidth, msColumnDetail)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Merges the header rectangles of the visible columns in the range; with cutOverflow True,
  ''' hidden or scrolled-out columns give empty rectangles and are skipped. Math.Min keeps the loop
  ''' inside the existing columns. If none of them is on screen, nothing is drawn.
  ''' </summary>
  Private Sub PaintColumnGroup(ByVal oGraphics As Graphics, ByVal iFirstCol As Integer, ByVal iLastCol As Integer, ByVal sCaption As String)
    Dim oRect As Rectangle = Rectangle.Empty
    For iCol As Integer = iFirstCol To Math.Min(iLastCol, grdDetails.ColumnCount - 1)
      Dim oCellRect As Rectangle = grdDetails.GetCellDisplayRectangle(iCol, -1, True)
      If Not oCellRect.IsEmpty Then oRect = If(oRect.IsEmpty, oCellRect, Rectangle.Union(oRect, oCellRect))
    Next
    If oRect.IsEmpty Then Exit Sub
    ' Integer halving gives the same top boundary as CellPainting: for 45 pixels the band is 22
    ' tall and the captions start at 22.
    oRect.Height = oRect.Height \ 2
    Using oBrush As New SolidBrush(grdDetails.ColumnHeadersDefaultCellStyle.BackColor)
      oGraphics.FillRectangle(oBrush, oRect)
    End Using
    ' One pixel is taken off the width and height so the border stays inside the filled band.
    oGraphics.DrawRectangle(SystemPens.ControlDark, oRect.X, oRect.Y, oRect.Width - 1, oRect.Height - 1)
    TextRenderer.DrawText(oGraphics, sCaption, grdDetails.ColumnHeadersDefaultCellStyle.Font, oRect, grdDetails.ColumnHeadersDefaultCellStyle.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
  End Sub

  Private Sub grdDetails_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
    ' The band spans several cells, so an area-limited repaint after scrolling would leave stale
    ' pieces of it; the whole grid is repainted instead.
    grdDetails.Invalidate()
  End Sub

  Private Sub grdDetails_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
    grdDetails.Invalidate()
  End Sub

    ''' <summary>
    ''' Blanks the text boxes, font labels and check boxes, makes the color swatches transparent,
    ''' and removes the grid rows. Combo selections and lblSectionTitleColorValue are left as they
    ''' are, and both orientation options end up unchecked.
    ''' </summary>
    Private Sub ClearAll()
        Try
            txtReportType.Text = ""
            txtRpt.Text = ""
            txtRptDescription.Text = ""
            chkSetDefault.Checked = False
            txtBottom.Text = ""
            txtComments.Text = ""
            txtFooter.Text = ""
            txtGraMaxHeight.Text = ""
            txtGraMaxWidth.Text = ""
            txtHeader.Text = ""
            txtLeft.Text = ""
            txtRight.Text = ""
            txtTitle.Text = ""
            txtTop.Text = ""
            lblGraFileDisp.Text = ""
            lblGraFileDisp2.Text = ""
            lblTitleFontDisp.Text = ""
            lblTitleFontSizeDisp.Text = ""
            lblHeadFontDisp.Text = ""
            lblHeadFontSizeDisp.Text = ""
            lblFootFontDisp.Text = ""
            lblFootFontSizeDisp.Text = ""
            lblCommentsFont.Text = ""
            lblCommentsFontSize.Text = ""
            lblFootColorDisp.BackColor = Color.Transparent
            lblHeadColorDisp.BackColor = Color.Transparent
            lblTitleColorDisp.BackColor = Color.Transparent
            lblCommentsColor.BackColor = Color.Transparent
            chkCommentsBold.Checked = False
            chkCommentsItalic.Checked = False
            chkFootBold.Checked = False
            chkFootItalic.Checked = False
            chkHeadBold.Checked = False
            chkHeadItalic.Checked = False
            chkTitleBold.Checked = False
            chkTitleItalic.Checked = False
            optLandScape.Checked = False
            optPortrait.Checked = False
            'Change Version 7.6
            txtNoCols.Text = ""
            txtNoOfSections.Text = ""
            lblSectionDefaultFont.Text = ""
            txtSectionTitle.Text = ""
            lblSectionTitleFontSizeDisp.Text = ""
            txtCustomSpacing.Text = ""
            chkColHeaderWrap.Checked = False
            chkNewPage.Checked = False
            chkSectionTitleFontBold.Checked = False
            chkSectionTitleFontItalic.Checked = False
            chkSelectSection.Checked = False
            grdDetails.Rows.Clear()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binds a list of plain localized strings with no value member, so a paper size is identified
    ''' only by its position in the list.
    ''' </summary>
    Private Sub AddPaperSize()
        Dim oPaperSizeList As New ArrayList
        Try
            With cboPaperSize
                'Paper size options 'Letter or Legal' should translatable. 
                oPaperSizeList.Add(GetLangString(280))
                oPaperSizeList.Add(GetLangString(281))
                ' The other sizes follow in EnumPaperSize order, because the list is selected by
                ' that index.
                For iLangId As Integer = 423 To 430
                    oPaperSizeList.Add(GetLangString(iLangId))
                Next
                ' Two named sizes plus IDs 423 to 430 make ten entries, at indexes 0 through 9.
                .DataSource = oPaperSizeList
                .DropDownStyle = ComboBoxStyle.DropDownList
            End With
            oPaperSizeList = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new list per combo matters: combos bound to the same list instance would share one binding
    ''' position and change selection together. Setting Text to msCenter selects the Center entry by
    ''' its display text.
    ''' </summary>
    Private Sub AddAlign(ByVal cbo As ComboBox)
        Dim oAlignList As New ArrayList
        Try
            With cbo
                oAlignList.Add(New cAlignItem(msLeft, Alignments.LeftAlign))
                oAlignList.Add(New cAlignItem(msCenter, Alignments.CenterAlign))
                oAlignList.Add(New cAlignItem(msRight, Alignments.RightAlign))
                .DataSource = oAlignList
                .DisplayMember = "AlignText"
                .ValueMember = "Align"
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Text = msCenter
            End With
            oAlignList = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Offers None and Header and starts on Header.
    ''' </summary>
    Private Sub AddDateLocation(ByVal cbo As ComboBox)
        Dim oDateLocationList As New ArrayList
        Try
            With cbo
                oDateLocationList.Add(New cDateLocation(msNone, EnumDateLocation.None))
                oDateLocationList.Add(New cDateLocation(msHeader, EnumDateLocation.Header))
                .DataSource = oDateLocationList
                .DisplayMember = "DateText"
                .ValueMember = "DateLocation"
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Text = msHeader
            End With
            oDateLocationList = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binding a non-empty list selects its first item, so None is shown until code picks another
    ''' value.
    ''' </summary>
    Private Sub AddPageNoLocation(ByVal cbo As ComboBox)
        Try
            FillComboBox(cbo, New ArrayList From {New cPageNoLocation(msNone, EnumPageNoLocation.None), New cPageNoLocation(msHeader, EnumPageNoLocation.Header), _
                                                  New cPageNoLocation(msFooter, EnumPageNoLocation.Footer)}, "PageNoLocationText", "PageNoLocation")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Five spacing choices, with Default first and so selected on binding.
    ''' </summary>
    Private Sub AddLineSpacing(ByVal cbo As ComboBox)
        Try
            FillComboBox(cbo, New ArrayList From {New cLineSpacing(msDefault, EnumLineSpacing.Spacing_Default), New cLineSpacing(msHalfLineSpacing, EnumLineSpacing.Spacing_Half), _
                                                  New cLineSpacing(msDoubleLineSpacing, EnumLineSpacing.Spacing_Double), New cLineSpacing(msOneHalfLineSpacing, EnumLineSpacing.Spacing_OneAndHalf), _
                                                  New cLineSpacing(msCustom, EnumLineSpacing.Spacing_Custom)}, "LineSpacingText", "LineSpacing")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ten border styles in a fixed order, with None first and so selected on binding.
    ''' </summary>
    Private Sub AddTableBorderStyle(ByVal cbo As ComboBox)
        Try
            FillComboBox(cbo, New ArrayList From {New cTableBorderStyle(msNone, EnumTableBorderStyle.None), New cTableBorderStyle(msBelowHeader, EnumTableBorderStyle.BelowHeader), _
                                                  New cTableBorderStyle(msTop, EnumTableBorderStyle.Top), New cTableBorderStyle(msTopBottom, EnumTableBorderStyle.TopBottom), _
                                                  New cTableBorderStyle(msBox, EnumTableBorderStyle.Box), New cTableBorderStyle(msBoxRows, EnumTableBorderStyle.BoxRows), _
                                                  New cTableBorderStyle(msBoxColumns, EnumTableBorderStyle.BoxColumns), New cTableBorderStyle(msColumns, EnumTableBorderStyle.Columns), _
                                                  New cTableBorderStyle(msAll, EnumTableBorderStyle.All), New cTableBorderStyle(msTableHeaderFooter, EnumTableBorderStyle.TableHeaderFooter)}, _
                         "TableBorderStyleText", "TableBorderStyle")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The combo offers every position, Not Set first; the checked list offers the five real ones.
    ''' </summary>
    Private Sub AddPosOnReport(ByVal cbo As ComboBox)
        Try
            ' Copies the five shared items into a new list and puts NotSet at index 0, giving six
            ' entries.
            Dim oPosList As New ArrayList(GetPosOnReportItems())
            oPosList.Insert(0, New cPosOnReport(msNotSet, EnumPosOnReport.Notset))
            FillComboBox(cbo, oPosList, "PosOnReportText", "PosOnReport")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub AddPosOnReport(ByVal chk As CheckedListBox)
        Try
            ' Clearing first lets this run again without duplicating entries. The items themselves
            ' are cPosOnReport objects, so CheckedItems returns those objects.
            chk.Items.Clear()
            chk.DisplayMember = "PosOnReportText"
            chk.Items.AddRange(GetPosOnReportItems())
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns new instances on every call, so the combo and the checked list never share item
    ''' objects.
    ''' </summary>
    Private Function GetPosOnReportItems() As Object()
        Return New Object() {New cPosOnReport(msReportHeader, EnumPosOnReport.ReportHeader), New cPosOnReport(msPageHeader, EnumPosOnReport.PageHeader), _
                             New cPosOnReport(msReportDetails, EnumPosOnReport.ReportDetail), New cPosOnReport(msPageFooter, EnumPosOnReport.PageFooter), _
                             New cPosOnReport(msReportFooter, EnumPosOnReport.ReportFooter)}
    End Function

    ''' <summary>
    ''' The position combo offers only the positions checked in the list (all of them when none is
    ''' checked); uPosOnReport is selected when it is among them.
    ''' </summary>
    Private Sub FillPosOnReport(ByVal uPosOnReport As EnumPosOnReport)
        ' Copies the currently checked items from chkPosOnReport. If nothing is checked, all of
        ' its items are used, so the list must already be filled by the CheckedListBox overload or
        ' the combo offers only NotSet. With PageHeader and PageFooter checked, the combo offers
        ' NotSet, PageHeader and PageFooter.
        Dim oPosList As New ArrayList(chkPosOnReport.CheckedItems)
        Try
            If oPosList.Count = 0 Then oPosList.AddRange(chkPosOnReport.Items)
            oPosList.Insert(0, New cPosOnReport(msNotSet, EnumPosOnReport.Notset))
            FillComboBox(cmbPositionOnRpt, oPosList, "PosOnReportText", "PosOnReport")
            ' Matching is done on the PosOnReport value of each item, not on object identity.
            cmbPositionOnRpt.SelectedValue = uPosOnReport
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has no handler of its own, so any failure falls to the caller's Catch. DataSource is bound
    ''' before the member names are set, and the drop-down-list style stops users typing values that
    ''' are not in the list.
    ''' </summary>
    Private Sub FillComboBox(ByVal cbo As ComboBox, ByVal oList As ArrayList, ByVal sDisplayMember As String, ByVal sValueMember As String)
        With cbo
            .DataSource = oList
            .DisplayMember = sDisplayMember
            .ValueMember = sValueMember
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With
    End Sub

#End Region

End Class
