#Region " Change Log "
'Version 1.0.0.1	    08/31/2007
'Version 1.0.0.2		09/14/2007
'Version 1.0.0.3		09/22/2007
'Version 1.0.0.4	    09/12/2007	    Added validation on Form Save button for Columns.
'***********************************************************************************
'* Version History (SQL Server 2005 Migration)
'***********************************************************************************
'* Version :              v1.0.0.5
'* Date                   Reason
'* 10/04/2007             Code Review Comments
'*                        FxCop warning resolution changes.
'***********************************************************************************
'* Version :              v1.0.0.6
'* Date                   Reason
'* 10/20/2007             Code Review comments
'*                        Updated the code regading chkHeaderRepeatTop
'***********************************************************************************
'* Version :              v1.0.0.7
'* Date                   Reason
'* 02/19/2009             The summarization of report 
'*                        columns is taking place even if the
'*                        "Summarize at:" listbox is disabled
'***********************************************************************************
'* Version            :   v1.0.0.8
'* Date               :   02/26/2009
'* Reason             :   Code review comments
'***********************************************************************************
'* Version            :   v1.0.0.9
'* Date               :   03/27/2009
'* Reason             :   The summarization of columns is taking place even
'*                      if the "Summarize at:" listbox is Disabled. Enable "Summarize at:" listbox
'***********************************************************************************
'* Version            :   v1.0.0.10
'* Date               :   08/15/2012
'* Reason             :   It throwing object reference not set to an 
'                        instance of an object exception.
'***********************************************************************************

#End Region

Imports System.ComponentModel
Imports PriroZo


Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

#Region " Constants "
#End Region

#Region " Member Variables "

#End Region

#Region " Controls "
#End Region

#Region " Private Functions/Subs "

    ''' <summary>
    ''' Copies the form's section-level controls and grid rows into oSection and returns True only
    ''' when it reaches the end; every early exit returns False, and so does any exception, since
    ''' the Boolean default is never changed. The combo and option mappings here are the reverse of
    ''' those in ShowSectionDetails, so a display label changed in one place must be changed in the
    ''' other.
    ''' </summary>
    Private Function SaveSection(ByRef oSection As cSection) As Boolean
        Try
            mbHandleEvent = True                            'Disable the Event handling routine
            Dim bSuccess As Boolean = False
            ' Left as Nothing until a checked position is found; with no positions checked it is
            ' still Nothing when stored, which ShowSectionDetails handles in the Else branch of
            ' its stored-list test.
            Dim saFilters() As mEnumerations.EnumPosOnReport
            Dim i As Integer
            Dim ochkPosOnReports As cPosOnReport

            ' mnSeqNo is filled by txtSequenceNo_Validating or ShowSectionDetails; a value of
            ' zero, such as a typed "0" that passed validation, stops the save here with the same
            ' message the validator shows.
            If mnSeqNo = 0.0F Then
                MessageBox.Show(mGlobal.GetLangString(421), Me.Text)
                Return bSuccess
            End If
            'Save Section Level Data
            oSection.SequenceNo = miSequenceNo
            oSection.SequenceNo = mnSeqNo

            oSection.NewPageBefore = chkNewPage.Checked
            oSection.Visible = chkSelectSection.Checked
            oSection.Name = oSection.Name

            ' Builds the array of checked positions one slot at a time: with three checked items
            ' the array grows to lengths 1, 2 and 3, and each new last slot receives that item's
            ' position.
            For i = 0 To chkPosOnReport.CheckedItems.Count - 1
                If saFilters Is Nothing Then
                    ReDim saFilters(0)
                Else
                    ' ReDim Preserve to an upper bound equal to the current Length adds exactly
                    ' one element and keeps the existing ones.
                    ReDim Preserve saFilters(saFilters.Length)
                End If
                ' Checked items are cPosOnReport objects; only their position value is stored, not
                ' the item itself.
                ochkPosOnReports = chkPosOnReport.CheckedItems.Item(i)
                saFilters(saFilters.Length - 1) = ochkPosOnReports.PosOnReport
            Next

            ' The whole array replaces any earlier list; ShowSectionDetails ticks list items from
            ' this array when the section is shown again.
            oSection.AvailablePositionOnReport = saFilters

            ' Maps the combo's display text back to the enum; text matching none of the labels
            ' leaves the section's existing PositionOnReport unchanged. The same rule holds for
            ' the border, line spacing and alignment blocks below.
            If cmbPositionOnRpt.Text = msNotSet Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.Notset
            ElseIf cmbPositionOnRpt.Text = msPageFooter Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.PageFooter
            ElseIf cmbPositionOnRpt.Text = msPageHeader Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.PageHeader
            ElseIf cmbPositionOnRpt.Text = msReportDetails Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.ReportDetail
            ElseIf cmbPositionOnRpt.Text = msReportFooter Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.ReportFooter
            ElseIf cmbPositionOnRpt.Text = msReportHeader Then
                oSection.PositionOnReport = mEnumerations.EnumPosOnReport.ReportHeader
            End If

            If cboBorderStyle.Text = msAll Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.All
            ElseIf cboBorderStyle.Text = msBelowHeader Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.BelowHeader
            ElseIf cboBorderStyle.Text = msBox Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.Box
            ElseIf cboBorderStyle.Text = msBoxColumns Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.BoxColumns
            ElseIf cboBorderStyle.Text = msBoxRows Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.BoxRows
            ElseIf cboBorderStyle.Text = msColumns Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.Columns
            ElseIf cboBorderStyle.Text = msNone Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.None
            ElseIf cboBorderStyle.Text = msTop Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.Top
            ElseIf cboBorderStyle.Text = msTopBottom Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.TopBottom
            ElseIf cboBorderStyle.Text = msTableHeaderFooter Then
                oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.TableHeaderFooter
            End If

            If cboLineSpacing.Text = msCustom Then
                oSection.LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Custom
            ElseIf cboLineSpacing.Text = msDefault Then
                oSection.LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Default
            ElseIf cboLineSpacing.Text = msDoubleLineSpacing Then
                oSection.LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Double
            ElseIf cboLineSpacing.Text = msHalfLineSpacing Then
                oSection.LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Half
            ElseIf cboLineSpacing.Text = msOneHalfLineSpacing Then
                oSection.LineSpacing = mEnumerations.EnumLineSpacing.Spacing_OneAndHalf
            End If

            ' Val reads the leading number and ignores the rest, so an empty box gives 0 and
            ' "1.5x" gives 1.5; ShowSectionDetails shows a stored 0 as an empty box again.
            oSection.CustomSpacing = Val(txtCustomSpacing.Text)

            If cboSectionTitleAlign.Text = msLeft Then
                oSection.Align = mCommonGlobals.Alignments.LeftAlign
            ElseIf cboSectionTitleAlign.Text = msCenter Then
                oSection.Align = mCommonGlobals.Alignments.CenterAlign
            ElseIf cboSectionTitleAlign.Text = msRight Then
                oSection.Align = mCommonGlobals.Alignments.RightAlign
            End If

            oSection.WrapText = chkColHeaderWrap.Checked

            ' If neither option is checked the section type is left as it was.
            If optValueOnNextRow.Checked Then
                oSection.Type = mEnumerations.EnumSectionType.ValueOnNextRow
            ElseIf optValueOnSameRow.Checked Then
                oSection.Type = mEnumerations.EnumSectionType.ValueOnSameRow
            End If

            'Save Section Titles properties
            oSection.Title.Text = txtSectionTitle.Text
            oSection.Title.Font.Name = lblSectionDefaultFont.Text
            ' The label text is converted implicitly to the font size; ShowSectionDetails writes
            ' the size back into the same label, so the label holds the value that is saved.
            oSection.Title.Font.Size = lblSectionTitleFontSizeDisp.Text
            ' The title colour is carried by the label's back colour, not by any text.
            oSection.Title.Color = lblSectionTitleColorValue.BackColor
            oSection.Title.Font.Bold = chkSectionTitleFontBold.Checked
            oSection.Title.Font.Italic = chkSectionTitleFontItalic.Checked

            'Save Section's Column configuration details (i.e. Save the columns in the Section's Columns Collection)
            'Collection that contains : Column id, Column description,  Column Order, Column Visibility, Column width, Column Format
            'Column Header Details : Header Text, Header font name, header font style, header alignment, header font size, 
            'Column Detail Font name, font style, font color, detail width, detail alignment, 

            Dim i1 As Integer = 0 'Stores the value of Current Grid Row Count
            Dim i2 As Integer = 0 'stores the value of Current Section Column Count
            Dim nGridLastRow As Integer         'stores the Last Row Count of the Datagridview object
            Dim nColumnLastSequence As Integer  'stores the Last Column Sequence Number in Report Setup screen

            ' With no grid rows at all there is nothing to save, and the function returns False
            ' without a message.
            If grdDetails.RowCount < 1 Then
                Return bSuccess
            End If

            'Modified the following code

            If (mbForProgramerUse And mocReport.MasterTemplate) Or mbNewReport Then
                ' In template-programmer mode or for a new report, ShowSectionDetails adds one
                ' extra row and allows user rows, so the last grid row is the blank new-row
                ' placeholder and is skipped: five rows give a last data index of 3. A grid
                ' holding only that placeholder has no columns, which is reported with message
                ' 409.
                If grdDetails.RowCount > 1 Then
                    nGridLastRow = grdDetails.RowCount - 2
                Else
                    MessageBox.Show(mGlobal.GetLangString(409), Me.Text)
                    Return bSuccess
                End If
            Else
                ' In the other modes every grid row holds a column, so the last data index is
                ' RowCount - 1.
                nGridLastRow = grdDetails.RowCount - 1
            End If


            ' nGridLastRow is an index while Count is a count, so this branch runs when the grid
            ' has more data rows than the section has columns. Example: four data rows (last index
            ' 3) and three columns: rows 0 to 2 update existing columns and row 3 adds a new one;
            ' with four rows and four columns, 3 < 4 and the Else branch only updates.
            If nGridLastRow >= oSection.Columns.Count Then
                For i1 = 0 To nGridLastRow
                    ' Rows below the original column count are matched by the ColId in grid cell 0
                    ' against all columns, so a row need not sit at the same position as its
                    ' column.
                    If i1 < oSection.Columns.Count Then
                        For i2 = 0 To oSection.Columns.Count - 1
                            If oSection.Columns(i2).ColId = grdDetails.Item(0, i1).Value Then
                                'Save Columns Info
                                SaveColumn(oSection.Columns(i2), i1)
                            End If
                        Next

                    Else
                        ' Each Add raises Columns.Count by one as i1 rises by one, so every later
                        ' row also lands here and is appended once, marked NEW_RCD.
                        Dim oColumn As New cColumn
                        SaveColumn(oColumn, i1)
                        oColumn.Status = mCommonGlobals.ModifyStatus.NEW_RCD
                        oSection.Columns.Add(oColumn)
                    End If
                Next
            Else
                ' Each existing column is looked up among the data rows by ColId; a column with no
                ' matching row keeps its current values, and a row with no matching column is
                ' ignored.
                For nColumnLastSequence = 0 To oSection.Columns.Count - 1
                    For i1 = 0 To nGridLastRow
                        If oSection.Columns(nColumnLastSequence).ColId = grdDetails.Item(0, i1).Value Then
                            'Save Columns Info
                            SaveColumn(oSection.Columns(nColumnLastSequence), i1)
                        End If
                    Next
                Next
            End If

            bSuccess = True
            Return bSuccess

        Catch err As Exception
            ' After the exception is handled the function returns False, the Boolean default, so
            ' the caller treats the save as failed.
            moException.HandleException(err)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when any section in the report already has exactly this name, and True
    ''' otherwise, including when the report has no sections; an exception keeps whatever result was
    ''' set before it.
    ''' </summary>
    Private Function ValidateSectionName(ByVal sSectionName As String) As Boolean
        ValidateSectionName = True
        Dim nIndex As Integer
        Try
            For nIndex = 0 To mocReport.Sections.Count - 1
                If mocReport.Sections(nIndex).Name = sSectionName Then
                    ValidateSectionName = False
                    Exit For
                End If
            Next
        Catch err As Exception
            moException.HandleException(err)
        End Try
    End Function

    ''' <summary>
    ''' Checks every section before the report is accepted: each must have at least one column and
    ''' pass its own ValidateSection. The first failure shows message 409 and ends the loop with
    ''' False; a report with no sections shows message 415 and returns False.
    ''' </summary>
    Private Function ValidateReportData() As Boolean
        ValidateReportData = True
        Try
            Dim nSectionIndex As Integer
            If mocReport.Sections.Count > 0 Then
                For nSectionIndex = 0 To mocReport.Sections.Count - 1
                    If mocReport.Sections(nSectionIndex).Columns.Count > 0 Then
                        ' The empty Then branch means a passing section simply lets the loop
                        ' continue.
                        If mocReport.Sections(nSectionIndex).ValidateSection Then
                        Else
                            MessageBox.Show(mGlobal.GetLangString(409), Me.Text)
                            ValidateReportData = False
                            Exit For
                        End If
                    Else
                        MessageBox.Show(mGlobal.GetLangString(409), Me.Text)
                        ValidateReportData = False
                        Exit For
                    End If

                Next
            Else
                ValidateReportData = False
                MessageBox.Show(mGlobal.GetLangString(415), Me.Text)
            End If

        Catch err As Exception
            ' An exception leaves the result set so far, which is True unless a failing section
            ' was already found.
            moException.HandleException(err)
        End Try

    End Function

    ''' <summary>
    ''' An empty box or text that is no number cancels validation, so focus stays in the box and
    ''' mnSeqNo keeps its previous value. A number is converted to Single.
    ''' </summary>
    Private Sub txtSequenceNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSequenceNo.Validating
        ' Mono validates hidden controls too when the form closes; a hidden box is never left.
        If Not txtSequenceNo.Visible Then Exit Sub
        ' AndAlso stops at an empty box before IsNumeric is asked; text such as "2.5" passes and
        ' becomes the new value.
        If txtSequenceNo.Text <> "" AndAlso Microsoft.VisualBasic.IsNumeric(txtSequenceNo.Text) Then
            ' The text is converted implicitly to Single; "0" passes here but is refused later by
            ' SaveSection's zero check.
            mnSeqNo = txtSequenceNo.Text
        Else
            e.Cancel = True
            MessageBox.Show(mGlobal.GetLangString(421), Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when miIndex is above zero and below the section count; for three
    ''' sections, miIndex 2 gives True, while 0 or 3 leave the default False. Both tests are always
    ''' evaluated because And does not short-circuit.
    ''' </summary>
    Private Function CheckForExistingSection() As Boolean
        Try
            If miIndex > 0 And miIndex < mocReport.Sections.Count Then
                CheckForExistingSection = True
            End If
        Catch oErr As Exception
            moException.HandleException(oErr)
        End Try
    End Function

    ''' <summary>
    ''' Loads section iSectionIndex into the form's controls and grid, the reverse of SaveSection,
    ''' so that a later save writes back what is shown. An index outside the section collection
    ''' raises an exception that is handled below, leaving the controls partly filled.
    ''' </summary>
    Private Sub ShowSectionDetails(ByVal iSectionIndex As Integer)
        Try
            ' Set first so that SaveSection's zero check sees the loaded sequence number even in
            ' modes where the box is not refreshed.
            mnSeqNo = mocReport.Sections.Item(iSectionIndex).SequenceNo
            Dim nRow As Integer
            Dim RowLength As Integer

            ' Only in template-programmer mode is the box filled and locked; in other modes its
            ' text is left as it was.
            If mocReport.MasterTemplate And mbForProgramerUse Then
                txtSequenceNo.ReadOnly = True
                txtSequenceNo.Text = mnSeqNo
            End If

            chkNewPage.Checked = mocReport.Sections.Item(iSectionIndex).NewPageBefore
            chkSelectSection.Checked = mocReport.Sections.Item(iSectionIndex).Visible
            'PositionOnRpt
            AddPosOnReport(chkPosOnReport)
            ' A stored list holds the section's allowed positions: each stored position ticks the
            ' first list item with the same value.
            If mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport IsNot Nothing Then
                For nRow = 0 To mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport.Length - 1
                    For Each i As cPosOnReport In chkPosOnReport.Items
                        If i.PosOnReport = mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport(nRow) Then
                            chkPosOnReport.SetItemChecked(chkPosOnReport.Items.IndexOf(i), True)
                            Exit For
                        End If
                    Next
                Next
                FillPosOnReport(mEnumerations.EnumPosOnReport.Notset)
                ' For a non-template report the position combo is enabled only when more than one
                ' position is allowed; with one or none it is disabled.
                If mocReport.MasterTemplate = False Then
                    If mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport.Length > 1 Then
                        cmbPositionOnRpt.Enabled = True
                    Else
                        cmbPositionOnRpt.Enabled = False
                    End If
                End If
            Else
                ' With no stored list, programmer mode ticks the single item matching the
                ' section's current position and keeps the combo enabled; other modes refill the
                ' combo and lock it.
                If mbForProgramerUse Then
                    Dim i As mEnumerations.EnumPosOnReport
                    i = mocReport.Sections.Item(iSectionIndex).PositionOnReport
                    For Each c As cPosOnReport In chkPosOnReport.Items
                        If c.PosOnReport = i Then
                            chkPosOnReport.SetItemChecked(chkPosOnReport.Items.IndexOf(c), True)
                            Exit For
                        End If
                    Next
                    FillPosOnReport(mEnumerations.EnumPosOnReport.Notset)
                    cmbPositionOnRpt.Enabled = True
                Else
                    AddPosOnReport(Me.cmbPositionOnRpt)
                    cmbPositionOnRpt.Enabled = False
                End If
            End If

            ' Sets the display text for each position value; a value matching none of these leaves
            ' the combo text unchanged, as in the border, spacing and alignment blocks below.
            If mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.Notset Then
                cmbPositionOnRpt.Text = msNotSet
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.PageFooter Then
                cmbPositionOnRpt.Text = msPageFooter
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.PageHeader Then
                cmbPositionOnRpt.Text = msPageHeader
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.ReportDetail Then
                cmbPositionOnRpt.Text = msReportDetails
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.ReportFooter Then
                cmbPositionOnRpt.Text = msReportFooter
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = mEnumerations.EnumPosOnReport.ReportHeader Then
                cmbPositionOnRpt.Text = msReportHeader
            End If

            ' The column count is shown as text in the read-only summary box.
            txtNoCols.Text = mocReport.Sections.Item(iSectionIndex).Columns.Count

            If mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.All Then
                cboBorderStyle.Text = msAll
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.BelowHeader Then
                cboBorderStyle.Text = msBelowHeader
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.Box Then
                cboBorderStyle.Text = msBox
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.BoxColumns Then
                cboBorderStyle.Text = msBoxColumns
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.BoxRows Then
                cboBorderStyle.Text = msBoxRows
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.Columns Then
                cboBorderStyle.Text = msColumns
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.None Then
                cboBorderStyle.Text = msNone
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.Top Then
                cboBorderStyle.Text = msTop
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.TopBottom Then
                cboBorderStyle.Text = msTopBottom
            ElseIf mocReport.Sections.Item(iSectionIndex).BorderStyle = mEnumerations.EnumTableBorderStyle.TableHeaderFooter Then
                cboBorderStyle.Text = msTableHeaderFooter
            End If

            If mocReport.Sections.Item(iSectionIndex).LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Custom Then
                cboLineSpacing.Text = msCustom
            ElseIf mocReport.Sections.Item(iSectionIndex).LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Default Then
                cboLineSpacing.Text = msDefault
            ElseIf mocReport.Sections.Item(iSectionIndex).LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Double Then
                cboLineSpacing.Text = msDoubleLineSpacing
            ElseIf mocReport.Sections.Item(iSectionIndex).LineSpacing = mEnumerations.EnumLineSpacing.Spacing_Half Then
                cboLineSpacing.Text = msHalfLineSpacing
            ElseIf mocReport.Sections.Item(iSectionIndex).LineSpacing = mEnumerations.EnumLineSpacing.Spacing_OneAndHalf Then
                cboLineSpacing.Text = msOneHalfLineSpacing
            End If

            ' A zero custom spacing empties the box, so an unset value is not shown as "0" and the
            ' box never keeps an earlier section's spacing.
            If mocReport.Sections.Item(iSectionIndex).CustomSpacing <> 0 Then
                txtCustomSpacing.Text = mocReport.Sections.Item(iSectionIndex).CustomSpacing
            Else
                txtCustomSpacing.Text = ""
            End If

            If mocReport.Sections.Item(iSectionIndex).Align = mCommonGlobals.Alignments.LeftAlign Then
                cboSectionTitleAlign.Text = msLeft
            ElseIf mocReport.Sections.Item(iSectionIndex).Align = mCommonGlobals.Alignments.CenterAlign Then
                cboSectionTitleAlign.Text = msCenter
            ElseIf mocReport.Sections.Item(iSectionIndex).Align = mCommonGlobals.Alignments.RightAlign Then
                cboSectionTitleAlign.Text = msRight
            End If

            chkColHeaderWrap.Checked = mocReport.Sections.Item(iSectionIndex).WrapText

            If mocReport.Sections.Item(iSectionIndex).Type = mEnumerations.EnumSectionType.ValueOnNextRow Then
                optValueOnNextRow.Checked = True
            ElseIf mocReport.Sections.Item(iSectionIndex).Type = mEnumerations.EnumSectionType.ValueOnSameRow Then
                optValueOnSameRow.Checked = True
            End If

            'Shows Section Titles Details
            txtSectionTitle.Text = mocReport.Sections.Item(iSectionIndex).Title.Text
            lblSectionDefaultFont.Text = mocReport.Sections.Item(iSectionIndex).Title.Font.Name
            lblSectionTitleFontSizeDisp.Text = mocReport.Sections.Item(iSectionIndex).Title.Font.Size
            lblSectionTitleColorValue.BackColor = mocReport.Sections.Item(iSectionIndex).Title.Color
            chkSectionTitleFontBold.Checked = mocReport.Sections.Item(iSectionIndex).Title.Font.Bold
            chkSectionTitleFontItalic.Checked = mocReport.Sections.Item(iSectionIndex).Title.Font.Italic

            'Show Section's Column details START ***********************************************
            'First Clear all previous values of the grid rows
            'in a newly added column scenario this code is necessary
            'a newly added column by default set's a row, we have to reset the row counter value in such cases
            RowLength = 0
            ' Clearing first drops rows left from the previously shown section before the new row
            ' count is set.
            grdDetails.Rows.Clear()
            grdDetails.Refresh()
            ' VB gives And higher precedence than Or, so this reads (MasterTemplate And programmer
            ' use) Or new report, the same test SaveSection uses to decide whether the last row is
            ' a placeholder.
            If mocReport.MasterTemplate And mbForProgramerUse Or mbNewReport Then
                ' One extra row beyond the columns serves as the new-row placeholder: four columns
                ' give five rows, and SaveSection stops at index 3.
                grdDetails.RowCount = mocReport.Sections.Item(iSectionIndex).Columns.Count + 1
                grdDetails.AllowUserToAddRows = True
            Else
                ' Without the placeholder each grid row maps to exactly one column.
                grdDetails.RowCount = mocReport.Sections.Item(iSectionIndex).Columns.Count
            End If

            'Column Summary Details
            For RowLength = 0 To mocReport.Sections.Item(iSectionIndex).Columns.Count - 1
                'The Grid Sequence is as as follows:
                'Column Id, Column Name, Order, Visible, Width, Format, Header Details, Detail Button, 


                'Column Id, Column Name
                grdDetails.Item(0, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).ColId
                ' Cell 0 holds the ColId that SaveSection uses to match rows back to columns;
                ' cells 0 to 9 use fixed indexes and the remaining cells use the mi* index fields,
                ' which must agree with SaveColumn.
                grdDetails.Item(1, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).Description
                'Col Order

                If mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).OrderNo = 0 Then
                    ' An order number of zero is shown as an empty cell rather than "0".
                    grdDetails.Item(2, RowLength).Value = ""
                Else
                    grdDetails.Item(2, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).OrderNo
                End If

                'Col Visibility
                grdDetails.Item(3, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).Visible
                'Col Width
                grdDetails.Item(4, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).Width
                'Col Format
                grdDetails.Item(5, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).ColumnFormat

                'Shows Column Header Details

                grdDetails.Item(6, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).HeaderText    'Header Text    
                grdDetails.Item(7, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).HeaderFont.Name    'header font name
                grdDetails.Item(8, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).HeaderFont.Size    'header font size
                ' GetStyleString turns the bold and italic flags into the single text shown in the
                ' style cell; the detail style below is built the same way.
                grdDetails.Item(9, RowLength).Value = GetStyleString(mocReport.Sections.Item(iSectionIndex).Columns(RowLength).HeaderFont.Bold, mocReport.Sections.Item(iSectionIndex).Columns(RowLength).HeaderFont.Italic) 'header font-style
                grdDetails.Item(miColHeadAlign, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).HeaderAlignment    'header align

                ' ToArgb is zero only when all four channels, alpha included, are zero, as for
                ' Color.Empty; such a colour is shown as opaque black so the cell is not left
                ' invisible.
                If mocReport.Sections.Item(iSectionIndex).Columns(RowLength).HeaderFontColor.ToArgb = 0 Then
                    grdDetails.Rows(RowLength).Cells(miColHeadColor).Style.BackColor = Color.Black
                Else
                    grdDetails.Rows(RowLength).Cells(miColHeadColor).Style.BackColor = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).HeaderFontColor
                End If

                'Shows Column Detail Details
                grdDetails.Item(miColDetailFont, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailFont.Name 'Fontname
                grdDetails.Item(miColDetailSize, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailFont.Size 'fontsize
                grdDetails.Item(miColDetailStyle, RowLength).Value = GetStyleString(mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailFont.Bold, mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailFont.Italic) 'fontstyle
                grdDetails.Item(miColDetailAlign, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailAlignment 'align

                ' Same substitution for the detail font colour.
                If mocReport.Sections.Item(iSectionIndex).Columns(RowLength).DetailFontColor.ToArgb = 0 Then
                    grdDetails.Rows(RowLength).Cells(miColDetailColor).Style.BackColor = Color.Black
                Else
                    grdDetails.Rows(RowLength).Cells(miColDetailColor).Style.BackColor = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailFontColor   'fontcolor
                End If

                grdDetails.Item(miColDetailWidth, RowLength).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(RowLength).DetailWidth 'Width

            Next
            'Show Section's Column details END *************************************************

        Catch err As Exception
            ' Any failure while filling the form is handled here, and controls already set keep
            ' their new values.
            moException.HandleException(err)
        End Try
    End Sub
#End Region

End Class
