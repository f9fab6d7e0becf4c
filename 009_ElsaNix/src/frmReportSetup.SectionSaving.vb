' Moves one report section between the report model and this setup form's controls, and checks
' report data before it is stored. ShowSectionDetails copies a section from mocReport.Sections
' into check boxes, combos, labels and the grdDetails grid. SaveSection reads the same controls
' back into a cSection: it matches grid rows to columns by the ColId in grid column 0 and appends
' extra rows as new columns. Both directions share the pairs of ms strings and enum values, the
' mnSeqNo field, and the rule that an editable grid carries one extra new-row line.
' ValidateReportType asks the database whether a report type is taken, while ValidateSectionName,
' ValidateReportData and CheckForExistingSection check the report held in memory.
Imports PriroZo

Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Validates reporttype before saving the record. 
    ''' If report type already exists then restrict the user.
    ''' </summary>
    ''' <returns>True if report is not exist. Otherwise return false.</returns>
    Private Function ValidateReportType() As Boolean

        Dim moGlobal As New PriroZo.cGlobalGen
        Dim oDB As PriroZo.cDatabase
        Dim sQuery As String
        Dim bReportTypeValidation As Boolean
        Try
            bReportTypeValidation = True
            oDB = New PriroZo.cDatabase
            oDB.DatabaseType = cReport.Database.DatabaseType
            oDB.MDBPath = cReport.Database.MDBPath
            ' The trimmed type text is quoted by QuotedString before it is joined into the SQL,
            ' and the query counts the report names that already use that type.
            sQuery = "SELECT count(ReportType) FROM tblReportName" & " WHERE ReportType = " & moGlobal.QuotedString(Me.txtReportType.Text.Trim, False)

            ' If the connection does not open, no check runs and True is returned as set above; an
            ' exception goes to moException and also returns the value held at that point.
            If oDB.OpenConnection = True Then
                ' ExecuteScalar yields the count, so any existing row, for example a count of 1,
                ' marks the type as taken and returns False.
                If oDB.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sQuery) > 0 Then
                    bReportTypeValidation = False
                End If
                oDB.CloseConnection()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return bReportTypeValidation
    End Function ' Validates reporttype before saving the record.

    ''' <summary>
    ''' Saves the section.
    ''' </summary>
    ''' <param name="oSection">The o section.</param>
    Private Function SaveSection(ByRef oSection As cSection) As Boolean
        Dim bRetVal As Boolean
        Dim manArPosOnReport() As mEnumerations.EnumPosOnReport
        Dim miCnt As Integer
        Dim moPosOnRpt As cPosOnReport
        Dim ocolumn As cColumn
        Dim lnRowCount As Integer
        Dim lnRowIndex As Integer
        Try
            mbHandleEvent = True
            bRetVal = False

            ' A sequence number of 0 stops the save before anything is written to oSection, and
            ' False is returned; mnSeqNo comes from txtSequenceNo_Validating or from
            ' ShowSectionDetails.
            If mnSeqNo = 0 Then
                MessageBox.Show(mGlobal.GetLangString(421), Me.Text)
                Exit Function
            End If
            oSection.SequenceNo = miSequenceNo
            oSection.SequenceNo = mnSeqNo
            oSection.NewPageBefore = chkNewPage.Checked
            oSection.Visible = chkSelectSection.Checked
            oSection.Name = oSection.Name
            ' Builds the array from the ticked items of chkPosOnReport, one slot per item: ReDim
            ' Preserve to Length makes the new upper bound equal the old length, so with two
            ' ticked items the array grows from size 1 to size 2 and each value lands in the last
            ' slot.
            For miCnt = 0 To chkPosOnReport.CheckedItems.Count - 1

                If Not manArPosOnReport Is Nothing Then
                    ReDim Preserve manArPosOnReport(manArPosOnReport.Length)
                Else
                    ReDim manArPosOnReport(0)
                End If

                moPosOnRpt = chkPosOnReport.CheckedItems(miCnt)
                manArPosOnReport(manArPosOnReport.Length - 1) = moPosOnRpt.PosOnReport

            Next
            ' With nothing ticked the array is still Nothing, and for a Nothing array
            ' ShowSectionDetails takes the branch that uses the single PositionOnReport.
            oSection.AvailablePositionOnReport = manArPosOnReport

            ' Each combo's text is turned back into an enum by comparing it with the same ms
            ' strings that ShowSectionDetails writes; a text that matches none of them leaves the
            ' section's existing value unchanged.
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

            ' Ten border styles are mapped here and again in ShowSectionDetails, so a new style
            ' needs a branch in both places.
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

            oSection.CustomSpacing = moGlobalGen.CSng1(txtCustomSpacing.Text)

            If cboSectionTitleAlign.Text = msLeft Then
                oSection.Align = mCommonGlobals.Alignments.LeftAlign
            ElseIf cboSectionTitleAlign.Text = msCenter Then
                oSection.Align = mCommonGlobals.Alignments.CenterAlign
            ElseIf cboSectionTitleAlign.Text = msRight Then
                oSection.Align = mCommonGlobals.Alignments.RightAlign
            End If

            oSection.WrapText = chkColHeaderWrap.Checked

            ' If neither option button is checked, Type keeps its previous value.
            If optValueOnNextRow.Checked = True Then
                oSection.Type = mEnumerations.EnumSectionType.ValueOnNextRow
            ElseIf optValueOnSameRow.Checked = True Then
                oSection.Type = mEnumerations.EnumSectionType.ValueOnSameRow
            End If

            oSection.Title.Text = txtSectionTitle.Text
            ' Font name, size and colour are read from display labels that ShowSectionDetails
            ' fills; the size makes a round trip through label text and CInt1, and the colour is
            ' read from the swatch label's BackColor rather than from any text.
            oSection.Title.Font.Name = lblSectionDefaultFont.Text
            oSection.Title.Font.Size = moGlobalGen.CInt1(lblSectionTitleFontSizeDisp.Text)
            oSection.Title.Color = lblSectionTitleColorValue.BackColor
            oSection.Title.Font.Bold = chkSectionTitleFontBold.Checked
            oSection.Title.Font.Italic = chkSectionTitleFontItalic.Checked

            lnRowIndex = 0
            ' When the grid is empty but sections exist and the combo shows no selected text, the
            ' first section is selected.
            If (grdDetails.RowCount < 1 AndAlso cmbSections.Items.Count > 0) Then
                If cmbSections.SelectedText IsNot Nothing AndAlso cmbSections.SelectedText = "" Then
                    cmbSections.SelectedIndex = 0
                End If
            End If

            ' The row count is checked again after that selection, and an empty grid ends the save
            ' with False before any column is touched.
            If grdDetails.RowCount < 1 Then Exit Function

            ' In programmer master-template mode or for a new report, ShowSectionDetails turns on
            ' AllowUserToAddRows, so the last grid row is the blank new-row line and RowCount - 2
            ' is the index of the last real row. Example: a section with 4 columns shows 5 rows,
            ' giving 3. Fewer than two rows means there is no real row, so message 409 is shown
            ' and False returned. In other modes RowCount - 1 is the last index.
            If (mbForProgramerUse And mocReport.MasterTemplate) Or mbNewReport = True Then
                If grdDetails.RowCount > 1 Then
                    lnRowCount = grdDetails.RowCount - 2
                Else
                    MessageBox.Show(mGlobal.GetLangString(409), Me.Text)
                    Exit Function
                End If
            Else
                lnRowCount = grdDetails.RowCount - 1
            End If

            ' lnRowCount >= Columns.Count means the grid holds more rows than the section has
            ' columns. Example: with 3 columns and rows 0 to 4, rows 0 to 2 are matched to
            ' existing columns and rows 3 and 4 become new columns.
            If lnRowCount >= oSection.Columns.Count Then
                For lnRowIndex = 0 To lnRowCount

                    ' Rows inside the old column range are matched by the ColId in grid column 0,
                    ' not by position; a row whose ColId matches no column is not saved.
                    If lnRowIndex < oSection.Columns.Count Then
                        For miCnt = 0 To oSection.Columns.Count - 1

                            If oSection.Columns(miCnt).ColId = grdDetails(0, lnRowIndex).Value Then
                                SaveColumn(oSection.Columns(miCnt), lnRowIndex)
                            End If

                        Next
                    Else
                        ocolumn = New cColumn
                        SaveColumn(ocolumn, lnRowIndex)
                        ' Status is set after SaveColumn, so NEW_RCD is the status the new column
                        ' ends with.
                        ocolumn.Status = mCommonGlobals.ModifyStatus.NEW_RCD
                        oSection.Columns.Add(ocolumn)
                    End If
                Next
            Else
                ' Here the grid has no more rows than the section has columns, so nothing is
                ' added: each column searches the rows for its ColId, and a column with no
                ' matching row keeps its old values and stays in the section.
                For miCnt = 0 To oSection.Columns.Count - 1

                    For lnRowIndex = 0 To lnRowCount

                        If oSection.Columns(miCnt).ColId = grdDetails(0, lnRowIndex).Value Then
                            SaveColumn(oSection.Columns(miCnt), lnRowIndex)
                        End If

                    Next

                Next

            End If

            ' Reached only when no early exit was taken, so True means the controls were copied
            ' into oSection.
            bRetVal = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function


    Private Function ValidateSectionName(ByVal sSectionName As String) As Boolean

        Dim bSectionAvailable As Boolean = False
        Dim iCnt As Integer
        Try

            ' Returns False as soon as any existing section has exactly the given name, and True
            ' if none does or the collection is empty.
            ValidateSectionName = True

            For iCnt = 0 To mocReport.Sections.Count - 1

                If Me.mocReport.Sections(iCnt).Name = sSectionName Then
                    ValidateSectionName = False
                    Exit For
                End If

            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    Private Function ValidateReportData() As Boolean

        Dim i As Integer
        Dim bColWidthValidation As Boolean = False
        Dim sMessage As String = ""
        Dim lnCount As Integer
        Try
            ' Starts as True and is set to False by the first failing section; checking stops
            ' there, so only one message is shown.
            ValidateReportData = True
            ' A report without sections fails with message 415.
            If mocReport.Sections.Count > 0 Then

                For i = 0 To mocReport.Sections.Count - 1

                    ' A section with no columns fails with message 409, the same text SaveSection
                    ' shows when the grid has no real row.
                    If mocReport.Sections(i).Columns.Count > 0 Then

                        ' ValidateSection is the section's own check; when it fails, its ErrorMsg
                        ' is shown as it is.
                        If mocReport.Sections.Item(i).ValidateSection Then

                            For lnCount = 0 To mocReport.Sections(i).Columns.Count - 1


                                ' For ValueOnNextRow the column width alone must fit the available
                                ' page width; for other types the width plus DetailWidth must fit.
                                ' Example: width 80 and DetailWidth 60 against 120 pass on the
                                ' next row but fail on the same row, since 140 > 120.
                                If mocReport.Sections(i).Type = mEnumerations.EnumSectionType.ValueOnNextRow Then

                                    If mocReport.Sections(i).Columns(lnCount).Width > mocReport.PageSettings.AvailablePageWidth Then
                                        ValidateReportData = False
                                        ' Selecting index i relies on cmbSections listing the
                                        ' sections in the same order as mocReport.Sections.
                                        cmbSections.SelectedIndex = i
                                        bColWidthValidation = True

                                    End If
                                Else

                                    If (mocReport.Sections(i).Columns(lnCount).Width + mocReport.Sections(i).Columns(lnCount).DetailWidth) > mocReport.PageSettings.AvailablePageWidth Then
                                        ValidateReportData = False
                                        cmbSections.SelectedIndex = i
                                        bColWidthValidation = True

                                    End If
                                End If

                                If bColWidthValidation Then

                                    ' The message names the section and the available page width,
                                    ' built from language strings 339, 340 and 337.
                                    sMessage = mGlobal.GetLangString(339) & " '" & mocReport.Sections(i).Name & "' " & mGlobal.GetLangString(340) & " '" & mocReport.PageSettings.AvailablePageWidth & "'"
                                    sMessage = sMessage & ControlChars.NewLine & mGlobal.GetLangString(337) & " '" & mocReport.Sections(i).Name
                                    MessageBox.Show(sMessage)
                                    ' Exit For leaves only the column loop; the flag check below
                                    ' then leaves the section loop.
                                    Exit For
                                End If

                            Next

                        Else
                            MessageBox.Show(mocReport.Sections(i).ErrorMsg, Me.Text)
                            ValidateReportData = False
                            Exit For
                        End If
                    Else
                        MessageBox.Show(mGlobal.GetLangString(409), Me.Text)
                        ValidateReportData = False
                        Exit For
                    End If

                    If bColWidthValidation Then
                        Exit For
                    End If

                Next
            Else
                ValidateReportData = False
                MessageBox.Show(mGlobal.GetLangString(415), Me.Text)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Function ' Validates data before saving

    Private Sub txtSequenceNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSequenceNo.Validating

        ' Cancelling keeps focus in the box until a value is entered. SaveSection rejects a zero
        ' value separately. Mono validates hidden controls too when the form closes; a hidden box
        ' is never left.
        If Not txtSequenceNo.Visible Then Exit Sub
        ' Empty or non-numeric text cancels; numeric text, 0 included, is converted with CSng and
        ' kept in mnSeqNo, which SaveSection writes to the section.
        If Me.txtSequenceNo.Text <> "" AndAlso Microsoft.VisualBasic.IsNumeric(txtSequenceNo.Text) Then
            mnSeqNo = CSng(txtSequenceNo.Text)
        Else
            e.Cancel = True
            ' The prompt uses string 421, the same text SaveSection shows for a zero sequence
            ' number.
            MessageBox.Show(mGlobal.GetLangString(421), Me.Text)
        End If

    End Sub

    Private Function CheckForExistingSection() As Boolean
        Try
            ' Gives True only for miIndex from 1 to Count - 1; index 0 and any index out of range
            ' leave the default False. Example with 3 sections: 1 and 2 give True, while 0 and 3
            ' give False.
            If miIndex > 0 And miIndex < mocReport.Sections.Count Then
                CheckForExistingSection = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    Private Sub ShowSectionDetails(ByVal iSectionIndex As Integer)

        Dim iCntr As Integer
        Dim moPosOnRpt As cPosOnReport
        Dim enumPosOnRpt As mEnumerations.EnumPosOnReport
        Dim moPosOnSelectRpt As cPosOnReport
        Dim miRowCount As Integer

        Try

            ' mnSeqNo is taken from the section, so a later SaveSection writes the same number
            ' back unless txtSequenceNo changes it.
            mnSeqNo = mocReport.Sections.Item(iSectionIndex).SequenceNo

            ' The sequence box is filled and made read-only only in programmer master-template
            ' mode; in other modes its text is not changed here.
            If mocReport.MasterTemplate = True And mbForProgramerUse = True Then
                txtSequenceNo.ReadOnly = True
                txtSequenceNo.Text = mnSeqNo
            End If

            chkNewPage.Checked = mocReport.Sections.Item(iSectionIndex).NewPageBefore
            chkSelectSection.Checked = mocReport.Sections.Item(iSectionIndex).Visible


            ' This runs first because the loops below tick entries by walking
            ' chkPosOnReport.Items.
            AddPosOnReport(chkPosOnReport)

            If Not IsNothing(mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport) Then

                ' Each stored position ticks the first list item that has that PosOnReport value;
                ' a value with no item is skipped.
                For iCntr = 0 To mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport.Length - 1

                    For Each moPosOnRpt In chkPosOnReport.Items

                        If moPosOnRpt.PosOnReport = mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport(iCntr) Then
                            chkPosOnReport.SetItemChecked(chkPosOnReport.Items.IndexOf(moPosOnRpt), True)
                            Exit For
                        End If
                    Next
                Next
                FillPosOnReport(EnumPosOnReport.Notset)

                ' Outside a master template the position combo is enabled only when more than one
                ' position is available; for a master template its enabled state is left as it
                ' was.
                If mocReport.MasterTemplate = False Then
                    If (mocReport.Sections.Item(iSectionIndex).AvailablePositionOnReport.Length > 1) Then
                        cmbPositionOnRpt.Enabled = True
                    Else
                        cmbPositionOnRpt.Enabled = False
                    End If

                End If
            Else

                ' A Nothing array is what SaveSection stores when no position was ticked. In
                ' programmer mode the section's single PositionOnReport is ticked and the combo
                ' enabled; otherwise AddPosOnReport runs on the combo instead and the combo is
                ' disabled.
                If mbForProgramerUse Then
                    enumPosOnRpt = mocReport.Sections.Item(iSectionIndex).PositionOnReport
                    For Each moPosOnSelectRpt In chkPosOnReport.Items
                        If moPosOnSelectRpt.PosOnReport = enumPosOnRpt Then
                            chkPosOnReport.SetItemChecked(chkPosOnReport.Items.IndexOf(moPosOnSelectRpt), True)
                            Exit For
                        End If
                    Next
                    FillPosOnReport(EnumPosOnReport.Notset)
                    cmbPositionOnRpt.Enabled = True

                Else
                    AddPosOnReport(cmbPositionOnRpt)
                    cmbPositionOnRpt.Enabled = False
                End If

            End If

            ' These enum-to-text branches are the reverse of the ones in SaveSection; the two
            ' lists must stay in step, or a value will not survive a load and save.
            If mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.Notset Then
                cmbPositionOnRpt.Text = msNotSet
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.PageFooter Then
                cmbPositionOnRpt.Text = msPageFooter
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.PageHeader Then
                cmbPositionOnRpt.Text = msPageHeader
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.ReportDetail Then
                cmbPositionOnRpt.Text = msReportDetails
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.ReportFooter Then
                cmbPositionOnRpt.Text = msReportFooter
            ElseIf mocReport.Sections.Item(iSectionIndex).PositionOnReport = EnumPosOnReport.ReportHeader Then
                cmbPositionOnRpt.Text = msReportHeader
            End If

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

            ' A zero spacing empties the box, which SaveSection writes back as 0, so the box never
            ' keeps an earlier section's spacing.
            If mocReport.Sections.Item(iSectionIndex).CustomSpacing <> 0 Then txtCustomSpacing.Text = mocReport.Sections.Item(iSectionIndex).CustomSpacing Else txtCustomSpacing.Text = ""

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

            txtSectionTitle.Text = mocReport.Sections.Item(iSectionIndex).Title.Text
            lblSectionDefaultFont.Text = mocReport.Sections.Item(iSectionIndex).Title.Font.Name
            lblSectionTitleFontSizeDisp.Text = mocReport.Sections.Item(iSectionIndex).Title.Font.Size
            lblSectionTitleColorValue.BackColor = mocReport.Sections.Item(iSectionIndex).Title.Color
            chkSectionTitleFontBold.Checked = mocReport.Sections.Item(iSectionIndex).Title.Font.Bold
            chkSectionTitleFontItalic.Checked = mocReport.Sections.Item(iSectionIndex).Title.Font.Italic

            miRowCount = 0

            ' Rows are cleared before RowCount is set, so no row from the previous section
            ' remains.
            grdDetails.Rows.Clear()
            grdDetails.Refresh()
            ' Comparisons bind tighter than And and Or, so this reads as (MasterTemplate And
            ' mbForProgramerUse) Or mbNewReport, the same test SaveSection uses. The extra row and
            ' AllowUserToAddRows set here are why SaveSection subtracts 2.
            If mocReport.MasterTemplate And mbForProgramerUse = True Or mbNewReport = True Then
                grdDetails.RowCount = mocReport.Sections.Item(iSectionIndex).Columns.Count + 1
                grdDetails.AllowUserToAddRows = True
            Else
                grdDetails.RowCount = mocReport.Sections.Item(iSectionIndex).Columns.Count
            End If
            For miRowCount = 0 To mocReport.Sections.Item(iSectionIndex).Columns.Count - 1

                ' Column 0 holds ColId, the key SaveSection uses to find each column again.
                grdDetails.Item(0, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).ColId
                grdDetails.Item(1, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).Description

                ' An OrderNo of 0 is shown as an empty cell.
                If mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).OrderNo = 0 Then
                    grdDetails.Item(2, miRowCount).Value = ""
                Else
                    grdDetails.Item(2, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).OrderNo
                End If

                grdDetails.Item(3, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).Visible
                grdDetails.Item(4, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).Width
                grdDetails.Item(5, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).ColumnFormat
                grdDetails.Item(6, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderText
                grdDetails.Item(7, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFont.Name

                grdDetails.Item(8, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFont.Size
                ' Bold and italic are joined into one text by GetStyleString.
                grdDetails.Item(9, miRowCount).Value = GetStyleString(mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFont.Bold, mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFont.Italic)
                grdDetails.Item(miColHeadAlign, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderAlignment

                ' A colour whose ToArgb is 0, such as Color.Empty, is shown as black; colours are
                ' kept in the cell's Style.BackColor, not in its Value.
                If mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFontColor.ToArgb = 0 Then
                    grdDetails.Rows.Item(miRowCount).Cells.Item(miColHeadColor).Style.BackColor = Color.Black
                Else
                    grdDetails.Rows.Item(miRowCount).Cells.Item(miColHeadColor).Style.BackColor = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).HeaderFontColor
                End If

                grdDetails.Item(miColDetailFont, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFont.Name
                grdDetails.Item(miColDetailSize, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFont.Size
                grdDetails.Item(miColDetailStyle, miRowCount).Value = GetStyleString(mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFont.Bold, mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFont.Italic)

                grdDetails.Item(miColDetailAlign, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailAlignment

                If mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFontColor.ToArgb = 0 Then
                    ' 16 is the detail colour column.
                    grdDetails.Rows.Item(miRowCount).Cells.Item(miColDetailColor).Style.BackColor = Color.Black
                Else

                    grdDetails.Rows.Item(miRowCount).Cells.Item(miColDetailColor).Style.BackColor = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailFontColor
                End If

                ' DetailWidth gets its own column, and ValidateReportData adds it to Width for
                ' sections that are not ValueOnNextRow.
                grdDetails.Item(miColDetailWidth, miRowCount).Value = mocReport.Sections.Item(iSectionIndex).Columns.Item(miRowCount).DetailWidth

            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
