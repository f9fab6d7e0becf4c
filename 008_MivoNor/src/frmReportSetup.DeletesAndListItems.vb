' Private item classes each pair a display string with an enum value, so that list controls can
' show text while the form reads the value back. Event handlers delete sections and grid column
' rows from the report model mocReport, where miIndex is the 1-based index of the current section.
' A new report (mbNewReport) has items removed and renumbered at once. An existing report has them
' marked DEL_RCD and left in place. GetSections counts only the unmarked sections, and the Delete
' key goes through the same confirmation as the grid's own row deletion.
Imports zenromex.mFileIO
Imports C1.C1Preview

Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' List item pairing display text with an EnumFontStyle value; SaveColumn later compares the
    ''' grid's style cells against these enum values.
    ''' </summary>
    Private Class cFontStyle
        Dim uFontStyle As mEnumerations.EnumFontStyle
        Dim sFontStyle As String

        ''' <summary>
        ''' Typed Object but backed by a String field, so the setter relies on implicit conversion
        ''' and non-string values are turned into text.
        ''' </summary>
        Public Property FontStyleText() As Object
            Get
                Return sFontStyle
            End Get
            Set(ByVal Value As Object)
                sFontStyle = Value


            End Set

        End Property

        Public Property FontStyle() As mEnumerations.EnumFontStyle
            Get
                Return uFontStyle
            End Get
            Set(ByVal Value As mEnumerations.EnumFontStyle)
                uFontStyle = Value


            End Set

        End Property

        Sub New(ByVal FontStyleText As String, ByVal FontStyle As mEnumerations.EnumFontStyle)
            sFontStyle = FontStyleText
            uFontStyle = FontStyle

        End Sub


    End Class

    Private Class cPosOnReport
        Dim uPosOnReport As mEnumerations.EnumPosOnReport
        Dim sPosOnReport As String

        Public Property PosOnReportText() As Object
            Get
                Return sPosOnReport
            End Get
            Set(ByVal Value As Object)
                sPosOnReport = Value


            End Set

        End Property

        Public Property PosOnReport() As mEnumerations.EnumPosOnReport
            Get
                Return uPosOnReport
            End Get
            Set(ByVal Value As mEnumerations.EnumPosOnReport)
                uPosOnReport = Value


            End Set

        End Property

        Sub New(ByVal PosOnReportText As String, ByVal PosOnReport As mEnumerations.EnumPosOnReport)
            sPosOnReport = PosOnReportText
            uPosOnReport = PosOnReport

        End Sub


    End Class

    ''' <summary>
    ''' Unlike the sibling item classes, both properties here are typed Object.
    ''' </summary>
    Private Class cTableBorderStyle
        Dim uTableBorderStyle As mEnumerations.EnumTableBorderStyle
        Dim sTableBorderStyleText As String

        Public Property TableBorderStyleText() As Object
            Get
                Return sTableBorderStyleText
            End Get
            Set(ByVal Value As Object)
                sTableBorderStyleText = Value


            End Set

        End Property

        ''' <summary>
        ''' The getter boxes the enum, and the setter converts an Object back to
        ''' EnumTableBorderStyle, so a value that cannot convert throws InvalidCastException.
        ''' </summary>
        Public Property TableBorderStyle() As Object
            Get
                Return uTableBorderStyle
            End Get
            Set(ByVal Value As Object)
                uTableBorderStyle = Value


            End Set

        End Property

        Sub New(ByVal TableBorderStyleText As String, ByVal TableBorderStyle As mEnumerations.EnumTableBorderStyle)
            sTableBorderStyleText = TableBorderStyleText
            uTableBorderStyle = TableBorderStyle

        End Sub


    End Class

    Private Class cLineSpacing
        Dim uLineSpacing As mEnumerations.EnumLineSpacing
        Dim sLineSpacing As String

        Public Property LineSpacingText() As Object
            Get
                Return sLineSpacing
            End Get
            Set(ByVal Value As Object)
                sLineSpacing = Value


            End Set

        End Property

        Public Property LineSpacing() As mEnumerations.EnumLineSpacing
            Get
                Return uLineSpacing
            End Get
            Set(ByVal Value As mEnumerations.EnumLineSpacing)
                uLineSpacing = Value


            End Set

        End Property

        Sub New(ByVal LineSpacingText As String, ByVal LineSpacing As mEnumerations.EnumLineSpacing)
            sLineSpacing = LineSpacingText
            uLineSpacing = LineSpacing

        End Sub


    End Class
    Private Class cPageNoLocation
        Dim uPageNoLocation As mEnumerations.EnumPageNoLocation
        Dim sPageNoLocation As String

        Public Property PageNoLocationText() As Object
            Get
                Return sPageNoLocation
            End Get
            Set(ByVal Value As Object)
                sPageNoLocation = Value


            End Set

        End Property

        Public Property PageNoLocation() As mEnumerations.EnumPageNoLocation
            Get
                Return uPageNoLocation
            End Get
            Set(ByVal Value As mEnumerations.EnumPageNoLocation)
                uPageNoLocation = Value


            End Set

        End Property

        Sub New(ByVal PageNoLocationText As String, ByVal PageNoLocation As mEnumerations.EnumPageNoLocation)
            sPageNoLocation = PageNoLocationText
            uPageNoLocation = PageNoLocation

        End Sub


    End Class
    ''' <summary>
    ''' Here the text property is typed String, not Object as in the other item classes.
    ''' </summary>
    Private Class cDateLocation
        Dim uDateLocation As mEnumerations.EnumDateLocation
        Dim sDateLocation As String

        Public Property DateText() As String
            Get
                Return sDateLocation
            End Get
            Set(ByVal Value As String)
                sDateLocation = Value


            End Set

        End Property

        Public Property DateLocation() As mEnumerations.EnumDateLocation
            Get
                Return uDateLocation
            End Get
            Set(ByVal Value As mEnumerations.EnumDateLocation)
                uDateLocation = Value


            End Set

        End Property

        Sub New(ByVal DateText As String, ByVal DateLocation As mEnumerations.EnumDateLocation)
            sDateLocation = DateText
            uDateLocation = DateLocation

        End Sub


    End Class
    ''' <summary>
    ''' Pairs display text with an alignment value from PriroZo.mCommonGlobals.Alignments rather
    ''' than from mEnumerations.
    ''' </summary>
    Private Class cAlignItem
        Dim uAlign As PriroZo.mCommonGlobals.Alignments
        Dim sAlignText As String

        Public Property AlignText() As String
            Get
                Return sAlignText
            End Get
            Set(ByVal Value As String)
                sAlignText = Value


            End Set

        End Property

        Public Property Align() As PriroZo.mCommonGlobals.Alignments
            Get
                Return uAlign
            End Get
            Set(ByVal Value As PriroZo.mCommonGlobals.Alignments)
                uAlign = Value


            End Set

        End Property

        Sub New(ByVal AlignText As String, ByVal Align As PriroZo.mCommonGlobals.Alignments)
            sAlignText = AlignText
            uAlign = Align

        End Sub


    End Class
    ''' <summary>
    ''' Deletes the section at miIndex after confirmation, then rebuilds the section list and flags
    ''' the detail change.
    ''' </summary>
    Private Sub btnSectionDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSectionDelete.Click
        Dim iRetVal As DialogResult
        Dim lIdx1 As Integer
        Try
            ' Counts only sections not marked DEL_RCD, so the last live section can never be
            ' deleted.
            If GetSections() = 1 Then
                MessageBox.Show(GetLangString(414) & Space(1) & cmbSections.Text & "." & vbNewLine & GetLangString(415), Text)
                Exit Sub
            End If

            iRetVal = MessageBox.Show(GetLangString(416) & cmbSections.Text & "?", Text, MessageBoxButtons.YesNo)
            If iRetVal = DialogResult.Yes Then
                If mbNewReport Then
                    ' Each section after the deleted one gets an Id equal to its 0-based index,
                    ' which becomes its 1-based position once RemoveAt shifts it down. For
                    ' example, with four sections and miIndex = 2, indices 2 and 3 get Ids 2 and
                    ' 3, and after index 1 is removed they sit at positions 2 and 3.
                    For lIdx1 = miIndex To mocReport.Sections.Count - 1
                        mocReport.Sections.Item(lIdx1).Id = lIdx1
                    Next
                    mocReport.Sections.RemoveAt(miIndex - 1)
                Else
                    ' The section stays in the collection marked DEL_RCD, so GetSections and later
                    ' loops must skip it by Status.
                    mocReport.Sections.Item(miIndex - 1).Status = PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD
                End If
                grdDetails.Rows.Clear()
                FillSectionName()
                ' Selects list entry 1, the second item, of the refilled combo.
                cmbSections.SelectedIndex = 1
                mbDetailChangeMade = True
                ButtonStatus(False, True, False, True)
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Confirms and applies deletion of one column row; e.Cancel is set when the user says No or
    ''' too few rows remain.
    ''' </summary>
    Private Sub grdDetails_UserDeletingRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdDetails.UserDeletingRow
        Dim lColId As Integer
        Dim lIdx2 As Integer
        Dim lIdx1 As Integer

        lColId = grdDetails(0, e.Row.Index).Value
        ' RowCount counts every grid row, so at 2 or fewer rows the deletion is refused and
        ' cancelled in the Else branch.
        If grdDetails.RowCount > 2 Then
            lColId = grdDetails(0, e.Row.Index).Value
            ' Model columns are matched to the grid row by ColId, but renumbering below for a new
            ' report indexes them by row position. Model column order must therefore match grid row order.
            For lIdx1 = 0 To mocReport.Sections.Item(miIndex - 1).Columns.Count - 1
                ' Columns already marked DEL_RCD are skipped, so a deleted column with a reused
                ' ColId is not matched again.
                If mocReport.Sections.Item(miIndex - 1).Columns.Item(lIdx1).ColId = lColId AndAlso mocReport.Sections.Item(miIndex - 1).Columns.Item(lIdx1).Status <> PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD Then
                    Dim iRetVal As DialogResult = MessageBox.Show(GetLangString(417) & lColId & "?", Text, MessageBoxButtons.YesNo)
                    If iRetVal = DialogResult.Yes Then
                        If mbNewReport Then
                            ' Rows from the deleted one through RowCount - 2 get ColId equal to
                            ' their row index in both model and grid. For example, with ColIds 1
                            ' to 4 and a trailing new row (RowCount 5), deleting row 1 renumbers
                            ' rows 2 and 3 from 3 and 4 to 2 and 3. The grid then removes row 1
                            ' after this handler returns.
                            For lIdx2 = e.Row.Index To grdDetails.RowCount - 2
                                'delete
                                mocReport.Sections.Item(miIndex - 1).Columns.Item(lIdx2).ColId = lIdx2
                                grdDetails.Rows(lIdx2).Cells(0).Value = lIdx2
                            Next
                            ' RemoveAt uses lIdx1, the position found by the ColId search, not the
                            ' grid row index.
                            mocReport.Sections.Item(miIndex - 1).Columns.RemoveAt(lIdx1)
                        Else
                            ' The column stays in the collection, marked for deletion from the
                            ' database on save. ColIds in the model and the grid are left as they
                            ' are: the save deletes the column by its stored ColId and renumbers
                            ' the later columns itself, and grid rows are matched to the model by
                            ' ColId.
                            'delete from database
                            mocReport.Sections.Item(miIndex - 1).Columns.Item(lIdx1).Status = PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD
                        End If
                        mbDetailChangeMade = True
                        ButtonStatus(False, True, False, True)
                        Exit Sub
                    Else
                        ' Answering No cancels the grid's removal of the row.
                        e.Cancel = True
                    End If

                    Exit For
                End If
            Next

        Else
            'no need to check for 1 row 
            MessageBox.Show(GetLangString(418) & Space(1) & lColId & "." & vbNewLine & GetLangString(409) & ".", Text)
            e.Cancel = True
        End If
        ' Returns the grid to cell selection after full-row selection was switched on by a row
        ' header click.
        grdDetails.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    ''' <summary>
    ''' The Delete key hands each selected row to grdDetails_UserDeletingRow and takes out the
    ''' rows it lets go, as the grid does on .NET; Mono's grid removes them without raising the event.
    ''' </summary>
    Private Sub grdDetails_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdDetails.KeyDown
        Try
            If e.KeyCode = Keys.Delete And grdDetails.AllowUserToDeleteRows Then
                ' The selected rows are copied with ToList first because removing rows changes
                ' SelectedRows during the loop; the uncommitted new row is left out.
                For Each oRow As DataGridViewRow In grdDetails.SelectedRows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList
                    Dim oArgs As New DataGridViewRowCancelEventArgs(oRow)
                    grdDetails_UserDeletingRow(sender, oArgs)
                    ' A row is removed only when the shared handler did not cancel it, so refusals
                    ' and No answers keep the row.
                    If Not oArgs.Cancel Then grdDetails.Rows.Remove(oRow)
                Next
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Row header clicks switch to full-row selection so the clicked row lands in SelectedRows for
    ''' Delete-key handling.
    ''' </summary>
    Private Sub grdDetails_RowHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdDetails.RowHeaderMouseClick
        grdDetails.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdDetails.Rows(e.RowIndex).Selected = True
    End Sub
    Private Sub grdDetails_RowLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDetails.RowLeave
        grdDetails.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub
    ''' <summary>
    ''' Copies one grid row into oColumn by cell position: fixed columns 0 to 9, then the positions
    ''' held in the miCol* fields. Returns True only when every assignment succeeds; on any
    ''' exception it reports through moException and returns False.
    ''' </summary>
    Private Function SaveColumn(ByRef oColumn As cColumn, ByVal iRowIndex As Integer) As Boolean
        Try
            SaveColumn = False
            oColumn.ColId = grdDetails(0, iRowIndex).Value
            oColumn.Description = grdDetails(1, iRowIndex).Value
            ' Val turns non-numeric text into 0 and reads only a leading number, so "12ab" gives
            ' 12.
            oColumn.OrderNo = Val(grdDetails(2, iRowIndex).Value)
            oColumn.Visible = grdDetails(3, iRowIndex).Value
            oColumn.Width = grdDetails(4, iRowIndex).Value
            oColumn.ColumnFormat = grdDetails(5, iRowIndex).Value
            oColumn.HeaderText = grdDetails(6, iRowIndex).Value
            oColumn.HeaderFont.Name = grdDetails(7, iRowIndex).Value
            oColumn.HeaderFont.Size = grdDetails(8, iRowIndex).Value

            ' A style value matching none of the four enum members leaves Bold and Italic
            ' unchanged.
            If grdDetails(9, iRowIndex).Value = mEnumerations.EnumFontStyle.Bold Then
                oColumn.HeaderFont.Bold = True
                oColumn.HeaderFont.Italic = False
            ElseIf grdDetails(9, iRowIndex).Value = mEnumerations.EnumFontStyle.Italic Then
                oColumn.HeaderFont.Bold = False
                oColumn.HeaderFont.Italic = True
            ElseIf grdDetails(9, iRowIndex).Value = mEnumerations.EnumFontStyle.BoldItalic Then
                oColumn.HeaderFont.Bold = True
                oColumn.HeaderFont.Italic = True
            ElseIf grdDetails(9, iRowIndex).Value = mEnumerations.EnumFontStyle.Regular Then
                oColumn.HeaderFont.Bold = False
                oColumn.HeaderFont.Italic = False
            End If

            oColumn.HeaderAlignment = grdDetails(miColHeadAlign, iRowIndex).Value
            ' Colours are read from the cell's background style, not its Value, so a colour cell
            ' carries its colour as its back colour.
            oColumn.HeaderFontColor = grdDetails.Rows(iRowIndex).Cells(miColHeadColor).Style.BackColor
            oColumn.DetailFont.Name = grdDetails(miColDetailFont, iRowIndex).Value
            oColumn.DetailFont.Size = grdDetails(miColDetailSize, iRowIndex).Value
            If grdDetails(miColDetailStyle, iRowIndex).Value = mEnumerations.EnumFontStyle.Bold Then
                oColumn.DetailFont.Bold = True
                oColumn.DetailFont.Italic = False
            ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = mEnumerations.EnumFontStyle.Italic Then
                oColumn.DetailFont.Bold = False
                oColumn.DetailFont.Italic = True
            ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = mEnumerations.EnumFontStyle.BoldItalic Then
                oColumn.DetailFont.Bold = True
                oColumn.DetailFont.Italic = True
            ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = mEnumerations.EnumFontStyle.Regular Then
                oColumn.DetailFont.Bold = False
                oColumn.DetailFont.Italic = False
            End If

            oColumn.DetailAlignment = grdDetails(miColDetailAlign, iRowIndex).Value
            oColumn.DetailFontColor = grdDetails.Rows(iRowIndex).Cells(miColDetailColor).Style.BackColor
            oColumn.DetailWidth = grdDetails(miColDetailWidth, iRowIndex).Value
            SaveColumn = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the number of sections whose Status is not DEL_RCD; if the loop throws, the function
    ''' returns 0.
    ''' </summary>
    Private Function GetSections() As Integer
        Dim lCounter As Integer, lIdx1 As Integer
        Try
            For lIdx1 = 0 To mocReport.Sections.Count - 1
                If mocReport.Sections.Item(lIdx1).Status <> PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD Then
                    lCounter = lCounter + 1
                End If
            Next
            GetSections = lCounter
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Pressing Escape closes the form.
    ''' </summary>
    Private Sub frmReportSetup_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Enables or disables the section-level option controls together with the
    ''' master/template/detail tab controls.
    ''' </summary>
    Private Sub SetSectionCtrl_Status(ByVal bFlag As Boolean)
        Try
            CtrlStatus_MasterTemplateDetailTab(bFlag)
            optValueOnNextRow.Enabled = bFlag
            optValueOnSameRow.Enabled = bFlag
            grpSectionType.Enabled = bFlag
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the section combo moves focus to chkSelectSection; validation is never cancelled
    ''' here.
    ''' </summary>
    Private Sub cmbSections_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbSections.Validating
        chkSelectSection.Focus()
    End Sub

    ''' <summary>
    ''' Handling DataError with an empty body stops the DataGridView from showing its default error
    ''' dialog for bad cell values.
    ''' </summary>
    Private Sub grdDetails_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdDetails.DataError
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub chkPosOnReport_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPosOnReport.Validated
        Try

            ' Refills the position-on-report list with Notset each time the check box validates;
            ' any exception is dropped without a message.
            FillPosOnReport(mEnumerations.EnumPosOnReport.Notset)
        Catch ex As Exception

        End Try

    End Sub
End Class
