' Keeps the report setup form's dirty flags and button state in step with user edits, and filters
' keystrokes in text boxes and in the details grid. AddChanges and AddValidation_EventHandler walk
' a control tree once and attach handlers to each matching control. Those handlers call
' ButtonStatus and set mbGeneralChangeMade or mbDetailChangeMade, but only while mbHandleEvent is
' True. Key filtering runs in two steps: a KeyDown handler records Back or Delete in mbBackSpace,
' and the KeyPress handler that fires next reads it together with mbNumeric and mbDecimal. The
' remaining routines enable controls for a copied report and fill default values for a new report,
' a new section or a new grid row.
Imports C1.C1Report
Imports ZenroMex.cConst
Imports PriroZo.mCommonGlobals
Imports System.Drawing.Printing

Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

#Region "Changes Event"

    ''' <summary>
    ''' Handler for general-tab edits. While mbHandleEvent is False (for example, while the form
    ''' fills its own controls) it returns before touching the buttons, so programmatic loads are
    ''' not counted as user changes.
    ''' </summary>
    Private Sub ChangesMade_GeneralTab(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not mbHandleEvent Then
                Exit Sub
            End If
            ButtonStatus(False, True, False, True)
            mbGeneralChangeMade = True
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' For an existing master-template report, an edit counts only when mbForProgramerUse is set.
    ''' Otherwise the detail flag is cleared and the buttons are left unchanged. For a new report,
    ''' or a report that is not a master template, the buttons are updated but mbDetailChangeMade is
    ''' not set here.
    ''' </summary>
    Private Sub ChangesMade_DetailTab(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not mbHandleEvent Then
                Exit Sub
            End If

            If Not mbNewReport Then
                If (mocReport.MasterTemplate And mbForProgramerUse) Then
                    mbDetailChangeMade = True
                ElseIf mocReport.MasterTemplate Then
                    mbDetailChangeMade = False
                    Exit Sub
                End If
            End If
            ButtonStatus(False, True, False, True)
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Recursively attaches change handlers to every TextBox, Label, ComboBox, CheckBox and
    ''' RadioButton under Container. Handlers are never removed first, so calling this twice on the
    ''' same tree makes each handler run twice per edit.
    ''' </summary>
    Private Sub AddChanges(ByVal Container As Control)
        Dim ctlChild As Control
        ' Despite the variable names, the three delegates point to ChangesMade_FormControl,
        ' ChangesMade_GeneralTab and ChangesMade_DetailTab, in that order.
        Dim eventGeneralTab As New System.EventHandler(AddressOf ChangesMade_FormControl)
        Dim eventDetailTab As System.EventHandler = New System.EventHandler(AddressOf ChangesMade_GeneralTab)
        Dim eventGeneralTabMaster As System.EventHandler = New System.EventHandler(AddressOf ChangesMade_DetailTab)
        Try
            ' The flag is checked once, at wiring time. If it is False, no control in the tree
            ' gets handlers.
            If Not mbHandleEvent Then
                Exit Sub
            End If

            For Each ctlChild In Container.Controls
                If TypeOf ctlChild Is TextBox Then
                    AddHandler ctlChild.TextChanged, eventGeneralTab
                    AddHandler ctlChild.TextChanged, eventDetailTab
                    AddHandler ctlChild.TextChanged, eventGeneralTabMaster

                ElseIf TypeOf ctlChild Is Label Then
                    ' Labels also report BackColorChanged, so a colour picked into a display label
                    ' counts as an edit, not just a text change.
                    AddHandler CType(ctlChild, Label).TextChanged, eventGeneralTab
                    AddHandler CType(ctlChild, Label).BackColorChanged, eventGeneralTab
                    AddHandler CType(ctlChild, Label).TextChanged, eventDetailTab
                    AddHandler CType(ctlChild, Label).BackColorChanged, eventDetailTab
                    AddHandler CType(ctlChild, Label).TextChanged, eventGeneralTabMaster
                    AddHandler CType(ctlChild, Label).BackColorChanged, eventGeneralTabMaster

                ElseIf TypeOf ctlChild Is ComboBox Then
                    AddHandler CType(ctlChild, ComboBox).TextChanged, eventGeneralTab
                    AddHandler CType(ctlChild, ComboBox).TextChanged, eventDetailTab
                    AddHandler CType(ctlChild, ComboBox).TextChanged, eventGeneralTabMaster

                ElseIf TypeOf ctlChild Is CheckBox Then
                    AddHandler CType(ctlChild, CheckBox).CheckedChanged, eventGeneralTab
                    AddHandler CType(ctlChild, CheckBox).CheckedChanged, eventDetailTab
                    AddHandler CType(ctlChild, CheckBox).CheckedChanged, eventGeneralTabMaster

                ElseIf TypeOf ctlChild Is RadioButton Then
                    ' Radio buttons get only ChangesMade_GeneralTab and ChangesMade_DetailTab, not
                    ' ChangesMade_FormControl.
                    AddHandler CType(ctlChild, RadioButton).CheckedChanged, eventDetailTab
                    AddHandler CType(ctlChild, RadioButton).CheckedChanged, eventGeneralTabMaster
                End If

                'Add the event handler to the control if it has any child 
                If ctlChild.Controls.Count <> 0 Then
                    ' Descends into panels, group boxes and tab pages, so controls at any depth
                    ' are wired.
                    AddChanges(ctlChild)
                End If
            Next ctlChild
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Validation"

    ''' <summary>
    ''' Form-level numeric test, called here with single typed characters. It also shadows the
    ''' Visual Basic IsNumeric function inside this class.
    ''' </summary>
    Public Function IsNumeric(ByVal anyString As String) As Boolean
        Dim dummyVar As Double = 0.0
        Try
            'Purpose : Return True If Parameter is numeric.

            'Begin Processing
            If anyString Is Nothing Then
                anyString = ""    'Make sure it's a string.
            End If

            If anyString.Length > 0 Then
                ' Parses with NumberStyles.Any and the number format of the cultureInfo member.
                ' For example, "7" returns True and "a" returns False.
                Return Double.TryParse(anyString, System.Globalization.NumberStyles.Any, cultureInfo.NumberFormat, dummyVar)
            Else            'Test for zero length string
                Return False    'Zero length string returns False
            End If

        Catch ex As System.Exception
            ' After a handled exception, the function falls through and returns the default value,
            ' False.
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' True only when the whole string equals the current culture's decimal separator. With "." as
    ''' the separator, "." gives True but "1." gives False. Nothing and the empty string give False.
    ''' </summary>
    Public Function IsDecimal(ByVal anyString As String) As Boolean
        Try
            If anyString Is Nothing Then
                anyString = ""    'Make sure it's a string.
            End If
            If anyString.Length > 0 Then    'Test for zero length string
                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = anyString Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False    'Zero length string returns False
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Recursively attaches Validation_KeyDown and Validation_KeyPress to every TextBox under
    ''' Container. Unlike AddChanges, this does not check mbHandleEvent.
    ''' </summary>
    Private Sub AddValidation_EventHandler(ByVal Container As Control)
        Dim ctlChild As Control
        Dim event_KeyDown As New System.Windows.Forms.KeyEventHandler(AddressOf Validation_KeyDown)
        Dim event_KeyPress As New System.Windows.Forms.KeyPressEventHandler(AddressOf Validation_KeyPress)
        Try
            For Each ctlChild In Container.Controls
                If TypeOf ctlChild Is TextBox Then
                    AddHandler ctlChild.KeyDown, event_KeyDown
                    AddHandler ctlChild.KeyPress, event_KeyPress
                End If


                'Add the event handler to the control if it has any child 
                If ctlChild.Controls.Count <> 0 Then
                    AddValidation_EventHandler(ctlChild)
                End If
            Next ctlChild
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rejects a second decimal separator. sTextString is the text as it was before this keystroke,
    ''' so the check sees only separators already present.
    ''' </summary>
    Private Sub CheckSecondDecimalPoint(ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal sTextString As String)
        Try
            Dim sTempDecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If CStr(e.KeyChar) = sTempDecimalSeparator Then
                ' InStr is 1-based and returns 0 when the separator is absent. For example, text
                ' "3.5" with "." typed gives 2, so the key is blocked.
                Dim iDecimalPosition As Integer = InStr(1, sTextString, sTempDecimalSeparator, CompareMethod.Text)
                If iDecimalPosition > 0 Then
                    ' Replacing the character with a null character keeps the text box from
                    ' inserting it.
                    e.KeyChar = ChrW(0)
                End If
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the matching KeyPress and sets mbBackSpace, which Validation_KeyPress reads.
    ''' </summary>
    Private Sub Validation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        CheckBackSpaceKey(e)
    End Sub

    Private Sub Validation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'These are global variables used in GridValidation also
        Try
            ' A separator typed into an empty box is marked handled, so a value cannot begin with
            ' the decimal separator.
            If ((sender.text = String.Empty) And (CStr(e.KeyChar) = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
                e.Handled = True
            End If
            ' The character is classed against the shared flags. A backspace is neither numeric
            ' nor a separator, so it relies on mbBackSpace from the preceding KeyDown.
            mbNumeric = IsNumeric(CStr(e.KeyChar))
            mbDecimal = IsDecimal(CStr(e.KeyChar))

            CheckSecondDecimalPoint(e, sender.text)

            ' Anything other than a digit, the separator, or a key that KeyDown flagged as Back or
            ' Delete is suppressed. For example, typing "x" gives False, False, False, so it is
            ' dropped.
            If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then
                e.KeyChar = ChrW(0)
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared mbBackSpace flag to True for Back or Delete and False for any other key. The
    ''' KeyPress handlers use it to let editing keys through their filters.
    ''' </summary>
    Private Sub CheckBackSpaceKey(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Back Then
                mbBackSpace = True
            Else
                If e.KeyCode = System.Windows.Forms.Keys.Delete Then
                    mbBackSpace = True
                Else
                    mbBackSpace = False
                End If
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The grid reuses its editing controls between cells, so each handler is removed before it is
    ''' added again. Without that, handlers would pile up and run once per earlier edit.
    ''' </summary>
    Private Sub grdDetails_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdDetails.EditingControlShowing
        'For validation
        Dim objComboColumn As System.Windows.Forms.DataGridViewComboBoxColumn
        Try
            ' With no section chosen, the grid is locked read-only, and the key handlers below
            ' also refuse input.
            If Not (cmbSections.Text = "") Then
                grdDetails.ReadOnly = False
                If TypeOf e.Control Is TextBox Then
                    Dim txtValidate As TextBox
                    txtValidate = CType(e.Control, TextBox)
                    RemoveHandler txtValidate.KeyDown, AddressOf Grid_KeyDown
                    RemoveHandler txtValidate.KeyPress, AddressOf Grid_KeyPress
                    AddHandler txtValidate.KeyDown, AddressOf Grid_KeyDown
                    AddHandler txtValidate.KeyPress, AddressOf Grid_KeyPress
                ElseIf TypeOf e.Control Is ComboBox Then
                    Dim cmbValidate As ComboBox
                    cmbValidate = CType(e.Control, ComboBox)
                    RemoveHandler cmbValidate.SelectionChangeCommitted, AddressOf Grid_SelectionChangeCommitted
                    AddHandler cmbValidate.SelectionChangeCommitted, AddressOf Grid_SelectionChangeCommitted
                End If

                ' When the current cell is in column 5's display position, its editor is a
                ' ComboBox. It is switched to DropDown so text can be typed as well as picked, and
                ' typed keys go through Grid_KeyPress.
                objComboColumn = CType(grdDetails.Columns(5), DataGridViewComboBoxColumn)
                If grdDetails.CurrentCellAddress.X = objComboColumn.DisplayIndex Then
                    Dim cboEdit As ComboBox = CType(e.Control, ComboBox)

                    If Not cboEdit Is Nothing Then
                        cboEdit.DropDownStyle = ComboBoxStyle.DropDown
                        RemoveHandler cboEdit.KeyPress, AddressOf Grid_KeyPress
                        AddHandler cboEdit.KeyPress, AddressOf Grid_KeyPress
                    End If
                End If

            Else
                grdDetails.ReadOnly = True
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A committed combo choice in column 9, column 5, or the header-alignment, detail-alignment or
    ''' detail-style columns marks the grid as changed.
    ''' </summary>
    Private Sub Grid_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(9).Index Then
                GridChanged()
            ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(miColHeadAlign).Index Then
                GridChanged()
            ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(miColDetailAlign).Index Then
                GridChanged()
            ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(miColDetailStyle).Index Then
                GridChanged()
            ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(5).Index Then
                GridChanged()
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Records Back or Delete only for the columns that Grid_KeyPress filters: 4, the detail-width
    ''' column, 2, 1 and 5. Keys in other columns leave mbBackSpace as the last filtered keystroke
    ''' set it.
    ''' </summary>
    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If Not cmbSections.Text = "" Then
                If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(4).Index Then
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(miColDetailWidth).Index Then
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(2).Index Then
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(1).Index Then
                    CheckBackSpaceKey(e)
                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(5).Index Then
                    CheckBackSpaceKey(e)
                End If
            Else
                ' With no section selected, every key is marked handled.
                e.Handled = True
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Per-column keystroke filter for the details grid. It reads mbBackSpace from Grid_KeyDown,
    ''' which fires first, and calls GridChanged for each key it accepts.
    ''' </summary>
    Private Sub Grid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'These are global variables used in GridValidation also
        Try
            If Not cmbSections.Text = "" Then
                ' Column 4 and the detail-width column accept digits and one decimal separator,
                ' with no leading separator.
                If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(4).Index Or grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(miColDetailWidth).Index Then
                    If (sender.text = System.String.Empty) And (CStr(e.KeyChar) = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) Then
                        e.Handled = True
                    End If
                    mbNumeric = IsNumeric(CStr(e.KeyChar))
                    mbDecimal = IsDecimal(CStr(e.KeyChar))

                    CheckSecondDecimalPoint(e, CStr(sender.text))
                    ' Once the cell holds more than 4 characters, digits and separators are
                    ' refused and only Back or Delete get through. For example, "12.50" has length
                    ' 5, so a following "3" is dropped.
                    If Len(sender.text) > 4 Then
                        mbNumeric = False
                        mbDecimal = False
                    End If
                    If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then
                        e.KeyChar = ChrW(0)
                    End If

                    ' Only accepted keys mark the grid as changed. A rejected key has already been
                    ' replaced by the line above.
                    If mbNumeric Or mbDecimal Or mbBackSpace Then
                        GridChanged()
                    End If

                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(2).Index Then
                    ' Column 2 follows the same rules as column 4: digits, a single non-leading
                    ' separator, and at most 5 characters.
                    If (sender.text = System.String.Empty) And (CStr(e.KeyChar) = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) Then
                        e.Handled = True
                    End If
                    mbNumeric = IsNumeric(CStr(e.KeyChar))
                    mbDecimal = IsDecimal(CStr(e.KeyChar))

                    CheckSecondDecimalPoint(e, CStr(sender.text))
                    If Len(sender.text) > 4 Then
                        mbNumeric = False
                        mbDecimal = False
                    End If
                    If Not mbNumeric And Not mbDecimal And Not mbBackSpace Then
                        e.KeyChar = ChrW(0)
                    End If
                    If mbNumeric Or mbDecimal Or mbBackSpace Then
                        GridChanged()
                    End If

                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(1).Index Then
                    ' Column 1 holds free text capped at 50 characters. With 50 already entered
                    ' (Len > 49), only Back or Delete are accepted, and any key that is let
                    ' through marks the grid changed.
                    If (Len(sender.text) > 49) And Not mbBackSpace Then
                        e.KeyChar = ChrW(0)
                    Else
                        GridChanged()
                    End If

                ElseIf grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(5).Index Then
                    ' Column 5 accepts any key and always marks the grid as changed.
                    GridChanged()

                End If
            Else
                ' With no section selected, the grid is forced read-only and the key is discarded.
                grdDetails.ReadOnly = True
                e.Handled = True
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the grid handlers. It enables the same buttons as a general-tab edit but sets
    ''' mbDetailChangeMade, and it does nothing while mbHandleEvent is False.
    ''' </summary>
    Private Sub GridChanged()
        Try
            If Not mbHandleEvent Then
                Exit Sub
            End If
            ButtonStatus(False, True, False, True)
            mbDetailChangeMade = True
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub grdDetails_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDetails.CellContentClick
        Try
            ' A row index of -1 means the header row was clicked, which is not an edit.
            If e.RowIndex = -1 Then
                Exit Sub
            End If

            ' Only clicks on content in column 3 count as a change. Other columns report their
            ' edits through the key and selection handlers.
            If grdDetails.CurrentCell.ColumnIndex = grdDetails.Columns.Item(3).Index Then
                GridChanged()
            End If
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables every page-layout, graphic, title, header, footer and comments control on the
    ''' general tab, so a copied report can be edited freely.
    ''' </summary>
    Private Sub CtrlStatus_CopyReportGeneralTab()
        Try
            optLandScape.Enabled = True
            optPortrait.Enabled = True
            txtLeft.Enabled = True
            txtRight.Enabled = True
            txtBottom.Enabled = True
            txtTop.Enabled = True
            cboTitlePages.Enabled = True
            cboDateLoc.Enabled = True
            cboPaperSize.Enabled = True
            lblGraFileDisp.Enabled = True
            lblGraFileDisp2.Enabled = True
            cboGraAlign.Enabled = True
            cboGraAlign2.Enabled = True
            btnGraFile.Enabled = True
            btnGraFile2.Enabled = True
            txtGraMaxWidth.Enabled = True
            txtGraMaxHeight.Enabled = True
            txtTitle.Enabled = True
            lblTitleFontDisp.Enabled = True
            lblTitleFontSizeDisp.Enabled = True
            lblTitleColorDisp.Enabled = True
            chkTitleBold.Enabled = True
            chkTitleItalic.Enabled = True
            cboTitleAlign.Enabled = True

            btnTitleColor.Enabled = True
            btnTitleFont.Enabled = True

            txtHeader.Enabled = True
            lblHeadFontDisp.Enabled = True
            lblHeadFontSizeDisp.Enabled = True
            lblHeadColorDisp.Enabled = True
            chkHeadBold.Enabled = True
            chkHeadItalic.Enabled = True
            cboHeaderAlign.Enabled = True

            btnHeadColor.Enabled = True
            btnHeadFont.Enabled = True

            txtFooter.Enabled = True
            lblFootFontDisp.Enabled = True
            lblFootFontSizeDisp.Enabled = True
            lblFootColorDisp.Enabled = True
            chkFootBold.Enabled = True
            chkFootItalic.Enabled = True
            cboFooterAlign.Enabled = True

            btnFootColor.Enabled = True
            btnFootFont.Enabled = True

            txtComments.Enabled = True
            lblCommentsFont.Enabled = True
            lblCommentsFontSize.Enabled = True
            lblCommentsColor.Enabled = True
            chkCommentsBold.Enabled = True
            chkCommentsItalic.Enabled = True
            cboCommentsAlign.Enabled = True

            btnCommentsColor.Enabled = True
            btnCommentsFont.Enabled = True

        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the detail-tab section controls for a copied report. The custom spacing, column
    ''' count and section count boxes and both value-row options stay disabled.
    ''' </summary>
    Private Sub CtrlStatus_CopyReportDetailTab()
        Try
            txtCustomSpacing.Enabled = False
            txtNoCols.Enabled = False
            txtNoOfSections.Enabled = False
            chkColHeaderWrap.Enabled = True
            chkNewPage.Enabled = True
            chkSelectSection.Enabled = True
            cmbSections.Enabled = True
            cboBorderStyle.Enabled = True
            cboLineSpacing.Enabled = True
            cboSectionTitleAlign.Enabled = True
            grdDetails.Enabled = True
            optValueOnNextRow.Enabled = False
            optValueOnSameRow.Enabled = False
            txtSectionTitle.Enabled = True
            lblSectionDefaultFont.Enabled = True
            lblSectionTitleFontSizeDisp.Enabled = True
            lblSectionTitleColorValue.Enabled = True
            chkSectionTitleFontBold.Enabled = True
            chkSectionTitleFontItalic.Enabled = True
            btnDetailDefaultFontSelect.Enabled = True
            btnSectionTitleColor.Enabled = True
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form for a brand-new report. The default-settings box is checked and locked,
    ''' portrait and value-on-next-row are selected, and a "New Section" entry is added to the
    ''' section list.
    ''' </summary>
    Private Sub SetControlStatusAndDefaultValues_ForNewRpt()
        Dim oFont As New cFont
        Dim fontReg As Drawing.Font
        Try
            ' fontReg is read right after this call, so its name and size come from whatever
            ' GetFont supplies.
            oFont.GetFont(fontReg)

            chkSetDefault.Checked = True
            chkSetDefault.Enabled = False
            optPortrait.Checked = True
            optValueOnNextRow.Checked = True
            ' This adds an item but does not select it. cmbSections.Text, which unlocks grid
            ' editing, is left as it was.
            cmbSections.Items.Add("New Section")
            chkSelectSection.Checked = True
            lblSectionTitleFontSizeDisp.Text = CStr(fontReg.Size)
            lblSectionDefaultFont.Text = fontReg.Name
            txtReportType.Focus()

            txtNoOfSections.Enabled = False
            lblNoOfSections.Enabled = False
            lblNoCols.Enabled = False
            txtNoCols.Enabled = False

            'show
            lblSectionSeqNo.Visible = True
            txtSequenceNo.Visible = True
            btnSectionDelete.Visible = True

        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "New Section"
    ''' <summary>
    ''' Allows letters, digits, backspace (code 8) and space (code 32) in the report type. Any other
    ''' key has its KeyChar replaced.
    ''' </summary>
    Private Sub txtReportType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReportType.KeyPress
        If Char.IsLetterOrDigit(e.KeyChar) Then
            'Proceed
        ElseIf ((Asc(e.KeyChar) = 8) Or (Asc(e.KeyChar) = 32)) Then
            'proceed
        Else
            e.KeyChar = CChar("")
        End If
    End Sub

    Private Sub txtReportType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReportType.TextChanged

    End Sub

    Private Sub txtReportType_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtReportType.Validating
        ' Only a new report's type is checked; an empty one skips the check. A failed
        ' ValidateReportType cancels the event, which keeps focus in the box until the message is
        ' dismissed.
        If mbNewReport AndAlso Not txtReportType.Text = "" Then
            If ValidateReportType() Then
                CtrlStatus_MasterTemplateGeneralTab(True)
            Else
                e.Cancel = True
                MessageBox.Show(GetLangString(420), Me.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the user enters the grid's new row. It fills default values only when a section is
    ''' selected.
    ''' </summary>
    Private Sub grdDetails_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles grdDetails.DefaultValuesNeeded
        If Not (cmbSections.Text = "") Then
            SetGridFor_NewReport(e.Row.Index)
            ' Column 0 holds a 1-based row number. For example, row index 2 gets 3.
            grdDetails.Rows.Item(e.Row.Index).Cells(0).Value = e.Row.Index + 1
        End If
    End Sub

    ''' <summary>
    ''' Fills one row with default values, addressing columns by fixed index or by the miCol
    ''' members. The header and detail colours are stored as the cells' BackColor, not as cell
    ''' values.
    ''' </summary>
    Private Sub SetGridFor_NewReport(ByVal iRowIndex As Integer)
        Dim oFont As New cFont
        Dim fontReg As Drawing.Font
        Try
            oFont.GetFont(fontReg)
            With grdDetails
                .Item(3, iRowIndex).Value = True
                .Item(7, iRowIndex).Value = fontReg.Name
                .Item(8, iRowIndex).Value = fontReg.Size
                .Item(5, iRowIndex).Value = GetLangString(273)
                .Item(9, iRowIndex).Value = EnumFontStyle.Regular
                .Item(miColHeadAlign, iRowIndex).Value = Alignments.CenterAlign
                .Item(miColHeadColor, iRowIndex).Style.BackColor = System.Drawing.Color.Black
                .Item(miColDetailFont, iRowIndex).Value = fontReg.Name
                .Item(miColDetailSize, iRowIndex).Value = fontReg.Size
                .Item(miColDetailStyle, iRowIndex).Value = EnumFontStyle.Regular
                .Item(miColDetailAlign, iRowIndex).Value = Alignments.CenterAlign
                .Item(miColDetailColor, iRowIndex).Style.BackColor = System.Drawing.Color.Black
            End With
        Catch ex As System.Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the section controls to their defaults before a new section is entered. Black title
    ''' colour, bold title, default line spacing, page-header position, left alignment and border
    ''' style msAll are set, and the text fields are cleared.
    ''' </summary>
    Private Sub SetSectionDefaultValues()
        Dim oFont As New cFont
        Dim fontReg As Drawing.Font
        Try
            oFont.GetFont(fontReg)
            optValueOnNextRow.Checked = True
            lblSectionDefaultFont.Text = fontReg.Name
            lblSectionTitleFontSizeDisp.Text = CStr(fontReg.Size)
            lblSectionTitleColorValue.BackColor = System.Drawing.Color.Black
            chkSectionTitleFontBold.Checked = True
            cboLineSpacing.Text = msDefault
            txtCustomSpacing.Enabled = False
            cmbPositionOnRpt.Text = msPageHeader
            cboSectionTitleAlign.Text = msLeft
            cboBorderStyle.Text = msAll
            ' The grid's columns are removed before SetGrid, SetColumnWidthForSectionOnNewRow and
            ' the position-on-report helpers run.
            grdDetails.Columns.Clear()
            txtSectionTitle.Text = ""
            txtSequenceNo.Text = ""
            txtNoCols.Text = ""
            txtCustomSpacing.Text = ""
            SetGrid()
            SetColumnWidthForSectionOnNewRow()
            AddPosOnReport(chkPosOnReport)
            FillPosOnReport(EnumPosOnReport.Notset)
        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

End Class
