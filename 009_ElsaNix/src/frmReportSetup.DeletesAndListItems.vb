' Deletes report sections and detail columns on the report setup form, copies a detail grid row
' back into its column object, and defines small item classes that pair a display string with an
' enum value. Deletes work on mocReport. For a report not yet stored (mbNewReport), the section or
' column is removed from its collection and the Ids after it are renumbered. Otherwise it is only
' flagged DEL_RCD and stays in the collection. miIndex is the 1-based position of the current
' section, so every lookup uses miIndex - 1. The grid switches to FullRowSelect on a row-header
' click and back to CellSelect on row leave or a refused delete.
Option Strict Off
Option Explicit On
Imports PriroZo
Imports ElsaNix.mEnumerations

Partial Public Class frmReportSetup
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Refuses to delete the last section GetSections still counts, since flagged sections are no
	''' longer counted; otherwise asks for confirmation first.
	''' </summary>
	Private Sub btnSectionDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSectionDelete.Click

		Dim vResult As DialogResult
		Dim i As Integer
		Try

			If GetSections() = 1 Then
				MessageBox.Show(GetLangString(414) & Space(1) & cmbSections.Text & "." & vbNewLine & GetLangString(415), Me.Text)
			Else
				vResult = MessageBox.Show(GetLangString(416) & cmbSections.Text & "?", Me.Text, MessageBoxButtons.YesNo)

				If vResult = DialogResult.Yes Then

					If mbNewReport Then
						' Each later section takes its zero-based index as Id before the removal,
						' so after the item at miIndex - 1 is gone each Id equals its new index
						' plus one. Example: with four sections and miIndex 2, items 2 and 3 get
						' Ids 2 and 3, item 1 is removed, and they end at indices 1 and 2.
						For i = miIndex To mocReport.Sections.Count - 1
							mocReport.Sections.Item(i).Id = i
						Next i
						mocReport.Sections.RemoveAt(miIndex - 1)
					Else
						' A stored section is only flagged, so it stays in Sections but
						' GetSections stops counting it.
						mocReport.Sections.Item(miIndex - 1).Status = mCommonGlobals.ModifyStatus.DEL_RCD
					End If

					' The grid is cleared and the section list refilled before a new selection is
					' made, so no rows of the deleted section remain shown.
					grdDetails.Rows.Clear()
					FillSectionName()
					cmbSections.SelectedIndex = 1
					mbDetailChangeMade = True
					ButtonStatus(False, True, False, True)
				End If
			End If

			Exit Sub
		Catch ex As Exception
			moException.HandleException(ex)

		End Try

	End Sub

	''' <summary>
	''' Confirms and applies the removal of one detail row, matching it to a column of the current
	''' section by the ColId in grid column 0. Setting e.Cancel keeps the row in the grid, and
	''' grdDetails_KeyDown calls this method directly and checks the same flag.
	''' </summary>
	Private Sub grdDetails_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdDetails.UserDeletingRow


		Dim vResult As DialogResult
		Dim i, iColId As Integer
		Dim iRow As Integer

		'called when user right-clicks at Row Header, then clicks "Delete" 

		'idea: can retrieve value from the deleted row to locate the corresponding object in the database via
		'		cReport > cSection > cColumn

		iColId = grdDetails(0, e.Row.Index).Value 'Fnd the right colID to delete in SectionF
		' With a RowCount of 2 or less the deletion is refused and cancelled.
		If grdDetails.RowCount > 2 Then


			iColId = grdDetails(0, e.Row.Index).Value
			For i = 0 To mocReport.Sections.Item(miIndex - 1).Columns.Count - 1
				If mocReport.Sections.Item(miIndex - 1).Columns.Item(i).ColId = iColId Then
					vResult = MessageBox.Show(GetLangString(417) & iColId & "?", Me.Text, MessageBoxButtons.YesNo)
					If vResult = DialogResult.Yes Then

						If mbNewReport Then
							' For a new report, rows from the deleted one to RowCount - 2 get
							' their own index as ColId in both the grid and the column list, which
							' assumes grid row n shows Columns item n. Example: deleting row 1
							' with RowCount 5 sets rows 1 to 3 to ColIds 1, 2, 3, and after the
							' grid drops row 1 each later row's ColId is its new index plus one.
							For iRow = e.Row.Index To grdDetails.RowCount - 2
								mocReport.Sections.Item(miIndex - 1).Columns.Item(iRow).ColId = iRow
								grdDetails.Rows(iRow).Cells(0).Value = iRow
							Next
							mocReport.Sections.Item(miIndex - 1).Columns.RemoveAt(i)
						Else
							' ColIds stay as stored: the save deletes the column by its ColId and renumbers
							' the later columns itself, and grid rows are matched to columns by ColId.
							mocReport.Sections.Item(miIndex - 1).Columns.Item(i).Status = mCommonGlobals.ModifyStatus.DEL_RCD
						End If

						mbDetailChangeMade = True
						ButtonStatus(False, True, False, True)
					Else
						' Cancels the grid's removal and leaves the loop so the selection mode is
						' reset below.
						e.Cancel = True
						Exit For
					End If
					' A confirmed delete returns here and leaves the selection mode as it is.
					Exit Sub
				End If
			Next

		Else

			MessageBox.Show(GetLangString(418) & Space(1) & iColId & "." & vbNewLine & GetLangString(409) & ".", Text)
			e.Cancel = True

		End If

		' Reached after a refusal or a declined confirmation, and restores the cell selection that
		' grdDetails_RowHeaderMouseClick replaced.
		grdDetails.SelectionMode = DataGridViewSelectionMode.CellSelect

	End Sub

	''' <summary>
	''' The Delete key hands each selected row to grdDetails_UserDeletingRow and takes out the
	''' rows it lets go, as the grid does on .NET; Mono's grid removes them without raising the event.
	''' </summary>
	Private Sub grdDetails_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdDetails.KeyDown
		Try
			If e.KeyCode = Keys.Delete And grdDetails.AllowUserToDeleteRows Then
				' The selected rows are copied to a list first because removing rows changes
				' SelectedRows; the new-row placeholder is skipped because the grid cannot remove
				' it.
				For Each oRow As DataGridViewRow In grdDetails.SelectedRows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList
					Dim oArgs As New DataGridViewRowCancelEventArgs(oRow)
					grdDetails_UserDeletingRow(sender, oArgs)
					' Only rows the handler left uncancelled are taken out of the grid.
					If Not oArgs.Cancel Then grdDetails.Rows.Remove(oRow)
				Next
			End If
		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Whole-row selection lets a row-header click select the full row, which is what the Delete
	''' handling acts on.
	''' </summary>
	Private Sub grdDetails_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdDetails.RowHeaderMouseClick


		grdDetails.SelectionMode = DataGridViewSelectionMode.FullRowSelect

		grdDetails.Rows(e.RowIndex).Selected = True

	End Sub

	''' <summary>
	''' Leaving the row returns the grid to cell selection for normal editing.
	''' </summary>
	Private Sub grdDetails_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDetails.RowLeave


		grdDetails.SelectionMode = DataGridViewSelectionMode.CellSelect

	End Sub


	''' <summary>
	''' Copies the grid row at iRowIndex into oColumn and returns True only when every assignment
	''' succeeds; on an exception the handler runs and the result stays False, though earlier fields
	''' may already have been set.
	''' </summary>
	Private Function SaveColumn(ByRef oColumn As cColumn, ByVal iRowIndex As Integer) As Boolean

		Try
			SaveColumn = False

			' Cells 0 to 9 are read by fixed position and the later ones through the miCol fields,
			' so the grid's column order must match both.
			oColumn.ColId = grdDetails(0, iRowIndex).Value
			oColumn.Description = grdDetails(1, iRowIndex).Value
			oColumn.OrderNo = moGlobalGen.CSng1(grdDetails(2, iRowIndex).Value)
			oColumn.Visible = grdDetails(3, iRowIndex).Value
			oColumn.Width = grdDetails(4, iRowIndex).Value
			oColumn.ColumnFormat = grdDetails(5, iRowIndex).Value
			oColumn.HeaderText = grdDetails(6, iRowIndex).Value
			oColumn.HeaderFont.Name = grdDetails(7, iRowIndex).Value
			oColumn.HeaderFont.Size = CInt(grdDetails(8, iRowIndex).Value)

			' The style cell holds an EnumFontStyle value that is expanded into the two flags, and
			' a value matching none of the four leaves them unchanged. Example: 3 (BoldItalic)
			' sets both Bold and Italic.
			If grdDetails(9, iRowIndex).Value = EnumFontStyle.Bold Then
				oColumn.HeaderFont.Bold = True
				oColumn.HeaderFont.Italic = False
			ElseIf grdDetails(9, iRowIndex).Value = EnumFontStyle.Italic Then
				oColumn.HeaderFont.Bold = False
				oColumn.HeaderFont.Italic = True
			ElseIf grdDetails(9, iRowIndex).Value = EnumFontStyle.BoldItalic Then
				oColumn.HeaderFont.Bold = True
				oColumn.HeaderFont.Italic = True
			ElseIf grdDetails(9, iRowIndex).Value = EnumFontStyle.Regular Then
				oColumn.HeaderFont.Bold = False
				oColumn.HeaderFont.Italic = False
			End If

			oColumn.HeaderAlignment = grdDetails(miColHeadAlign, iRowIndex).Value
			' The colour is read from the cell's style BackColor rather than from its Value.
			oColumn.HeaderFontColor = grdDetails.Rows(iRowIndex).Cells(miColHeadColor).Style.BackColor

			oColumn.DetailFont.Name = grdDetails(miColDetailFont, iRowIndex).Value
			oColumn.DetailFont.Size = grdDetails(miColDetailSize, iRowIndex).Value

			' The detail style is decoded the same way as the header style above.
			If grdDetails(miColDetailStyle, iRowIndex).Value = EnumFontStyle.Bold Then
				oColumn.DetailFont.Bold = True
				oColumn.DetailFont.Italic = False
			ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = EnumFontStyle.Italic Then
				oColumn.DetailFont.Bold = False
				oColumn.DetailFont.Italic = True
			ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = EnumFontStyle.BoldItalic Then
				oColumn.DetailFont.Bold = True
				oColumn.DetailFont.Italic = True
			ElseIf grdDetails(miColDetailStyle, iRowIndex).Value = EnumFontStyle.Regular Then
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
	''' Counts sections not flagged DEL_RCD; if the loop throws, the handler runs and the result is
	''' 0, the Integer default.
	''' </summary>
	Private Function GetSections() As Integer

		Try
			Dim isections As Integer
			Dim i As Integer
			isections = 0

			For i = 0 To mocReport.Sections.Count - 1
				If mocReport.Sections.Item(i).Status <> mCommonGlobals.ModifyStatus.DEL_RCD Then
					isections = isections + 1
				End If
			Next

			GetSections = isections

		Catch ex As Exception
			moException.HandleException(ex)

		End Try

	End Function

	Private Sub frmReportSetup_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyCode
		If KeyCode = System.Windows.Forms.Keys.Escape Then
			Me.Close()
		End If
	End Sub
	''' <summary>
	''' Enables or disables the section controls as one group, together with those set by
	''' CtrlStatus_MasterTemplateDetailTab.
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

	Private Sub cmbSections_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbSections.Validating

		chkSelectSection.Focus()

	End Sub

	''' <summary>
	''' Handling DataError, even with an empty body, stops the grid from showing its default error
	''' dialog for values it cannot format or parse.
	''' </summary>
	Private Sub grdDetails_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdDetails.DataError

		Try

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Refills the report positions with no position chosen; any exception is swallowed.
	''' </summary>
	Private Sub chkPosOnReport_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPosOnReport.Validated
		Try
			FillPosOnReport(EnumPosOnReport.Notset)

		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Each item class below pairs a display string with an enum value; the constructor sets both,
	''' and the properties read or replace them.
	''' </summary>
	Private Class cFontStyle

		Dim uFontStyle As EnumFontStyle
		Dim sFontStyle As String


		Property FontStyleText() As Object
			Get

				FontStyleText = sFontStyle

			End Get
			Set(ByVal Value As Object)
				sFontStyle = Value
			End Set
		End Property

		Property FontStyle() As EnumFontStyle
			Get

				FontStyle = uFontStyle

			End Get
			Set(ByVal Value As EnumFontStyle)
				uFontStyle = Value
			End Set
		End Property

		Public Sub New(ByVal FontStyleText As String, ByVal FontStyle As EnumFontStyle)

			sFontStyle = FontStyleText
			uFontStyle = FontStyle

		End Sub

	End Class


	Private Class cPosOnReport

		Dim sPosOnReport As String
		Dim uPosOnReport As EnumPosOnReport

		Property PosOnReportText() As Object
			Get

				PosOnReportText = sPosOnReport

			End Get
			Set(ByVal Value As Object)
				sPosOnReport = Value
			End Set
		End Property

		Property PosOnReport() As EnumPosOnReport
			Get

				PosOnReport = uPosOnReport

			End Get
			Set(ByVal Value As EnumPosOnReport)
				uPosOnReport = Value
			End Set
		End Property

		Public Sub New(ByVal PosOnReportText As String, ByVal PosOnReport As EnumPosOnReport)

			sPosOnReport = PosOnReportText
			uPosOnReport = PosOnReport

		End Sub

	End Class


	Private Class cTableBorderStyle

		Dim uTableBorderStyle As EnumTableBorderStyle
		Dim sTableBorderStyleText As String

		Property TableBorderStyleText() As Object
			Get

				TableBorderStyleText = sTableBorderStyleText

			End Get
			Set(ByVal Value As Object)
				sTableBorderStyleText = Value
			End Set
		End Property

		''' <summary>
		''' The value is exposed as Object, and with Option Strict Off the setter converts it to
		''' EnumTableBorderStyle at run time.
		''' </summary>
		Property TableBorderStyle() As Object
			Get

				TableBorderStyle = uTableBorderStyle

			End Get
			Set(ByVal Value As Object)
				uTableBorderStyle = Value
			End Set
		End Property

		Public Sub New(ByVal TableBorderStyleText As String, ByVal TableBorderStyle As EnumTableBorderStyle)

			sTableBorderStyleText = TableBorderStyleText
			uTableBorderStyle = TableBorderStyle

		End Sub

	End Class

	Private Class cLineSpacing

		Dim uLineSpacing As EnumLineSpacing
		Dim sLineSpacing As String

		Property LineSpacingText() As Object
			Get

				LineSpacingText = sLineSpacing

			End Get
			Set(ByVal Value As Object)
				sLineSpacing = Value
			End Set
		End Property

		Property LineSpacing() As EnumLineSpacing
			Get

				LineSpacing = uLineSpacing

			End Get
			Set(ByVal Value As EnumLineSpacing)
				uLineSpacing = Value
			End Set
		End Property

		Public Sub New(ByVal LineSpacingText As String, ByVal LineSpacing As EnumLineSpacing)

			sLineSpacing = LineSpacingText
			uLineSpacing = LineSpacing

		End Sub

	End Class

	Private Class cPageNoLocation

		Dim uPageNoLocation As EnumPageNoLocation
		Dim sPageNoLocation As String

		Property PageNoLocationText() As Object
			Get

				PageNoLocationText = sPageNoLocation

			End Get
			Set(ByVal Value As Object)
				sPageNoLocation = Value
			End Set
		End Property

		Property PageNoLocation() As EnumPageNoLocation
			Get

				PageNoLocation = uPageNoLocation

			End Get
			Set(ByVal Value As EnumPageNoLocation)
				uPageNoLocation = Value
			End Set
		End Property

		Public Sub New(ByVal PageNoLocationText As String, ByVal PageNoLocation As EnumPageNoLocation)

			sPageNoLocation = PageNoLocationText
			uPageNoLocation = PageNoLocation

		End Sub

	End Class

	Private Class cDateLocation

		Dim uDateLocation As EnumDateLocation
		Dim sDateLocation As String

		''' <summary>
		''' Unlike most of the other item classes, the text property here is typed String.
		''' </summary>
		Property DateText() As String
			Get

				DateText = sDateLocation

			End Get
			Set(ByVal Value As String)
				sDateLocation = Value
			End Set
		End Property


		Property DateLocation() As EnumDateLocation

			Get

				DateLocation = uDateLocation

			End Get
			Set(ByVal Value As EnumDateLocation)
				uDateLocation = Value
			End Set


		End Property

		Public Sub New(ByVal DateText As String, ByVal DateLocation As EnumDateLocation)

			sDateLocation = DateText
			uDateLocation = DateLocation

		End Sub

	End Class


	Private Class cAlignItem

		Dim uAlign As mCommonGlobals.Alignments
		Dim sAlignText As String

		Public Property AlignText() As String
			Get
				AlignText = sAlignText
			End Get
			Set(ByVal Value As String)
				sAlignText = Value
			End Set
		End Property

		Public Property Align() As mCommonGlobals.Alignments
			Get
				Align = uAlign
			End Get
			Set(ByVal Value As mCommonGlobals.Alignments)
				uAlign = Value
			End Set
		End Property

		Public Sub New(ByVal AlignText As String, ByVal Align As mCommonGlobals.Alignments)

			sAlignText = AlignText
			uAlign = Align

		End Sub


	End Class

End Class
