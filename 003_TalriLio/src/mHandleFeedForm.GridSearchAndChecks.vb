Option Strict Off
Option Explicit On

Imports Newtonsoft.Json.Linq
Imports PriroZo
Imports ZenroMex
Imports ElsaNix
Imports LanriVex
Imports System
Imports System.Data
Imports TortaNo
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Module mHandleFeedForm

#Region "Constants"

#End Region

#Region "Forms Components"


#End Region

#Region "Types"

	Public Enum ChangedComponentType As Integer
		CHO_B1_kd = 1
		dStarch_2 = 2
		dStarch_7 = 3
		Starch = 4
	End Enum

	Private Structure TabPageDetails
		Public StartColIndex As Integer
		Public EndRowIndex As Integer
	End Structure

#End Region

#Region "New Procedures"

	Friend Sub CheckAllFeedsFromGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)

		'DESCRIPTION:   This event fires when the Select All button is pressed on the Feeds WorkSheet.
		'               It checks all the feeds as being selected for data entry.  Select all
		'               function.
		Dim lnRow As Integer = 0

		Try

			'Check through all rows of the datagridview and set the check box value.
			If (dgvFeeds IsNot Nothing) Then
				If dgvFeeds.RowCount > 0 Then

					For lnRow = 0 To dgvFeeds.RowCount - 1
						dgvFeeds.Rows.Item(lnRow).Cells(msSelect).Value = True
					Next

				End If
			End If

			moBtn_UnSelectAll.Enabled = True
			moBtn_SelectAll.Enabled = False

			dgvFeeds.RefreshEdit()

		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	Friend Sub UnCheckAllFeedsFromGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)
		'DESCRIPTION:   This event fires when the UnSelect All button is pressed in the Feeds WorkSheet.
		'               It unchecks all the feeds currently being selected from grid.
		Dim lnRow As Integer = 0

		Try

			'Check through all rows of the datagridview making the value of box value false.
			If (dgvFeeds IsNot Nothing) Then
				If dgvFeeds.RowCount > 0 Then

					'Loop through each row.
					For lnRow = 0 To dgvFeeds.RowCount - 1
						dgvFeeds.Rows.Item(lnRow).Cells(msSelect).Value = False
					Next

					' RefreshEdit reloads the current cell and discards any pending edit. It is
					' skipped when the current cell is in either rate column, so an edit there is
					' kept.
					If dgvFeeds.Columns.Item(dgvFeeds.CurrentCell.ColumnIndex).Name <> cConstantsChemcalComponents.Rates_uNDF_For_CHO_C And dgvFeeds.Columns.Item(dgvFeeds.CurrentCell.ColumnIndex).Name <> cConstantsChemcalComponents.Rates_Use_UN_Ross Then
						dgvFeeds.RefreshEdit()
					End If
				End If
			End If

			If moBtn_SelectAll IsNot Nothing Then
				moBtn_SelectAll.Enabled = True
			End If
			If moBtn_UnSelectAll IsNot Nothing Then
				moBtn_UnSelectAll.Enabled = False
			End If

		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	Friend Sub ClearFeedFromGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)
		'DESCRIPTION:   The procedure handles the click events of the clear grid button.  It clears all the values from the datagrid.

		If dgvFeeds IsNot Nothing Then
			If (dgvFeeds.RowCount > 0) Then
				dgvFeeds.Rows.Clear()

				' With no rows, the grid search and the select buttons have nothing to act on.
				moGrpInSearchInGrid.Enabled = False
				moBtn_SelectAll.Enabled = False
				moBtn_UnSelectAll.Enabled = False

			End If

			moBtn_ShowData.Enabled = True
		End If

		'Code to clear search properties set.
		moCmb_GridSearchList.SelectedIndex = -1
		motxt_GridSearchText.Text = ""
	End Sub

	Friend Sub HandleGridCellContenctClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

		'TASK:	HandleGridCellContenctClick is called when the content of a cell
		'                in the Datagrid is clicked

		Dim lbValue As Boolean

		Try
			If e.RowIndex >= 0 Then
				If dgvFeeds.Columns.Item(e.ColumnIndex).Name = msSelect Then
					' EditedFormattedValue gives the state the click produced before it is
					' committed. A newly checked row makes Unselect All useful, and an unchecked
					' row makes Select All useful.
					lbValue = (dgvFeeds.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue = "true")
					If lbValue Then
						moBtn_UnSelectAll.Enabled = True
					Else
						moBtn_SelectAll.Enabled = True
					End If
					' The check is committed at once rather than when the cell loses focus, so the
					' cell value matches what the user sees.
					If dgvFeeds.CurrentCell.IsInEditMode Then
						dgvFeeds.CommitEdit(DataGridViewDataErrorContexts.Display)
						' A check box has no editing control to refresh, and Mono's grid throws on its refresh.
						If dgvFeeds.EditingControl IsNot Nothing Then dgvFeeds.RefreshEdit()
					End If
				End If
			End If

		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	Private Sub moDBSearchList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles moCmb_DBSearchList.SelectedIndexChanged

		Try
			'DESCRIPTION:   This function is called whenever the Search Items On DataBase on the
			'               feed datagrid form is changed.  It enables or disables the search text box.
			If moCmb_DBSearchList.Text = "" Then
				motxt_DBSearchText.Enabled = False
				motxt_DBSearchText.Text = ""
				moBtn_ShowData.Enabled = True
			Else
				moBtn_ShowData.Enabled = False
				motxt_DBSearchText.Enabled = True
			End If

		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	Private Sub moDBSearchText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles motxt_DBSearchText.TextChanged
		'DESCRIPTION:   This function is called whenever the Search box on the feed datagrid
		'               form is changed.
		If motxt_DBSearchText.Text <> "" Then
			moBtn_ShowData.Enabled = True
		Else
			moBtn_ShowData.Enabled = False
		End If

	End Sub

	Private Sub moSearchInGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles moBtn_SearchInGrd.Click

		Dim lsSearchText As String = ""

		Try
			'DESCRIPTION:   This function handles the search button event being clicked on the
			'               all raw materials.
			moSearch = New cSearch
			lsSearchText = motxt_GridSearchText.Text.Trim

			' The searched column's index must match its ordinal in moFeeds. A "Blank" column is
			' put at ordinal 1 so that the feed name sits at ordinal 2, matching
			' SourceSortedColumnIndex = 2.
			With moSearch
				.SourceSortedColumn = msFeedName
				.SourceSortedColumnIndex = 2
				' Blank is left in the table while more matches remain, so a repeated search finds
				' it already there. Adding it again would fail on the duplicate name.
				If Not moFeeds.Columns.Contains("Blank") Then
					moFeeds.Columns.Add("Blank")
				End If
				moFeeds.Columns.Item("Blank").SetOrdinal(1)
				moFeeds.Columns.Item(msFeedName).SetOrdinal(2)
				.SourceDataTable = moFeeds
				.SourceGrid = dgvFeeds
				.GetDataTableFirstRow(lsSearchText)

				' A match is known only by the search selecting a grid row. With no selected row,
				' the search is retried on the source ID.
				If dgvFeeds.SelectedRows.Count > 0 Then
					If moSearch.SearchNext Then
						moBtn_SearchNext.Enabled = True
					Else
						moBtn_SearchNext.Enabled = False
						' Blank is removed only once no further match exists. While SearchNext is
						' true it stays, so that GetDataTableNextRow sees the same column layout.
						moFeeds.Columns.Remove("Blank")
					End If
				Else
					moFeeds.Columns.Remove("Blank")

					.SourceSortedColumn = msSourceID
					.SourceSortedColumnIndex = 1
					' With Blank gone, SourceID is moved to ordinal 1 to match
					' SourceSortedColumnIndex = 1.
					moFeeds.Columns.Item(msSourceID).SetOrdinal(1)
					.SourceDataTable = moFeeds
					.SourceGrid = dgvFeeds
					.GetDataTableFirstRow(lsSearchText)

					If dgvFeeds.SelectedRows.Count > 0 Then
						If moSearch.SearchNext Then
							moBtn_SearchNext.Enabled = True
						Else
							moBtn_SearchNext.Enabled = False
						End If
					End If
				End If

			End With

		Catch ex As Exception
			moException.HandleException(ex)
		End Try

	End Sub

	Private Sub moGridSearchList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles moCmb_GridSearchList.SelectedIndexChanged
		'DESCRIPTION:   This function handles the selected changed function on the combo box
		'               to search the Feeds Data Grid.
		If moCmb_GridSearchList.Text = "" Then
			motxt_GridSearchText.Enabled = False
			moBtn_SearchNext.Enabled = False
			motxt_GridSearchText.Text = ""
			motxt_GridSearchText.Enabled = False
		Else
			motxt_GridSearchText.Enabled = True
		End If

	End Sub

	Private Sub moSearchNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles moBtn_SearchNext.Click
		'DESCRIPTION:   This function handles the search Next functionality.
		Try
			' This relies on moSearch from an earlier search. The button is enabled only after a
			' search has found a further match.
			moSearch.GetDataTableNextRow()
			If moSearch.SearchNext Then
				moBtn_SearchNext.Enabled = True
			Else
				moBtn_SearchNext.Enabled = False
			End If

		Catch ex As Exception
			moException.HandleException(ex)
		End Try
	End Sub

	Private Sub motxt_GridSearchText_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	Handles motxt_GridSearchText.KeyDown
		'DESCRIPTION:   Handles enter key press similar to mouse click.  Calls the SearchInGrid button click function.
		If e.KeyCode = Keys.Enter Then
			' Enter runs the same search as the button, passing the key arguments as plain event
			' arguments.
			moSearchInGrd_Click(sender, e)
		End If

	End Sub

	Private Sub motxt_GridSearchText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles motxt_GridSearchText.TextChanged
		'DESCRIPTION:   This function handles the text changed event  of the text box to search all materials in feeds form.
		If (motxt_GridSearchText.Text.Trim = "") Then
			moBtn_SearchInGrd.Enabled = False
			moBtn_SearchNext.Enabled = False
		Else
			moBtn_SearchInGrd.Enabled = True
			' Any change to the text disables Next, so Next never continues a search made with
			' different text.
			moBtn_SearchNext.Enabled = False
		End If

	End Sub

#End Region

#Region "New Subs"

	Friend Sub AddHandlers()

		Dim loSortHandler As New DataGridViewSortCompareEventHandler(AddressOf mGlobal.CustomSortCompare)

		Try
			' Each call attaches another handler, so this must run only once per grid.
			AddHandler dgvFeeds.SortCompare, loSortHandler
		Catch ex As Exception

		End Try

	End Sub

#End Region

End Module
