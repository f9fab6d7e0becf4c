' Renders report sections into a C1 preview document as RenderTables and places each one in the
' page header, the page footer or the body flow. DisplaySection handles page breaks and section
' titles, then hands off by section type. DisplaySectionValueOnNextRow builds one table with a
' header row and one data row per section row. DisplaySectionValueOnSameRow builds label/value
' pairs side by side, one table per integer part of OrderNo. Both builders sort columns, apply
' fonts and formats, and add a trailing spacer column before AlignTable, SetBorderStyle,
' SetLineSpacing and DisplaySectionOnPosition run in that order. Failures leave text in msErrorMsg
' and return False.
Imports System.Drawing
Imports C1.C1Preview
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports PriroZo
Imports ZenroMex
Imports System.Globalization
Imports System.Collections.ObjectModel

Partial Public Class cReport

#Region "Variables"

#End Region

#Region "Functions/Procedures"
	''' <summary>
	''' Resets the report, every section and every column in moSections to OLD_RCD and clears
	''' mbDefaultTemplateChanged. The wait cursor is shown while the nested loops run.
	''' </summary>
	Private Sub SetStatus()
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		muStatus = PriroZo.mCommonGlobals.ModifyStatus.OLD_RCD
		mbDefaultTemplateChanged = False

		Dim i As Integer
		Dim j As Integer

		For i = 0 To moSections.Count - 1
			moSections(i).Status = PriroZo.mCommonGlobals.ModifyStatus.OLD_RCD
			For j = 0 To moSections(i).Columns.Count - 1
				moSections(i).Columns(j).Status = PriroZo.mCommonGlobals.ModifyStatus.OLD_RCD
			Next
		Next

		Cursor.Current = Cursors.Default

	End Sub

	''' <summary>
	''' Returns True for an invisible section so that the caller carries on with the next one.
	''' Otherwise the result is False as soon as the title or the table fails to render.
	''' </summary>
	Private Function DisplaySection(ByVal oSection As cSection) As Boolean
		If oSection.Visible Then

			If oSection.NewPageBefore Then

				' A page break happens only when something is already on the page. On a freshly
				' started page, no empty page is emitted; miPageIndex is advanced instead of being
				' reset to 0.
				If Not mbPageJustStarted Then


					' The section's ResetPageNo choice is recorded for the page break that
					' follows.
					If oSection.ResetPageNo = True Then
						mbResetPageNoOnEveryBreak = True
					Else
						mbResetPageNoOnEveryBreak = False
					End If
					moDocument.NewPage()
					miPageIndex = 0
				Else
					miPageIndex += 1
				End If
			End If
			' Only body (ReportDetail) sections print their title, and a failed title stops the
			' table from being built. Header and footer sections skip straight to the table.
			If (oSection.PositionOnReport = mEnumerations.EnumPosOnReport.ReportDetail) Then
				DisplaySection = DisplayText(oSection.Title)
			Else
				DisplaySection = True
			End If

			If DisplaySection = True Then
				' ValueOnSameRow sections lay out label/value pairs across one row; all other
				' types put values under column headers.
				If oSection.Type = EnumSectionType.ValueOnSameRow Then
					DisplaySection = DisplaySectionValueOnSameRow(oSection)
				Else
					DisplaySection = DisplaySectionValueOnNextRow(oSection)
				End If
			End If
		Else
			DisplaySection = True
		End If
	End Function

	''' <summary>
	''' This function is used to diplay the section on report with the values of 
	''' Fields displayed vertically one below the other
	''' </summary>
	''' <param name="oSection">This is the section which is to be displayed</param>
	''' <returns>true if Section gets displayed else false</returns>
	''' <remarks>When called from DisplaySection then oSection.Type check done there</remarks>
	Private Function DisplaySectionValueOnNextRow(ByVal oSection As cSection) As Boolean
		Dim lCnt As Integer
		Dim lCnt1 As Integer
		Dim lNoOfFilledColumns As Integer
		Dim aOrderNoArray() As Single
		Dim oColumn As cColumn
		Dim oDictOrderNos As Dictionary(Of Single, Integer)
		Dim oLineDef As New LineDef
		Dim oRenderTable As RenderTable
		Dim oTableCol As TableCol
		Dim oTableRow As TableRow
		Dim sValForDisplay As String = ""
		Dim sColumnFormat As String
		Dim bIsNumber As Boolean
		Dim bIsNmericVal As Boolean
		Dim dValue As Double
		Dim oFont As Drawing.Font
		Dim lRowId As Int32

		Try

			' The current culture's currency symbol is used below to spot currency values in cells
			' and to put the symbol back in front of the formatted number.
			sValForDisplay = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

			' Status text is a localized string followed by the section name; the Finally block
			' raises ShowStatus again with empty text.
			sColumnFormat = GetLangString(366) & ".. " & oSection.Name
			RaiseEvent ShowStatus(sColumnFormat)

			If oSection.Title.Text.Trim <> "" Then
			End If
			oRenderTable = New RenderTable(moDocument)

			oRenderTable.Style.WordWrap = oSection.WrapText
			oRenderTable.Style.TextAlignVert = AlignVertEnum.Top
			' The sort array is sized to the column count, and the dictionary maps each sort key
			' back to its index in oSection.Columns.
			ReDim aOrderNoArray(oSection.Columns.Count - 1)

			lNoOfFilledColumns = 0

			oDictOrderNos = New Dictionary(Of Single, Integer)
			' Only the first column decides the key: a nonzero OrderNo there makes OrderNo the key
			' for all columns, otherwise ColId is used. Duplicate keys make Dictionary.Add throw,
			' which the Catch turns into a False result.
			If oSection.Columns(0).OrderNo <> 0 Then
				For lCnt = 0 To oSection.Columns.Count - 1
					oDictOrderNos.Add(oSection.Columns(lCnt).OrderNo, lNoOfFilledColumns)
					aOrderNoArray(lNoOfFilledColumns) = oSection.Columns(lCnt).OrderNo
					lNoOfFilledColumns += 1
				Next
			Else
				For lCnt = 0 To oSection.Columns.Count - 1
					oDictOrderNos.Add(oSection.Columns(lCnt).ColId, lNoOfFilledColumns)
					aOrderNoArray(lNoOfFilledColumns) = oSection.Columns(lCnt).ColId
					lNoOfFilledColumns += 1

				Next
			End If
			' Sorting gives the visiting order. For example, OrderNos 3, 1, 2 at indices 0, 1, 2
			' sort to 1, 2, 3, and the dictionary sends the loop to indices 1, 2, 0.
			Array.Sort(aOrderNoArray) 'sorting by ordernumber

			' lRowId is never assigned, so it stays 0 and row 0 is the header row throughout.
			oTableRow = oRenderTable.Rows.Item(lRowId)

			' Touches rows 1 through NoOfRows so that the table has one data row per section row
			' below the header.
			For lCnt = 1 To CInt(oSection.NoOfRows)
				oTableRow = oRenderTable.Rows.Item(lCnt)
			Next

			' Marks row 0 as a header that repeats on every page the table spans.
			oRenderTable.RowGroups(0, 1).Header = TableHeaderEnum.All

			' The table column index is the sorted position, so a hidden column leaves its table
			' column unfilled rather than shifting later columns left.
			For lCnt = 0 To lNoOfFilledColumns - 1
				With oRenderTable

					oColumn = oSection.Columns(oDictOrderNos(aOrderNoArray(lCnt)))
					If oColumn.Visible = True Then

						oTableCol = .Cols.Item(lCnt)


						.Cols.Item(lCnt).SizingMode = TableSizingModeEnum.Fixed
						.Cols(lCnt).Width = oColumn.Width

						' bIsNumber doubles as the success flag: GetFont returns False when the
						' font cannot be built, and its ErrorMessage is then copied and the loop
						' jumps to Cleanup.
						bIsNumber = oColumn.HeaderFont.GetFont(oFont)

						If bIsNumber Then

							.Cells(lRowId, lCnt).Style.Font = oFont
							.Cells(lRowId, lCnt).Text = oColumn.HeaderText
							.Cells(lRowId, lCnt).Style.TextColor = oColumn.HeaderFontColor
							Select Case oColumn.HeaderAlignment
								Case mCommonGlobals.Alignments.LeftAlign
									.Cells(lRowId, lCnt).Style.TextAlignHorz = AlignHorzEnum.Left
								Case mCommonGlobals.Alignments.CenterAlign
									.Cells(lRowId, lCnt).Style.TextAlignHorz = AlignHorzEnum.Center
								Case mCommonGlobals.Alignments.RightAlign
									.Cells(lRowId, lCnt).Style.TextAlignHorz = AlignHorzEnum.Right
							End Select

							bIsNumber = oColumn.DetailFont.GetFont(oFont)
							If bIsNumber Then

								' Detail font, colour and alignment are set on the whole column so
								' that data rows inherit them, while the header cell keeps its own
								' cell-level style.
								.Cols.Item(lCnt).Style.Font = oFont
								.Cols.Item(lCnt).Style.TextColor = oColumn.DetailFontColor
								Select Case oColumn.DetailAlignment
									Case mCommonGlobals.Alignments.LeftAlign
										.Cols.Item(lCnt).Style.TextAlignHorz = AlignHorzEnum.Left
									Case mCommonGlobals.Alignments.CenterAlign
										.Cols.Item(lCnt).Style.TextAlignHorz = AlignHorzEnum.Center
									Case mCommonGlobals.Alignments.RightAlign
										.Cols.Item(lCnt).Style.TextAlignHorz = AlignHorzEnum.Right
								End Select


								' Data rows are 1 to NoOfRows and read CellValue(ColId, row). The
								' formats "String" and "Date" copy the value as text; any other
								' ColumnFormat is used as a Format pattern.
								For lCnt1 = 1 To CInt(oSection.NoOfRows)

									If oColumn.ColumnFormat = "String" Then
										.Rows.Item(lCnt1).Item(lCnt).Text = CStr(oSection.CellValue(oColumn.ColId, lCnt1))
									ElseIf oColumn.ColumnFormat = "Date" Then
										.Rows.Item(lCnt1).Item(lCnt).Text = CStr(oSection.CellValue(oColumn.ColId, lCnt1))
									Else
										bIsNmericVal = False

										' A cell containing the currency symbol is flagged so that
										' the symbol is prefixed again after Format.
										If ("" & oSection.CellValue(oColumn.ColId, lCnt1)).ToString.Contains(sValForDisplay) Then
											bIsNmericVal = True
										Else
											bIsNmericVal = False
										End If

										dValue = 0

										' Values that IsNumeric rejects are shown unformatted, as
										' their plain text.
										If IsNumeric("" & oSection.CellValue(oColumn.ColId, lCnt1)) Then
											dValue = moGlobalGen.CDbl1("" & oSection.CellValue(oColumn.ColId, lCnt1))

											If bIsNmericVal Then
												.Rows.Item(lCnt1).Item(lCnt).Text = sValForDisplay & Format(dValue, oColumn.ColumnFormat)
											Else
												.Rows.Item(lCnt1).Item(lCnt).Text = Format(dValue, oColumn.ColumnFormat)
											End If
										Else
											.Rows.Item(lCnt1).Item(lCnt).Text = CStr(oSection.CellValue(oColumn.ColId, lCnt1))
										End If
									End If
								Next lCnt1

							Else
								msErrorMsg = oColumn.DetailFont.ErrorMessage
								GoTo Cleanup
							End If
						Else
							msErrorMsg = oColumn.HeaderFont.ErrorMessage
							GoTo Cleanup
						End If
					End If
				End With
			Next lCnt

' Cleanup is reached with lCnt one past the last column after a full loop, or at the failing
' column after a GoTo. That column becomes a spacer holding a single space with transparent text.
Cleanup:
			oTableCol = oRenderTable.Cols.Item(lCnt)
			oTableCol.Item(1).Text = " "
			oTableCol.Style.TextColor = Color.Transparent

			' For the listed border styles the spacer's left edge is transparent. Any other style
			' draws a black line there, which closes the table's right side.
			If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Or oSection.BorderStyle = EnumTableBorderStyle.TableHeaderFooter Then
				oTableCol.Style.GridLines.Left = New LineDef(Color.Transparent)
			Else
				oTableCol.Style.GridLines.Left = New LineDef(Color.Black)
			End If
			oTableCol.Style.GridLines.Bottom = New LineDef(Color.Transparent)
			oTableCol.Style.GridLines.Right = New LineDef(Color.Transparent)
			oTableCol.Style.GridLines.Top = New LineDef(Color.Transparent)
			oTableCol.Style.GridLines.Horz = New LineDef(Color.Transparent)
			oTableCol.Style.GridLines.Vert = New LineDef(Color.Transparent)
			oTableCol.Visible = True

			' bIsNumber holds the last GetFont result, so a section with no visible column keeps
			' its default False and the table is dropped.
			If bIsNumber Then
				bIsNumber = AlignTable(oRenderTable, oSection.Align)
				If bIsNumber Then
					' NotSet is passed as the section type and NoOfRows as the row count. For
					' TableHeaderFooter the last data row is made bold across Columns.Count cells.
					bIsNumber = SetBorderStyle(oRenderTable, oSection.BorderStyle, EnumSectionType.NotSet, oSection.NoOfRows)
					If oSection.BorderStyle = mEnumerations.EnumTableBorderStyle.TableHeaderFooter Then
						For lCnt = 0 To oSection.Columns.Count - 1
							oRenderTable.Rows(oSection.NoOfRows).Item(lCnt).Style.FontBold = True
						Next
					End If
				End If
			End If
			If bIsNumber Then
				bIsNumber = SetLineSpacing(oRenderTable, oSection.LineSpacing, oSection.CustomSpacing)
				If bIsNumber Then
					' RenderComplete stays False while the table is placed and afterwards takes
					' the placement result.
					oSection.RenderComplete = False


					' With stretching on, width becomes automatic, columns grow proportionally,
					' and the table may split horizontally across pages.
					If mbStrechColumn Then
						oRenderTable.Width = "auto"
						oRenderTable.StretchColumns = StretchTableEnum.Proportionally
						oRenderTable.Cols.Item(oRenderTable.Cols.Count - 1).Stretch = StretchColumnEnum.Proportionally
						oRenderTable.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
					End If

					bIsNumber = DisplaySectionOnPosition(oSection, oRenderTable)
					' SkipLineAfter adds an empty text block below the table.
					If oSection.SkipLineAfter Then
						moDocument.RenderBlockText("")
					End If
					oSection.RenderComplete = bIsNumber
				End If
			Else
				oRenderTable = Nothing
			End If

		Catch ex As Exception
			' Any exception yields False, a localized error text in msErrorMsg with an extra line
			' when logging is on, and a call to HandleException.
			bIsNumber = False
			msErrorMsg = GetLangString(367)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
			End If
			moException.HandleException(ex)
		Finally
			sColumnFormat = ""
			RaiseEvent ShowStatus(sColumnFormat)
			Cursor.Current = Cursors.Default
			DisplaySectionValueOnNextRow = bIsNumber
		End Try

	End Function

	''' <summary>
	''' It is assumed that header details are in Font detail with a given width to the 
	''' Section detail also.
	''' </summary>
	''' <remarks> This function is used to display Section in Page Header,
	''' Page Footer and Report Detail
	''' </remarks>
	Private Function DisplaySectionOnPosition(ByVal osection As cSection, ByVal oTable As RenderTable) As Boolean

		Dim bIsNumber As Boolean = True
		Dim lRowCnt As Int32
		Dim oPageHeader As RenderTable = Nothing
		bIsNumber = False

		Try
			' Header and footer sections reuse the document's existing header or footer; CType
			' throws when that object is not a RenderTable, and the Catch then returns False.
			If osection.PositionOnReport = EnumPosOnReport.PageHeader Then

				oPageHeader = CType(moDocument.PageLayout.PageHeader, RenderTable)
				bIsNumber = True
			ElseIf osection.PositionOnReport = EnumPosOnReport.PageFooter Then

				oPageHeader = CType(moDocument.PageLayout.PageFooter, RenderTable)
				bIsNumber = True
			Else
				bIsNumber = False
			End If

			If bIsNumber = True Then

				' The first section in a header or footer becomes the whole header or footer
				' table.
				If oPageHeader Is Nothing Then
					oPageHeader = oTable
					lRowCnt = 0
				Else

					' Later sections are nested into a new row whose first cell spans 3 columns.
					' The row index is one past Rows.Count, so with 2 rows the nested table goes
					' into row 3.
					lRowCnt = oPageHeader.Rows.Count
					lRowCnt += 1

					oPageHeader.Rows.Item(lRowCnt).Item(0).SpanCols = 3
					oPageHeader.Rows.Item(lRowCnt).Item(0).RenderObject = oTable
				End If
			Else
				bIsNumber = True
			End If

			If bIsNumber = True Then
				Select Case osection.PositionOnReport
					Case EnumPosOnReport.PageHeader
						' The table is assigned back to the layout, and its height is copied onto
						' the layout slot.
						moDocument.PageLayout.PageHeader = oPageHeader
						moDocument.PageLayout.PageHeader.Height = oPageHeader.Height

					Case EnumPosOnReport.PageFooter
						moDocument.PageLayout.PageFooter = oPageHeader
						moDocument.PageLayout.PageFooter.Height = oPageHeader.Height

					Case Else
						' Body sections are rendered straight into the document flow.
						moDocument.RenderBlock(oTable)
				End Select
				bIsNumber = True
			End If

		Catch ex As Exception
			bIsNumber = False
			msErrorMsg = GetLangString(367)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
			End If
			moException.HandleException(ex)
		Finally
			DisplaySectionOnPosition = bIsNumber
		End Try

	End Function

	''' <remarks>
	''' When called from DisplaySection column Type is already taken care of there.
	''' </remarks>
	Private Function DisplaySectionValueOnSameRow(ByVal oSection As cSection) As Boolean

		Dim bIsNumber As Boolean
		Dim lNoOfFilledColumns As Int32
		Dim lCnt As Int32
		Dim aOrderNoArray() As Single
		Dim oColumn As cColumn
		Dim oDictOrderNos As Dictionary(Of Single, Integer)
		Dim oRenderTable As RenderTable
		Dim lRowCntCnt As Int32
		Dim oTableRow As TableRow
		Dim lColCnt As Int32
		Dim lColCntDetails As Int32
		Dim oTableCol As TableCol
		Dim oTableColDetails As TableCol
		Dim oFont As Drawing.Font
		Dim sValForDisplay As String = ""
		Dim sColumnFormat As String
		Dim bIsNmericVal As Boolean
		Dim dValue As Double
		Dim lRowId As Int32

		Try
			sValForDisplay = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

			sColumnFormat = GetLangString(366) & " " & oSection.Name
			RaiseEvent ShowStatus(sColumnFormat)

			ReDim aOrderNoArray(oSection.Columns.Count - 1)

			lNoOfFilledColumns = 0
			oDictOrderNos = New Dictionary(Of Single, Integer)
			If oSection.Columns.Item(0).OrderNo <> 0 Then
				For lCnt = 0 To oSection.Columns.Count - 1
					oDictOrderNos.Add(oSection.Columns.Item(lCnt).OrderNo, lNoOfFilledColumns)
					aOrderNoArray(lNoOfFilledColumns) = oSection.Columns.Item(lCnt).OrderNo
					lNoOfFilledColumns += 1
				Next
			Else
				For lCnt = 0 To oSection.Columns.Count - 1
					oDictOrderNos.Add(CType(oSection.Columns.Item(lCnt).ColId, Single), lNoOfFilledColumns)
					aOrderNoArray(lNoOfFilledColumns) = oSection.Columns.Item(lCnt).ColId
					lNoOfFilledColumns += 1
				Next
			End If

			Array.Sort(aOrderNoArray) 'sorting by ordernumber

			lCnt = 0
			' lRowCntCnt holds the integer part of OrderNo for the group being built; starting at
			' -1 makes the first visible column open a table.
			lRowCntCnt = -1
			oSection.RenderComplete = False

			' A new RenderTable starts each time Fix(OrderNo) changes. For example, OrderNos 1.1,
			' 1.2, 2.1 give two tables, one with two pairs and one with one pair. When keys are
			' ColIds with OrderNo 0, all columns land in one table.
			While lCnt < lNoOfFilledColumns
				oColumn = oSection.Columns.Item(oDictOrderNos.Item(aOrderNoArray(lCnt)))
				If oColumn.Visible = True Then

					If lRowCntCnt <> Fix(oColumn.OrderNo) Then 'we must check Fix(ordernumber) because it is single
						' Before a new group starts, the previous group's table is closed and
						' placed through DisplaySectionOnPosition, the same way as the last group.
						If oRenderTable IsNot Nothing Then

							' Closes the previous group with a spacer column at the next free
							' index, holding four spaces with transparent text.
							oTableCol = oRenderTable.Cols.Item(lColCnt)

							oRenderTable.Rows(0)(lColCnt).Text = Space(4)
							oRenderTable.Rows(0)(lColCnt).Style.TextColor = Color.Transparent
							oTableCol.Style.TextColor = Color.Transparent

							' Unlike the other builder, this border list leaves out
							' TableHeaderFooter, so that style gets a black left line here.
							If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Then
								oTableCol.Style.GridLines.Left = New LineDef(Color.Transparent)
							Else
								oTableCol.Style.GridLines.Left = New LineDef(Color.Black)
							End If
							oTableCol.Style.GridLines.Bottom = New LineDef(Color.Transparent)
							oTableCol.Style.GridLines.Right = New LineDef(Color.Transparent)
							oTableCol.Style.GridLines.Top = New LineDef(Color.Transparent)
							oTableCol.Style.GridLines.Horz = New LineDef(Color.Transparent)
							oTableCol.Style.GridLines.Vert = New LineDef(Color.Transparent)
							oTableCol.Visible = True

							bIsNumber = AlignTable(oRenderTable, oSection.Align)
							If bIsNumber Then
								' The section type and a row count of 0 are passed, since each
								' group table has only row 0.
								bIsNumber = SetBorderStyle(oRenderTable, oSection.BorderStyle, oSection.Type, 0)
							End If
							If bIsNumber Then
								bIsNumber = SetLineSpacing(oRenderTable, oSection.LineSpacing, oSection.CustomSpacing)
								If bIsNumber Then
									bIsNumber = DisplaySectionOnPosition(oSection, oRenderTable)
								End If
							End If
							' A failed step discards the table; Cleanup then skips rendering
							' because oRenderTable is Nothing.
							If Not bIsNumber Then
								oRenderTable = Nothing
								GoTo Cleanup
							End If
						End If

						oRenderTable = New RenderTable(moDocument)

						oRenderTable.Style.WordWrap = oSection.WrapText
						oRenderTable.Style.TextAlignVert = AlignVertEnum.Top

						oTableRow = oRenderTable.Rows(lRowId)
						' A new group starts at table columns 0 and 1, for its first label and
						' value.
						lRowCntCnt = CInt(Fix(oColumn.OrderNo))
						lColCnt = 0
						lColCntDetails = 1
					End If

					With oRenderTable
						' Each section column takes two table columns in row 0: the header text at
						' the even index lColCnt and the value at the odd index lColCntDetails.
						' Three pairs use 0 to 5, and the spacer goes at 6.
						oTableCol = .Cols.Item(lColCnt)
						oTableColDetails = .Cols.Item(lColCntDetails)
						.Cols.Item(lColCnt).SizingMode = TableSizingModeEnum.Fixed
						.Cols.Item(lColCntDetails).SizingMode = TableSizingModeEnum.Fixed
						.Cols(lColCnt).Width = oColumn.Width
						.Cols(lColCntDetails).Width = oColumn.DetailWidth

						'Header
						bIsNumber = oColumn.HeaderFont.GetFont(oFont)
						' Marks row 0 as the repeating header; it holds both labels and values.
						.RowGroups(0, 1).Header = TableHeaderEnum.All
						If bIsNumber Then
							.Rows.Item(0).Item(lColCnt).Style.Font = oFont
							.Rows.Item(0).Item(lColCnt).Style.TextColor = oColumn.HeaderFontColor
							' Italic header text gets two trailing spaces.
							If oColumn.HeaderFont.Italic Then
								.Rows.Item(0).Item(lColCnt).Text = oColumn.HeaderText & "  "
							Else
								.Rows.Item(0).Item(lColCnt).Text = oColumn.HeaderText
							End If
							Select Case oColumn.HeaderAlignment
								Case mCommonGlobals.Alignments.LeftAlign
									.Rows.Item(0).Item(lColCnt).Style.TextAlignHorz = AlignHorzEnum.Left
								Case mCommonGlobals.Alignments.CenterAlign
									.Rows.Item(0).Item(lColCnt).Style.TextAlignHorz = AlignHorzEnum.Center
								Case mCommonGlobals.Alignments.RightAlign
									.Rows.Item(0).Item(lColCnt).Style.TextAlignHorz = AlignHorzEnum.Right
							End Select

							'Detail
							bIsNumber = oColumn.DetailFont.GetFont(oFont)

							If bIsNumber Then

								.Rows.Item(0).Item(lColCntDetails).Style.Font = oFont
								.Rows.Item(0).Item(lColCntDetails).Style.TextColor = oColumn.DetailFontColor
								Select Case oColumn.DetailAlignment
									Case mCommonGlobals.Alignments.LeftAlign
										.Rows.Item(0).Item(lColCntDetails).Style.TextAlignHorz = AlignHorzEnum.Left
									Case mCommonGlobals.Alignments.CenterAlign
										.Rows.Item(0).Item(lColCntDetails).Style.TextAlignHorz = AlignHorzEnum.Center
									Case mCommonGlobals.Alignments.RightAlign
										.Rows.Item(0).Item(lColCntDetails).Style.TextAlignHorz = AlignHorzEnum.Right
								End Select

								If oColumn.ColumnFormat = "String" Then
									' Same-row sections read a single value per column through
									' CellValue(ColId), with the same String/Date/pattern rules as
									' the other builder.
									.Rows.Item(0).Item(lColCntDetails).Text = CStr(oSection.CellValue(oColumn.ColId))
								ElseIf oColumn.ColumnFormat = "Date" Then
									.Rows.Item(0).Item(lColCntDetails).Text = CStr(oSection.CellValue(oColumn.ColId))
								Else
									bIsNmericVal = False
									If ("" & oSection.CellValue(oColumn.ColId)).ToString.Contains(sValForDisplay) Then
										bIsNmericVal = True
									Else
										bIsNmericVal = False
									End If
									dValue = 0
									If IsNumeric("" & oSection.CellValue(oColumn.ColId)) Then
										dValue = moGlobalGen.CDbl1("" & oSection.CellValue(oColumn.ColId))
										If bIsNmericVal Then
											.Rows.Item(0).Item(lColCntDetails).Text = sValForDisplay & Format(dValue, oColumn.ColumnFormat)
										Else
											.Rows.Item(0).Item(lColCntDetails).Text = Format(dValue, oColumn.ColumnFormat)
										End If
									Else
										.Rows.Item(0).Item(lColCntDetails).Text = CStr("" & oSection.CellValue(oColumn.ColId))
									End If
								End If
							Else
									msErrorMsg = oColumn.DetailFont.ErrorMessage
							End If
						Else
							msErrorMsg = oColumn.HeaderFont.ErrorMessage
						End If

						' A font failure drops the current group table and ends the walk through
						' Cleanup.
						If Not bIsNumber Then
							oRenderTable = Nothing
							GoTo Cleanup
						End If
					End With
					' Moves on to the next label/value pair of table columns.
					lColCnt += 2
					lColCntDetails += 2
				End If

				lCnt += 1
			End While

' Renders the last open group with the same spacer, border, alignment and spacing steps as the
' earlier groups. When no visible column was seen, or a step failed, oRenderTable is Nothing and
' bIsNumber keeps False.
Cleanup:
			If oRenderTable IsNot Nothing Then
				oTableCol = oRenderTable.Cols.Item(lColCnt)
				oRenderTable.Rows(0)(lColCnt).Text = Space(4)
				oTableCol.Style.TextColor = Color.Transparent

				If oSection.BorderStyle = EnumTableBorderStyle.BelowHeader Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.None Or oSection.BorderStyle = EnumTableBorderStyle.TopBottom Or oSection.BorderStyle = EnumTableBorderStyle.Top Then
					oTableCol.Style.GridLines.Left = New LineDef(Color.Transparent)
				Else
					oTableCol.Style.GridLines.Left = New LineDef(Color.Black)
				End If
				oTableCol.Style.GridLines.Bottom = New LineDef(Color.Transparent)
				oTableCol.Style.GridLines.Right = New LineDef(Color.Transparent)
				oTableCol.Style.GridLines.Top = New LineDef(Color.Transparent)
				oTableCol.Style.GridLines.Horz = New LineDef(Color.Transparent)
				oTableCol.Style.GridLines.Vert = New LineDef(Color.Transparent)
				oTableCol.Visible = True

				bIsNumber = AlignTable(oRenderTable, oSection.Align)
				If bIsNumber Then
					bIsNumber = SetBorderStyle(oRenderTable, oSection.BorderStyle, oSection.Type, 0)
				End If
				If bIsNumber Then
					bIsNumber = SetLineSpacing(oRenderTable, oSection.LineSpacing, oSection.CustomSpacing)
					If bIsNumber Then
						bIsNumber = DisplaySectionOnPosition(oSection, oRenderTable)
					End If
				End If
			End If

			' SkipLineAfter renders a block holding one space after the last group.
			If oSection.SkipLineAfter = True Then
				moDocument.RenderBlockText(" ")
			End If
			oSection.RenderComplete = bIsNumber

		Catch ex As Exception
			bIsNumber = False
			msErrorMsg = GetLangString(367)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & vbCrLf & GetLangString(308)
			End If
			moException.HandleException(ex)
		Finally
			sColumnFormat = ""
			RaiseEvent ShowStatus(sColumnFormat)
			Cursor.Current = Cursors.Default
			DisplaySectionValueOnSameRow = bIsNumber
		End Try
	End Function

	''' <summary>
	''' Method to return wether the report was printed or not
	''' </summary>
	Public Function PrintReport() As Boolean
		' Prints with a new PrinterSettings instance. Any exception just returns False, without
		' setting msErrorMsg or calling HandleException.
		Dim bIsnumber As Boolean = False
		Try
			moDocument.Print(New System.Drawing.Printing.PrinterSettings)
			bIsnumber = True
		Catch ex As Exception
			bIsnumber = False
		Finally
			PrintReport = bIsnumber
		End Try
	End Function
#End Region

End Class
