' Restricts what users can type into the report setup form and records when grid details change.
' AddValidation_EventHandler attaches a KeyDown/KeyPress pair to every TextBox, and
' grdDetails_EditingControlShowing does the same for each grid editing control. The KeyDown
' handlers run before KeyPress and set the shared mbBackSpace flag through CheckBackSpaceKey. The
' KeyPress handlers then combine that flag with mbNumeric and mbDecimal to either accept the
' character or replace it with ChrW(0). Accepted grid edits call GridChanged, which sets
' mbDetailChangeMade and updates the buttons. Other helpers set default control states and grid
' values for new reports, and check that a new report type name is unique in tblReportName.
Imports PriroZo

Partial Class frmReportSetup
    Inherits System.Windows.Forms.Form

    Private Sub AddValidation_EventHandler(ByVal Container As Control)

        Dim Con As Control
        ' Both delegates are created once per call and shared by every TextBox found at this
        ' level, so each box runs the same Validation_KeyDown and Validation_KeyPress methods.
        Dim event_KeyDown As New KeyEventHandler(AddressOf Validation_KeyDown)
        Dim event_KeyPress As New KeyPressEventHandler(AddressOf Validation_KeyPress)

        Try
            ' Walks the whole control tree: a TextBox nested in a panel or tab page is reached by
            ' the recursive call below, so a single call on the form covers every level.
            For Each Con In Container.Controls
                If TypeOf Con Is TextBox Then
                    AddHandler Con.KeyDown, event_KeyDown
                    AddHandler Con.KeyPress, event_KeyPress
                End If
                ' Controls.Count is an Integer used as a condition, so any nonzero count recurses
                ' and an empty container stops the descent.
                If Con.Controls.Count Then AddValidation_EventHandler(Con)
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#Region "User Entry Validation"
    ''' <summary>
    ''' Checks one typed character (passed as a String) or a whole string, and gets its result from
    ''' Double.TryParse. It uses the form's cultureInfo field, while the decimal checks below use
    ''' CurrentCulture.
    ''' </summary>
    Public Function IsNumeric(ByVal anyString As String) As Boolean

        Dim iNo As Double

        Try
            'Prevent error for null value
            If anyString Is Nothing Then anyString = ""
            'check length
            If anyString.Length > 0 Then
                iNo = 0.0#
                ' NumberStyles.Any lets TryParse accept signs, currency symbols and group
                ' separators as well as digits. For example, "5" gives True and a letter such as
                ' "a" gives False. The parsed value in iNo is discarded, because only the Boolean
                ' result is wanted.
                Return Double.TryParse(anyString, Globalization.NumberStyles.Any, cultureInfo.NumberFormat, iNo)
            Else
                Return False
            End If
        Catch ex As Exception
            ' After an exception the function reaches End Function without a Return, so it gives
            ' the Boolean default of False.
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the whole string equals the current culture's decimal separator. With
    ''' "." as the separator, "." gives True, while "," or "1." gives False.
    ''' </summary>
    Public Function IsDecimal(ByVal anyString As String) As Boolean

        Try
            'Prevent error for null value
            If anyString Is Nothing Then anyString = ""

            'check length
            If anyString.Length > 0 Then
                ' The comparison is exact and covers the whole string, so this recognises a single
                ' keystroke, not a number that contains a separator.
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = anyString Then
                    Return True 'allow decimal
                Else
                    Return False 'Not allow decimal
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Rejects a second decimal separator by clearing the key in place. sTextString is the text as
    ''' it stood before this keystroke was applied.
    ''' </summary>
    Private Sub CheckSecondDecimalPoint(ByVal e As System.Windows.Forms.KeyPressEventArgs, _
                                        ByVal sTextString As String)
        Dim iAnswer As Integer
        Dim sNumDecPt As String

        Try
            sNumDecPt = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If e.KeyChar = sNumDecPt Then
                ' InStr is 1-based and returns 0 when the separator is absent. For text "12.5" and
                ' a typed ".", it returns 3, so the new point is discarded.
                iAnswer = InStr(1, sTextString, sNumDecPt, CompareMethod.Text)
                If iAnswer > 0 Then 'Already exist a decimal
                    e.KeyChar = ChrW(0) 'null key to discard input data
                Else
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown fires before KeyPress, so mbBackSpace is already set when Validation_KeyPress reads
    ''' it for the same key.
    ''' </summary>
    Private Sub Validation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        CheckBackSpaceKey(e)
    End Sub

    ''' <summary>
    ''' Digit-only filter for plain TextBoxes hooked by AddValidation_EventHandler: a character
    ''' survives only if it parses as a number, is the decimal separator, or follows a
    ''' Backspace/Delete KeyDown.
    ''' </summary>
    Private Sub Validation_KeyPress(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Try
            'Prevent error for null value when double clicking
            If sender.text = String.Empty And _
               e.KeyChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                ' A leading separator in an empty box is suppressed via Handled instead of being
                ' nulled.
                e.Handled = True
            End If

            ' sender is late-bound here, so sender.text works for any control that has a Text
            ' property. The results are stored in form fields that are shared with Grid_KeyPress.
            mbNumeric = Me.IsNumeric(e.KeyChar)
            mbDecimal = Me.IsDecimal(e.KeyChar)
            'Check for more than one decimal point
            CheckSecondDecimalPoint(e, sender.text)
            'Prevent other character input
            If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then e.KeyChar = ChrW(0)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets mbBackSpace to True for Backspace or Delete and to False for any other key. The flag
    ''' lets the KeyPress filters pass Backspace, whose character code is neither numeric nor a
    ''' decimal separator.
    ''' </summary>
    Private Sub CheckBackSpaceKey(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Back Then
                mbBackSpace = True
            ElseIf e.KeyCode = Keys.Delete Then
                mbBackSpace = True
            Else
                mbBackSpace = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


#End Region


    ''' <summary>
    ''' The grid reuses one editing control across cells, so handlers are removed before they are
    ''' added. Without the removal, each edit would add another handler and GridChanged would fire
    ''' several times per key.
    ''' </summary>
    Private Sub grdDetails_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdDetails.EditingControlShowing
        Dim combo As DataGridViewComboBoxColumn
        Dim Box As TextBox
        Dim ComboBox As ComboBox 'Combobox Edit control.
        Dim oComboBox As ComboBox ' Combobox Edit control.


        Try
            ' Editing is allowed only while a section is named in cmbSections; with an empty
            ' section text, the whole grid becomes read-only.
            If cmbSections.Text <> "" Then
                grdDetails.ReadOnly = False

                If TypeOf e.Control Is TextBox Then
                    Box = e.Control
                    ' RemoveHandler with AddressOf builds a new delegate that compares equal to
                    ' the attached one because it has the same target and method, so the earlier
                    ' subscription is found and removed.
                    RemoveHandler Box.KeyDown, AddressOf Grid_KeyDown
                    RemoveHandler Box.KeyPress, AddressOf Grid_KeyPress
                    AddHandler Box.KeyDown, New KeyEventHandler(AddressOf Grid_KeyDown)
                    AddHandler Box.KeyPress, New KeyPressEventHandler(AddressOf Grid_KeyPress)
                ElseIf TypeOf e.Control Is ComboBox Then
                    ComboBox = e.Control
                    RemoveHandler ComboBox.SelectionChangeCommitted, AddressOf Grid_SelectionChangeCommitted
                    AddHandler ComboBox.SelectionChangeCommitted, New EventHandler(AddressOf Grid_SelectionChangeCommitted)
                End If

                'Try see if column 5 combo is to be style like a textbox control
                combo = CType(Me.grdDetails.Columns(5), DataGridViewComboBoxColumn)
                'verifies whether the control is created for the desired column.
                If Me.grdDetails.CurrentCellAddress.X = combo.DisplayIndex Then
                    oComboBox = e.Control
                    If Not oComboBox Is Nothing Then
                        'makes the control effect like text box
                        oComboBox.DropDownStyle = ComboBoxStyle.DropDown

                        'adds event to handle the key press
                        RemoveHandler oComboBox.KeyPress, AddressOf Grid_KeyPress
                        AddHandler oComboBox.KeyPress, New KeyPressEventHandler(AddressOf Grid_KeyPress)
                    End If
                End If
            Else
                grdDetails.ReadOnly = True
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A committed combo choice marks the details as changed only in column 9, the header and
    ''' detail alignment columns, the detail style column or column 5. Choices in any other combo
    ''' column are ignored.
    ''' </summary>
    Private Sub Grid_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            'Handle changes to combo valus in grid
            If Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(9).Index Then
                GridChanged()
            ElseIf Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(miColHeadAlign).Index Then
                GridChanged()
            ElseIf Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(miColDetailAlign).Index Then
                GridChanged()
            ElseIf Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(miColDetailStyle).Index Then
                GridChanged()
            ElseIf Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(5).Index Then
                GridChanged()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes mbBackSpace only for the editable text columns 4, miColDetailWidth, 2, 1 and 5,
    ''' and leaves the flag unchanged in other columns. With no section selected, every key is
    ''' marked handled.
    ''' </summary>
    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If cmbSections.Text <> "" Then
                If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(4).Index Then 'sequenceno
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(miColDetailWidth).Index Then
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(2).Index Then 'width
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(1).Index Then 'detail label
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(5).Index Then 'data field
                    CheckBackSpaceKey(e)
                End If
            Else
                e.Handled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Filters keys for each column. Columns 4 and miColDetailWidth, and separately column 2,
    ''' accept short numbers; column 1 accepts labels of up to 50 characters; column 5 accepts
    ''' anything. Every accepted key calls GridChanged before the character reaches the cell.
    ''' </summary>
    Private Sub Grid_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Try

            If cmbSections.Text <> "" Then

                If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(4).Index Or _
                    grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(miColDetailWidth).Index Then 'sequenceno

                    'Prevent error for null value when double clicking
                    If sender.text = String.Empty And _
                       e.KeyChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                        e.Handled = True
                    End If

                    mbNumeric = Me.IsNumeric(e.KeyChar)
                    mbDecimal = Me.IsDecimal(e.KeyChar)
                    'Check for more than one decimal point
                    CheckSecondDecimalPoint(e, sender.text)

                    'Prevent original character input
                    If Len(sender.text) > 4 Then
                        mbNumeric = False
                        mbDecimal = False
                    End If
                    'Prevent other character input
                    If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then e.KeyChar = ChrW(0)
                    ' GridChanged runs for Backspace and Delete as well as digits, so deleting
                    ' characters also counts as a change.
                    If mbNumeric Or mbDecimal Or mbBackSpace Then
                        GridChanged()
                    End If

                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(2).Index Then 'Width
                    'Prevent error for null value when double clicking
                    If sender.text = String.Empty And _
                       e.KeyChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                        e.Handled = True
                    End If

                    mbNumeric = Me.IsNumeric(e.KeyChar)
                    mbDecimal = Me.IsDecimal(e.KeyChar)
                    'Check for more than one decimal point
                    CheckSecondDecimalPoint(e, sender.text)

                    'Prevent original character input
                    If Len(sender.text) > 4 Then
                        mbNumeric = False
                        mbDecimal = False
                    End If
                    'Prevent other character input
                    If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then e.KeyChar = ChrW(0)
                    If mbNumeric Or mbDecimal Or mbBackSpace Then
                        GridChanged()
                    End If

                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(1).Index Then 'detail label
                    'Limit length to 50 characters
                    If Len(sender.Text) > 49 And Not mbBackSpace Then
                        e.KeyChar = ChrW(0) 'null key to discard input data
                    Else
                        GridChanged()
                    End If
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns(5).Index Then 'datafield
                    GridChanged()
                End If
            Else
                ' Without a selected section, the grid is locked here as well, in case an editing
                ' control was opened before the section text was cleared.
                Me.grdDetails.ReadOnly = True
                e.Handled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Common sink for all grid edit notifications. When mbHandleEvent is False, it returns without
    ''' touching the buttons or the change flag.
    ''' </summary>
    Private Sub GridChanged()
        Try
            If mbHandleEvent = False Then Exit Sub

            Me.ButtonStatus(False, True, False, True)

            ' mbDetailChangeMade stays True after this; nothing in this file resets it.
            mbDetailChangeMade = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdDetails_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDetails.CellContentClick
        Try
            ' RowIndex -1 is the column header row, and clicks on it do not count as edits.
            If e.RowIndex = -1 Then Exit Sub

            ' Column 3 holds the Boolean print flag set in SetGridFor_NewReport, so clicking its
            ' content toggles a value and marks the grid changed.
            If Me.grdDetails.CurrentCell.ColumnIndex = Me.grdDetails.Columns(3).Index Then
                GridChanged()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#Region "Display in Control"

    ''' <summary>
    ''' Enables every page layout, graphic, title, header, footer and comments control on the
    ''' general tab, with no conditions.
    ''' </summary>
    Private Sub CtrlStatus_CopyReportGeneralTab()
        Try
            Me.optLandScape.Enabled = True
            Me.optPortrait.Enabled = True
            Me.txtLeft.Enabled = True
            Me.txtRight.Enabled = True
            Me.txtBottom.Enabled = True
            Me.txtTop.Enabled = True
            Me.cboTitlePages.Enabled = True
            Me.cboDateLoc.Enabled = True
            Me.cboPaperSize.Enabled = True
            Me.lblGraFileDisp.Enabled = True
            Me.lblGraFileDisp2.Enabled = True
            Me.cboGraAlign.Enabled = True
            Me.cboGraAlign2.Enabled = True
            Me.btnGraFile.Enabled = True
            Me.btnGraFile2.Enabled = True
            Me.txtGraMaxWidth.Enabled = True
            Me.txtGraMaxHeight.Enabled = True
            Me.txtTitle.Enabled = True
            Me.lblTitleFontDisp.Enabled = True
            Me.lblTitleFontSizeDisp.Enabled = True
            Me.lblTitleColorDisp.Enabled = True
            Me.chkTitleBold.Enabled = True
            Me.chkTitleItalic.Enabled = True
            Me.cboTitleAlign.Enabled = True
            Me.btnTitleColor.Enabled = True
            Me.btnTitleFont.Enabled = True
            Me.txtHeader.Enabled = True
            Me.lblHeadFontDisp.Enabled = True
            Me.lblHeadFontSizeDisp.Enabled = True
            Me.lblHeadColorDisp.Enabled = True
            Me.chkHeadBold.Enabled = True
            Me.chkHeadItalic.Enabled = True
            Me.cboHeaderAlign.Enabled = True
            Me.btnHeadColor.Enabled = True
            Me.btnHeadFont.Enabled = True
            Me.txtFooter.Enabled = True
            Me.lblFootFontDisp.Enabled = True
            Me.lblFootFontSizeDisp.Enabled = True
            Me.lblFootColorDisp.Enabled = True
            Me.chkFootBold.Enabled = True
            Me.chkFootItalic.Enabled = True
            Me.cboFooterAlign.Enabled = True
            Me.btnFootColor.Enabled = True
            Me.btnFootFont.Enabled = True
            Me.txtComments.Enabled = True
            Me.lblCommentsFont.Enabled = True
            Me.lblCommentsFontSize.Enabled = True
            Me.lblCommentsColor.Enabled = True
            Me.chkCommentsBold.Enabled = True
            Me.chkCommentsItalic.Enabled = True
            Me.cboCommentsAlign.Enabled = True
            Me.btnCommentsColor.Enabled = True
            Me.btnCommentsFont.Enabled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Custom spacing, column count, section count and the value row options stay disabled here;
    ''' the rest of the section and grid controls are enabled.
    ''' </summary>
    Private Sub CtrlStatus_CopyReportDetailTab()
        Try
            Me.txtCustomSpacing.Enabled = False 'set at later stage
            Me.txtNoCols.Enabled = False
            Me.txtNoOfSections.Enabled = False
            Me.chkColHeaderWrap.Enabled = True
            Me.chkNewPage.Enabled = True
            Me.chkSelectSection.Enabled = True
            Me.cmbSections.Enabled = True
            Me.cboBorderStyle.Enabled = True
            Me.cboLineSpacing.Enabled = True
            Me.cboSectionTitleAlign.Enabled = True
            Me.grdDetails.Enabled = True
            Me.optValueOnNextRow.Enabled = False
            Me.optValueOnSameRow.Enabled = False
            Me.txtSectionTitle.Enabled = True

            Me.lblSectionDefaultFont.Enabled = True
            Me.lblSectionTitleFontSizeDisp.Enabled = True
            Me.lblSectionTitleColorValue.Enabled = True
            Me.chkSectionTitleFontBold.Enabled = True
            Me.chkSectionTitleFontItalic.Enabled = True
            Me.btnDetailDefaultFontSelect.Enabled = True
            Me.btnSectionTitleColor.Enabled = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form for a new report: sets defaults, seeds cmbSections with a "New Section"
    ''' entry, and shows the section sequence and delete controls. The section font labels take the
    ''' name and size of the font returned by cFont.GetFont.
    ''' </summary>
    Private Sub SetControlStatusAndDefaultValues_ForNewRpt()
        Dim oFont As New cFont
        Dim f As Font 'Font selected.

        Try
            oFont.GetFont(f)

            Me.chkSetDefault.Checked = True
            Me.chkSetDefault.Enabled = False
            Me.optPortrait.Checked = True
            Me.optValueOnNextRow.Checked = True
            Me.cmbSections.Items.Add("New Section")

            Me.chkSelectSection.Checked = True
            Me.lblSectionTitleFontSizeDisp.Text = CStr(f.Size)
            Me.lblSectionDefaultFont.Text = f.Name

            ' Focus moves to the report type box, so its Validating handler runs when the user
            ' leaves it.
            Me.txtReportType.Focus()

            Me.txtNoOfSections.Enabled = False
            Me.lblNoOfSections.Enabled = False
            Me.lblNoCols.Enabled = False
            Me.txtNoCols.Enabled = False

            Me.lblSectionSeqNo.Visible = True
            Me.txtSequenceNo.Visible = True
            Me.btnSectionDelete.Visible = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills one grid row with defaults from cFont.GetFont: print on, regular style, left alignment
    ''' and black colour for header and detail. It is called from grdDetails_DefaultValuesNeeded
    ''' with the new row's index.
    ''' </summary>
    Private Sub SetGridFor_NewReport(ByVal iRowIndex As Integer)
        Dim oFont As New cFont
        Dim f As Font

        Try
            oFont.GetFont(f)

            With Me.grdDetails
                .Item(3, iRowIndex).Value = True 'print
                .Item(7, iRowIndex).Value = f.Name
                .Item(8, iRowIndex).Value = f.Size
                .Item(5, iRowIndex).Value = GetLangString(273) 'data field

                .Item(9, iRowIndex).Value = EnumFontStyle.Regular
                .Item(miColHeadAlign, iRowIndex).Value = Alignments.LeftAlign
                ' Colour columns keep their value in the cell's Style.BackColor, not in Value.
                .Item(miColHeadColor, iRowIndex).Style.BackColor = System.Drawing.Color.Black

                .Item(miColDetailFont, iRowIndex).Value = f.Name
                .Item(miColDetailSize, iRowIndex).Value = f.Size
                .Item(miColDetailStyle, iRowIndex).Value = EnumFontStyle.Regular
                .Item(miColDetailAlign, iRowIndex).Value = Alignments.LeftAlign
                .Item(miColDetailColor, iRowIndex).Style.BackColor = System.Drawing.Color.Black
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the section controls to defaults, then rebuilds the grid. The columns are cleared
    ''' first so SetGrid builds them from an empty grid.
    ''' </summary>
    Private Sub SetSectionDefaultValues()
        Dim oFont As New cFont
        Dim f As Font

        Try
            oFont.GetFont(f)

            Me.optValueOnNextRow.Checked = True
            Me.lblSectionDefaultFont.Text = f.Name
            Me.lblSectionTitleFontSizeDisp.Text = CStr(f.Size)
            Me.lblSectionTitleColorValue.BackColor = Color.Black
            Me.chkSectionTitleFontBold.Checked = True

            Me.cboLineSpacing.Text = msDefault
            Me.txtCustomSpacing.Enabled = False
            Me.cmbPositionOnRpt.Text = msPageHeader
            Me.cboSectionTitleAlign.Text = msLeft
            Me.cboBorderStyle.Text = msAll

            ' Clearing the columns also removes all rows, so any detail rows of the previous
            ' section are dropped here.
            Me.grdDetails.Columns.Clear()

            Me.txtSectionTitle.Text = ""
            Me.txtSequenceNo.Text = ""
            Me.txtNoCols.Text = ""
            Me.txtCustomSpacing.Text = ""
            ' SetGrid comes before SetColumnWidthForSectionOnNewRow, because the widths can only
            ' be applied once the columns exist again.
            SetGrid()
            SetColumnWidthForSectionOnNewRow()
            AddPosOnReport(Me.chkPosOnReport)
            FillPosOnReport(EnumPosOnReport.Notset)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when no tblReportName row has the trimmed report type, and False when the count
    ''' query finds one or more. For example, "Sales " is checked as "Sales", and one existing row
    ''' gives a count of 1 and a result of False.
    ''' </summary>
    Private Function ValidateReportType() As Boolean
        Dim oDB As PriroZo.cDatabase
        Dim oGen As New PriroZo.cGlobalGen
        Dim sSQL As String

        Try
            ' The result is preset to True, so a connection that fails to open, or an exception
            ' before the query, leaves the name accepted.
            ValidateReportType = True

            oDB = New PriroZo.cDatabase
            oDB.DatabaseType = cReport.Database.DatabaseType
            oDB.MDBPath = cReport.Database.MDBPath
            sSQL = "SELECT count(ReportType) " & _
                "FROM tblReportName " & _
                "WHERE ReportType = " & oGen.QuotedString(txtReportType.Text.Trim, False)
            If oDB.OpenConnection Then
                ' ExecuteScalar returns the single COUNT value, and any positive count means the
                ' name is already used.
                If oDB.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL) > 0 Then
                    ValidateReportType = False
                End If
                oDB.CloseConnection()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Accepts letters, digits, Backspace (code 8) and space (code 32). Any other key, for example
    ''' "-" or "_", is replaced with ChrW(0) and never reaches the box.
    ''' </summary>
    Private Sub txtReportType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReportType.KeyPress
        If Char.IsLetterOrDigit(e.KeyChar) Then
            Exit Sub
        End If
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 32 Then 'backspace or space
            Exit Sub
        End If
        e.KeyChar = ChrW(0) 'null key to discard input data

    End Sub

    ''' <summary>
    ''' Every edit of the report type is copied into txtRpt at once, so the two boxes always show
    ''' the same text.
    ''' </summary>
    Private Sub txtReportType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportType.TextChanged
        Me.txtRpt.Text = Me.txtReportType.Text
    End Sub

    Private Sub txtReportType_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtReportType.Validating
        ' Only a new report's type is checked; an empty name skips the uniqueness check, so focus
        ' can leave a blank box.
        If mbNewReport AndAlso Me.txtReportType.Text <> "" Then
            ' A unique name unlocks the general tab through
            ' CtrlStatus_MasterTemplateGeneralTab(True). A duplicate keeps the user in the box
            ' until the name changes.
            If ValidateReportType() = True Then
                CtrlStatus_MasterTemplateGeneralTab(True)
            Else
                e.Cancel = True 'cancels the lost focus just allow change in msgbox.ok button
                MessageBox.Show(GetLangString(420), Me.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when the user starts the new-row line of the grid. Defaults are written only while a
    ''' section is named, and the sequence number is the row index plus one: row index 2 gets 3.
    ''' </summary>
    Private Sub grdDetails_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles grdDetails.DefaultValuesNeeded
        If Me.cmbSections.Text <> "" Then
            SetGridFor_NewReport(e.Row.Index) 'default font name and font size
            Me.grdDetails.Rows(e.Row.Index).Cells(0).Value = e.Row.Index + 1 'sequence no
        End If
    End Sub

End Class
