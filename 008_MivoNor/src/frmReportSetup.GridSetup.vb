' Builds and resets the report setup form's controls. It creates the detail grid's columns by
' position, then picks the grid's row count and editing rights from the new-report and
' master-template flags. It sizes the columns for the two section layouts. Captions, tooltips and
' combo lists come from GetLangString and shared ms strings, while ClearAll and
' DisplaysDefaultValue put the controls back into a blank or a default state. Columns must be
' created in ascending index order, because AddColumnStyle inserts at the given position and the
' width setters expect one width per existing column.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Preview
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports ZenroMex.mUtility


Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes room in the header row of grdDetails and hooks the events that paint it. It doubles
    ''' the current header height and adds handlers without removing earlier ones, so it must run
    ''' only once. A second call would make the header four times its first height, and each handler
    ''' would fire twice per event.
    ''' </summary>
    Private Sub SetHandlers_ForGridColumnGrouping()
        Try

            ' EnableResizing is set first because in AutoSize mode the grid computes the header
            ' height itself, and the assignment below would not take effect.
            grdDetails.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            grdDetails.ColumnHeadersHeight = grdDetails.ColumnHeadersHeight * 2
            ' Bottom alignment keeps each header's text in the lower half of the doubled height,
            ' which leaves the upper half free for whatever the CellPainting and Paint handlers
            ' draw.
            grdDetails.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

            AddHandler grdDetails.CellPainting, AddressOf grdDetails_CellPainting
            AddHandler grdDetails.Paint, AddressOf grdDetails_Paint
            ' Scrolling and column width changes both move header cells on screen, so the form
            ' reacts to them alongside the two painting events.
            AddHandler grdDetails.Scroll, AddressOf grdDetails_Scroll
            AddHandler grdDetails.ColumnWidthChanged, AddressOf grdDetails_ColumnWidthChanged

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the header, footer and graphics controls into their starting state. The color swatches
    ''' start black here, whereas ClearAll makes them Transparent, so the two routines leave the
    ''' swatches looking different.
    ''' </summary>
    Private Sub DisplaysDefaultValue()
        Try
            '---------DEFAULT VALUES TO COMBOS-------------------------------------------------------------------
            cboGraAlign2.Text = msRight
            cboFooterAlign.Text = msLeft
            '------------ DEFAULT VALUES TO LABELS----------------------------------------------------------------
            lblTitleColorDisp.BackColor = Color.Black
            lblHeadColorDisp.BackColor = Color.Black
            lblFootColorDisp.BackColor = Color.Black
            lblCommentsColor.BackColor = Color.Black
            lblSectionTitleColorValue.BackColor = Color.Black
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the detail grid's columns and rows. Column positions follow the call order: 0 to 9
    ''' come from literal indexes and the rest from the miCol constants. Adding or reordering a call
    ''' shifts every later column, and the width arrays in the SetColumnWidth routines would then no
    ''' longer line up.
    ''' </summary>
    Private Sub SetGrid()
        Try
            ' ---------------------- Defining Grids Columns-----------------------------------
            AddColumnStyle(0, GetLangString(269), grdDetails, "TextBox")
            AddColumnStyle(1, GetLangString(63), grdDetails, "TextBox")
            AddColumnStyle(2, GetLangString(270), grdDetails, "TextBox")
            AddColumnStyle(3, msSelect, grdDetails, "CheckBox")
            AddColumnStyle(4, msWidth, grdDetails, "TextBox")
            AddColumnStyle(5, GetLangString(66), grdDetails, "FormatComboBox")
            AddColumnStyle(6, GetLangString(98), grdDetails, "Button")
            ' Column 0 holds the serial number written by SetSerialNo, so users may not edit it.
            grdDetails.Columns(0).ReadOnly = True

            AddColumnStyle(7, msFont, grdDetails, "Button")
            AddColumnStyle(8, msSize, grdDetails, "TextBox")
            AddColumnStyle(9, msStyle, grdDetails, "StyleComboBox")
            AddColumnStyle(miColHeadAlign, msAlign, grdDetails, "AlignComboBox")
            AddColumnStyle(miColHeadColor, msColor, grdDetails, "Button")
            ' Column 8 and the detail size column are read-only text cells, so their size values
            ' have to be placed there by code rather than typed.
            grdDetails.Columns(8).ReadOnly = True

            AddColumnStyle(miColDetailFont, msFont, grdDetails, "Button")
            AddColumnStyle(miColDetailSize, msSize, grdDetails, "TextBox")
            AddColumnStyle(miColDetailStyle, msStyle, grdDetails, "StyleComboBox")
            AddColumnStyle(miColDetailAlign, msAlign, grdDetails, "AlignComboBox")
            AddColumnStyle(miColDetailColor, msColor, grdDetails, "Button")
            AddColumnStyle(miColDetailWidth, msWidth, grdDetails, "TextBox")
            grdDetails.Columns(miColDetailSize).ReadOnly = True
            ' Centres the check box in column 3, the select column.
            grdDetails.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' ---------------Defining rows  for grid-------------------------------
            ' --If its master template, there is automatically reset false
            '--In BMS.ini file to disply the full grid otherwise not
            If (mbNewReport = True Or mbForProgramerUse = True And mocReport.MasterTemplate) Then
                grdDetails.RowCount = 1
                grdDetails.AllowUserToDeleteRows = True
                grdDetails.AllowUserToAddRows = True
            Else
                grdDetails.RowCount = 3
                ' Runs after RowCount is set, since it numbers the rows that now exist.
                SetSerialNo()
                grdDetails.AllowUserToDeleteRows = False
                grdDetails.AllowUserToAddRows = False
            End If
            ' ------------------- Assinging Default font to cells of grid---------------------
            mocFont.Name = grdDetails.DefaultCellStyle.Font.Name
            ' Only the family name of the grid's default font is kept in mocFont. The grid font is
            ' then rebuilt in that family at 8.25 points, regular, which drops any size or style
            ' set in the designer.
            grdDetails.DefaultCellStyle.Font = New Font(mocFont.Name, 8.25, FontStyle.Regular)
            '---------------------Assing Different colors to grid row cell----------------------
            grdDetails.DefaultCellStyle.BackColor = cColorSetting.OddColor
            ' Odd and even row colors come from shared color settings, so the rows alternate.
            grdDetails.AlternatingRowsDefaultCellStyle.BackColor = cColorSetting.EvenColor
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes 1-based serial numbers into column 0. The loop stops at RowCount - 2, so the last row
    ''' is left as it is. With the three fixed rows from SetGrid, rows 0 and 1 get 1 and 2 and row 2
    ''' keeps its value. With a RowCount of 1 the loop body doesn't run.
    ''' </summary>
    Private Sub SetSerialNo()
        Try
            Dim iRow As Integer
            For iRow = 0 To grdDetails.RowCount() - 2
                grdDetails.Item(0, iRow).Value = iRow + 1
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes every column for the layout where values sit on the same row as their option, and
    ''' shows the detail width column.
    ''' </summary>
    Private Sub SetColumnWidthForSectionOnSameRow()
        ' ---Column width where value is option value on same or nextrow
        Dim iCol As Integer
        'Width for Section on same row
        Dim iColWidths As Integer() = {35, 85, 40, 40, 45, 50, 90, 55, 40, 60, 60, 35, 55, 40, 60, 60, 35, 45}
        ' The array holds one width in pixels per column position, 18 in all. If the grid has more
        ' columns, the index runs out of range and the exception goes to moException, so the later
        ' columns keep their old widths.
        Try
            For iCol = 0 To grdDetails.ColumnCount - 1
                grdDetails.Columns(iCol).Width = iColWidths(iCol)
            Next
            grdDetails.Columns(miColDetailWidth).Visible = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart for the layout where values go on the next row. Most of the early columns are
    ''' wider, and the detail width column is hidden, so its 5-pixel entry has no visible effect.
    ''' </summary>
    Private Sub SetColumnWidthForSectionOnNewRow()
        Dim iCol As Integer
        'Width for Section on new row
        Dim iColWidths As Integer() = {40, 90, 40, 50, 50, 50, 100, 60, 40, 60, 60, 35, 60, 40, 60, 60, 35, 5}
        Try
            For iCol = 0 To grdDetails.ColumnCount - 1
                grdDetails.Columns(iCol).Width = iColWidths(iCol)
            Next
            grdDetails.Columns(miColDetailWidth).Visible = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one column of the kind named by ColumnStyle and inserts it at iColIndex in grdName.
    ''' Insert needs iColIndex to be no greater than the current column count, so callers add
    ''' columns in ascending order and each insert lands at the end. An unrecognised ColumnStyle
    ''' adds nothing to the grid, though the last column's sort mode is still set.
    ''' </summary>
    Private Sub AddColumnStyle(ByVal iColIndex As Integer, ByVal sHeaderText As String, ByVal grdName As DataGridView, ByVal ColumnStyle As String)

        Dim curTextBoxColumStyle As New DataGridViewTextBoxColumn               '_Grid  Column Defining TextBox
        Dim curComboBoxColumStyle As New DataGridViewComboBoxColumn             ' _  Column for ComboBox
        Dim curCheckBoxColumStyle As New DataGridViewCheckBoxColumn             ' _  Column for CheckBox
        Dim curButtonColumStyle As New DataGridViewButtonColumn                 '_Grid  Column Defining Button
        Dim oList As New ArrayList                                              '---For Style, Align or Format of Column

        Try
            Select Case ColumnStyle

                Case "TextBox"

                    With curTextBoxColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewTextBoxCell
                    End With

                    grdName.Columns.Insert(iColIndex, curTextBoxColumStyle)
                    ' Setting the variable to Nothing only drops the local reference; the grid
                    ' keeps the inserted column.
                    curTextBoxColumStyle = Nothing

                Case "StyleComboBox"

                    With curComboBoxColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewComboBoxCell
                        ' Combo columns start at 90 pixels wide; the SetColumnWidth routines later
                        ' overwrite this.
                        .Width = 90
                        oList.Add(New cFontStyle(msRegular, EnumFontStyle.Regular))
                        oList.Add(New cFontStyle(msItalic, EnumFontStyle.Italic))
                        oList.Add(New cFontStyle(msBold, EnumFontStyle.Bold))
                        oList.Add(New cFontStyle(msBoldItalic, EnumFontStyle.BoldItalic))
                        ' The cell value is the FontStyle member of the chosen cFontStyle, while
                        ' the cell shows FontStyleText. Stored values are therefore enum members
                        ' that don't depend on the display language.
                        .DataSource = oList
                        .DisplayMember = "FontStyleText"
                        .ValueMember = "FontStyle"
                        ' DisplayStyle Nothing hides the drop-down arrow until the cell is edited,
                        ' so the cell looks like plain text.
                        .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    End With
                    grdName.Columns.Insert(iColIndex, curComboBoxColumStyle)
                    curComboBoxColumStyle = Nothing

                Case "AlignComboBox"

                    With curComboBoxColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewComboBoxCell
                        .Width = 90
                        oList.Add(New cAlignItem(msLeft, Alignments.LeftAlign))
                        oList.Add(New cAlignItem(msCenter, Alignments.CenterAlign))
                        oList.Add(New cAlignItem(msRight, Alignments.RightAlign))
                        .DataSource = oList
                        .DisplayMember = "AlignText"
                        ' Binds the same way as the style column: the cell holds an Alignments
                        ' value and shows the AlignText.
                        .ValueMember = "Align"
                        .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    End With

                    grdName.Columns.Insert(iColIndex, curComboBoxColumStyle)
                    curComboBoxColumStyle = Nothing

                Case "FormatComboBox"

                    With curComboBoxColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewComboBoxCell
                        .Width = 90

                        ' No DisplayMember or ValueMember is set, so each string is both shown and
                        ' stored. The list starts and ends with localized entries, and the ten
                        ' patterns between them are .NET custom numeric formats. For example,
                        ' "#0.00" renders 3.14159 as 3.14 and "$#0" renders it as $3.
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
                    grdName.Columns.Insert(iColIndex, curComboBoxColumStyle)
                    curComboBoxColumStyle = Nothing
                    ' Clearing the local reference does not affect the column, which still holds
                    ' the list as its DataSource.
                    oList = Nothing

                Case "CheckBox"
                    With curCheckBoxColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewCheckBoxCell
                    End With
                    grdName.Columns.Insert(iColIndex, curCheckBoxColumStyle)
                    curCheckBoxColumStyle = Nothing

                Case "Button"
                    With curButtonColumStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewButtonCell
                        ' Popup buttons look flat until hovered, and left alignment makes the text
                        ' in each button cell start from its left edge.
                        .FlatStyle = FlatStyle.Popup
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End With
                    grdName.Columns.Insert(iColIndex, curButtonColumStyle)
                    curButtonColumStyle = Nothing

            End Select

            ' Marks the grid's last column unsortable. Because every insert from SetGrid appends,
            ' that is the column just added. The line uses grdDetails rather than grdName, so it
            ' only reaches the new column when grdName is grdDetails.
            grdDetails.Columns(grdDetails.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

#Region "CONTROLS' FUNCTIONS"

    ''' <summary>
    ''' Shows a color picker and reports whether the user confirmed a choice. oColor is written only
    ''' on confirmation, so on Cancel the caller's color stays as it was. If an exception occurs,
    ''' the function ends without reaching Return and yields False, the Boolean default.
    ''' </summary>
    Private Function ColorDialogResult(ByRef oColor As Color) As Boolean
        Try
            Dim bResult As Boolean
            Dim oColorDialog As New ColorDialog()
            If oColorDialog.ShowDialog() = DialogResult.Cancel Then
                bResult = False
            Else
                oColor = oColorDialog.Color
                bResult = True
            End If
            ' A new dialog is created on every call, so it is disposed here before the result is
            ' returned.
            oColorDialog.Dispose()
            oColorDialog = Nothing
            Return bResult
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Creates a new ToolTip component on each call and attaches hint text to the form's buttons.
    ''' Most of the texts are picked by message number through GetLangString.
    ''' </summary>
    Private Sub SetToolTip()
        Dim toolTips As New ToolTip
        Try
            With toolTips
                .SetToolTip(btnRptLookup, GetLangString(126))
                .SetToolTip(btnCopyReport, GetLangString(228))
                .SetToolTip(btnSave, GetLangString(125))
                .SetToolTip(btnDelete, GetLangString(127))
                .SetToolTip(btnCancel, GetLangString(11))
                .SetToolTip(btnGraFile, msBrowseGraphicsFile)
                .SetToolTip(btnGraFile2, msBrowseGraphicsFile)
                .SetToolTip(btnTitleColor, GetLangString(168))
                .SetToolTip(btnTitleFont, GetLangString(167))
                .SetToolTip(btnHeadColor, GetLangString(170))
                .SetToolTip(btnHeadFont, GetLangString(169))
                .SetToolTip(btnFootColor, GetLangString(172))
                .SetToolTip(btnFootFont, GetLangString(171))
                .SetToolTip(btnCommentsColor, GetLangString(174))
                .SetToolTip(btnCommentsFont, GetLangString(173))
                .SetToolTip(btnDetailDefaultFontSelect, GetLangString(54))
                .SetToolTip(btnSectionTitleColor, GetLangString(182))
                .SetToolTip(btnSectionDelete, GetLangString(177))
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the visible captions of the form's labels, groups and check boxes. The number passed
    ''' to GetLangString selects the message, while the ms values are reused across many labels,
    ''' such as the align, color and font captions of each section.
    ''' </summary>
    Private Sub SetCaption()
        Try

            lblReportDescription.Text = GetLangString(232)
            lblReportType.Text = GetLangString(74)
            lblRpt.Text = GetLangString(19)
            chkSetDefault.Text = GetLangString(230)
            grpGraphics.Text = GetLangString(26)
            grpGraphicsSize.Text = GetLangString(36)
            grpMargins.Text = GetLangString(30)
            grpOrientation.Text = GetLangString(23)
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
            'Start of Caption Change for Version 7.6
            grpSectionTitle.Text = GetLangString(144)
            grpSectionType.Text = GetLangString(251)
            lblDefaultFont.Text = msFont
            lblLineSpacing.Text = GetLangString(240)
            lblNoCols.Text = GetLangString(55)
            lblNoOfSections.Text = GetLangString(124)
            lblPageNoLocation.Text = GetLangString(190)
            lblSection.Text = GetLangString(123)
            lblSectionPosition.Text = GetLangString(254)
            lblSectionTitleAlign.Text = msAlign
            lblSectionTitleColor.Text = msColor
            lblSectionTitleFontSize.Text = msFontSize
            lblTableBorder.Text = GetLangString(156)
            optValueOnNextRow.Text = GetLangString(252)
            optValueOnSameRow.Text = GetLangString(253)
            chkColHeaderWrap.Text = GetLangString(294)
            chkNewPage.Text = GetLangString(157)
            chkSectionTitleFontBold.Text = msBold
            chkSectionTitleFontItalic.Text = msItalic
            chkSelectSection.Text = msSelect
            lblSectionSeqNo.Text = GetLangString(255)
            'End of Caption Change for Version 7.6

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Blanks the form for another report by emptying the text boxes, unchecking the check boxes
    ''' and making the color swatches Transparent. Both orientation options are unchecked, so no
    ''' orientation is selected until one is loaded or picked.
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
            ' Rows.Clear removes the rows but keeps the column definitions. If AllowUserToAddRows
            ' is True, the grid still shows its new-row line.
            grdDetails.Rows.Clear()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the paper size combo with two localized entries. DropDownList stops free typing, so
    ''' the selection is always one of them. No ValueMember is set, so the combo's value is the
    ''' translated string itself.
    ''' </summary>
    Private Sub AddPaperSize()
        Dim oPaperSizeList As New ArrayList
        Try
            With cboPaperSize
                'Paper size options 'Letter or Legal' should translatable. 
                oPaperSizeList.Add(GetLangString(280))
                oPaperSizeList.Add(GetLangString(281))
                .DataSource = oPaperSizeList
                .DropDownStyle = ComboBoxStyle.DropDownList
            End With
            oPaperSizeList = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the three alignment choices to cbo and preselects Center. Setting Text after
    ''' DisplayMember selects the item whose AlignText matches msCenter, so SelectedValue becomes
    ''' Alignments.CenterAlign.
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
    ''' Uses the same pattern for date location, with the two choices None and Header. Header is
    ''' preselected by matching msHeader against DateText.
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


End Class
