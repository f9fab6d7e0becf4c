''' <summary>
''' Lists the report names for the report type held in mGlobal in a two-column grid, with a checkbox
''' column and a read-only name column, and lets the user tick one and accept it. On load the grid
''' columns and tooltips are built before the list is filled from cReport, and Accept stays disabled
''' until a box is ticked. Ticking a box clears the others, and the search button moves the current
''' cell to a case-insensitive exact name match. Accept writes the first ticked name to
''' mGlobal.gsSelectedReportName before closing. Most methods pass caught exceptions to moException.
''' </summary>
Public Class frmReportNameLookUp
  
#Region " Class Level Variables "

  ''' <summary>
  ''' Grid column indexes. SetGrid inserts the checkbox column at 0 and the name column at 1, and
  ''' several methods use the literals 0 and 1 directly, so these values must stay in step with
  ''' them.
  ''' </summary>
  Private Const miSelectCol As Integer = 0
  Private Const miReportNameCol As Integer = 1
  ''' <summary>
  ''' Report loader, created in ShowReportList and used only there.
  ''' </summary>
  Private mocReport As cReport
  Private moException As New PriroZo.cException

#End Region
#Region "Form Methods"

  Private Sub frmReportNameLookUp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub

  Private Sub frmReportNameLookUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Try
      ' Makes the Escape key and the Cancel button close the form.
      Me.CancelButton = Me.btnCancel
      Me.Text = GetLangString(75)
      Me.Show()
      Me.MaximizeBox = False
      ' The columns must exist before ShowReportList writes into the name column of each row.
      Me.SetGrid()
      Me.SetToolTip()
      Me.ShowReportList()
      Me.btnAccept.Enabled = False

      If cReport.ReportIcon IsNot Nothing Then Me.Icon = cReport.ReportIcon

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub ShowReportList()

    Dim lCount As Integer
    Dim iRow As Integer

    Try

      mocReport = New cReport

      ' The list read below depends on the report type held in mGlobal.
      mocReport.ReportType = mGlobal.gsReportType

      ' ReadReportList returns False on failure and leaves the reason in ErrorMessage, and the
      ' grid then stays empty.
      If mocReport.ReadReportList Then

        lCount = mocReport.ReportList.Count

        ' With no reports the search has nothing to find, so it is disabled. Accept also stays
        ' disabled, because no box can be ticked.
        If lCount = 0 Then

          btnFindVar.Enabled = False
          Exit Sub

        End If

        ' Rows are created up front so cells can be filled by index, with row i holding
        ' ReportList(i). For example, a count of 3 gives rows 0 to 2.
        Me.grdReports.RowCount = lCount

        For iRow = 0 To lCount - 1
          Me.grdReports(miReportNameCol, iRow).Value = mocReport.ReportList(iRow).ReportName
        Next iRow

      Else

        MsgBox(mocReport.ErrorMessage)

      End If

      mocReport = Nothing

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    Me.Close()

  End Sub

  Private Sub SetToolTip()

    Dim toolTip1 As New ToolTip()

    Try


      toolTip1.SetToolTip(Me.btnAccept, GetLangString(10))
      toolTip1.SetToolTip(Me.btnCancel, GetLangString(11))    'cancel
      toolTip1.SetToolTip(Me.btnFindVar, GetLangString(71))   'more

    Catch ex As Exception

      moException.HandleException(ex)

    End Try


  End Sub

  Private Sub SetGrid()

    Try

      AddColumnStyle(0, GetLangString(64), Me.grdReports, "CheckBox")
      AddColumnStyle(1, GetLangString(73), Me.grdReports, "TextBox")

      Me.grdReports.Columns(0).Width = 50
      Me.grdReports.Columns(1).Width = 300

      Me.grdReports.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
      ' No blank new row is appended, so RowCount equals the number of reports and the loops in
      ' the click handlers see only real rows.
      Me.grdReports.AllowUserToAddRows = False
      Me.grdReports.AllowUserToDeleteRows = False
      Me.grdReports.AllowUserToOrderColumns = False
      Me.grdReports.AllowUserToResizeColumns = False
      Me.grdReports.AllowUserToResizeRows = False
      Me.grdReports.SelectionMode = DataGridViewSelectionMode.CellSelect
      ' Only the checkbox column is editable.
      Me.grdReports.Columns(miReportNameCol).ReadOnly = True


      Me.grdReports.ScrollBars = ScrollBars.Vertical

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub AddColumnStyle(ByVal iColIndex As Integer, ByVal sHeaderText As String, ByVal grdName As DataGridView, ByVal ColumnStyle As String)

    Dim tColText As New DataGridViewTextBoxColumn
    Dim tColCheckBox As New DataGridViewCheckBoxColumn

    Try

      ' Any other style string adds no column.
      Select Case ColumnStyle
        Case "TextBox"

          With tColText
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewTextBoxCell
          End With
          grdName.Columns.Insert(iColIndex, tColText)

        Case "CheckBox"

          With tColCheckBox
            .HeaderText = sHeaderText
            .CellTemplate = New DataGridViewCheckBoxCell
          End With
          grdName.Columns.Insert(iColIndex, tColCheckBox)

      End Select

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

    Dim iRow As Integer

    Try

      ' Takes the first ticked row. If no row is ticked, the global name is left unchanged and the
      ' form still closes.
      For iRow = 0 To grdReports.RowCount - 1
        If Me.grdReports(miSelectCol, iRow).Value = True Then
          mGlobal.gsSelectedReportName = CStr(Me.grdReports(miReportNameCol, iRow).Value)
          Exit For
        End If
      Next iRow

      Me.Close()

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub btnFindVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindVar.Click

    Dim weFound As Boolean
    Dim iRow As Integer
    Dim sTemp As String
    Dim strReportName As String

    Try

      strReportName = InputBox("Search for a Report", "Enter Report Name")

      ' InputBox returns an empty string when cancelled or left blank, and either way no search is
      ' done.
      If strReportName = "" Then
        Me.grdReports.CurrentCell = Me.grdReports.Item("", 0)
        Exit Sub
      End If

      ' The match is whole-name and case-insensitive, so "sales summary" finds "Sales Summary" but
      ' "sales" does not.
      For iRow = 0 To grdReports.RowCount - 1
        sTemp = CStr(Me.grdReports.Rows(iRow).Cells(1).Value)
        If strReportName.ToLower = sTemp.ToLower Then
          Me.grdReports.CurrentCell = Me.grdReports.Item(1, iRow)
          weFound = True
          Exit Sub
        End If
        weFound = False
      Next iRow

      If Not weFound Then
        Me.grdReports.CurrentCell = Me.grdReports.Item("", 0)
        MsgBox(GetLangString(78))
      End If

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

  Private Sub grdReports_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdReports.CellContentClick

    Dim iRow As Integer
    Dim iChkBoxRow As Integer
    Dim iReportCount As Integer

    Try

      ' A click in the checkbox column resets every row whose committed Value is True to
      ' Unchecked. During CellContentClick the clicked box's new state is still an uncommitted
      ' edit, so only the clicked box can end up ticked.
      If e.ColumnIndex = 0 Then
        For iChkBoxRow = 0 To Me.grdReports.RowCount - 1
          If iChkBoxRow = e.RowIndex Then
            For iRow = e.RowIndex + 1 To Me.grdReports.RowCount - 1
              If Me.grdReports(0, iRow).Value = True Then
                Me.grdReports(0, iRow).Value = CheckState.Unchecked
              End If
            Next iRow
          End If
          If Me.grdReports(0, iChkBoxRow).Value = True Then
            Me.grdReports(0, iChkBoxRow).Value = CheckState.Unchecked
          End If
        Next iChkBoxRow
      End If

      ' Counting uses EditedFormattedValue so that the clicked box's pending state is included.
      ' Accept is enabled only when at least one box is ticked.
      iReportCount = 0

      For iRow = 0 To Me.grdReports.RowCount - 1
        If Me.grdReports(0, iRow).EditedFormattedValue = True Then
          iReportCount = iReportCount + 1
        End If
      Next iRow

      If iReportCount = 0 Then
        btnAccept.Enabled = False
      Else
        Me.btnAccept.Enabled = True
      End If

    Catch ex As Exception

      moException.HandleException(ex)

    End Try

  End Sub

#End Region


End Class
