' Presents the reports of the current report type in a grid of a tick-box column and a name
' column, so the user can tick one and accept its name into gsSelectedReportName. Loading builds
' the columns, tooltips and rows before showing the list, and Accept starts disabled. Each click
' in the tick column clears the committed ticks and counts pending ticks to enable or disable
' Accept. A search button moves the current cell to a row whose name matches typed text. Option
' Strict Off is needed because grid cell values are compared with True and assigned to strings
' late-bound.
Option Strict Off

Public Class frmReportNameLookUp

    ''' <summary>
    ''' Column indexes shared by grid setup, filling, searching and the tick logic; SetGrid inserts
    ''' the columns at these positions, so the values must stay 0 and 1 in this order.
    ''' </summary>
    Private Const miSelectCol As Int32 = 0
    Private Const miReportNameCol As Int32 = 1

    ''' <summary>
    ''' Holds the report reader only while ShowReportList runs; it is reset to Nothing once the rows
    ''' are copied into the grid.
    ''' </summary>
    Dim mocReport As cReport

    Private moException As New PriroZo.cException

    Private Sub frmReportNameLookUp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub frmReportNameLookUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.CancelButton = btnCancel

            ' Captions and tooltips come from the language string table through GetLangString
            ' rather than literal text.
            Me.Text = GetLangString(75)

            Me.Show()

            'Global Form Settings--------------------------
            Me.MaximizeBox = False
            SetGrid()
            SetToolTip()
            ShowReportList()
            ' Accept stays off until grdReports_CellContentClick finds at least one ticked row.
            btnAccept.Enabled = False

            'Set Report Icon
            If Not cReport.ReportIcon Is Nothing Then
                Me.Icon = cReport.ReportIcon
            End If
        Catch ex As Exception

            moException.HandleException(ex)

        End Try


    End Sub

    Private Sub ShowReportList()

        Dim iRows As Int32
        Dim iReportTypeCount As Int32

        Try

            mocReport = New cReport
            ' The global gsReportType decides which type of report ReadReportList loads.
            mocReport.ReportType = gsReportType

            ' ReadReportList reports failure by returning False, with the reason in ErrorMessage.
            If mocReport.ReadReportList Then
                iRows = mocReport.ReportList.Count
                ' With no reports there is nothing to search, so the search button is disabled and
                ' the grid keeps zero rows.
                If iRows = 0 Then
                    btnFindVar.Enabled = False
                    Exit Sub
                Else
                    ' RowCount is set first so that every cell indexed in the loop already exists;
                    ' grid row i gets ReportList(i).
                    grdReports.RowCount = iRows
                    For iReportTypeCount = 0 To iRows - 1
                        grdReports(miReportNameCol, iReportTypeCount).Value = mocReport.ReportList(iReportTypeCount).ReportName
                    Next
                End If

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

        Dim oToolTip As New ToolTip

        Try

            oToolTip.SetToolTip(btnAccept, GetLangString(10))
            oToolTip.SetToolTip(btnCancel, GetLangString(11))
            oToolTip.SetToolTip(btnFindVar, GetLangString(71))

        Catch exp As Exception

            moException.HandleException(exp)

        End Try

    End Sub

    Private Sub SetGrid()

        Try

            ' The tick column is inserted at index 0 before the name column at index 1, so each
            ' Insert position is valid when it runs.
            AddColumnStyle(miSelectCol, GetLangString(64), grdReports, "CheckBox")
            AddColumnStyle(miReportNameCol, GetLangString(73), grdReports, "TextBox")

            'Set grid proporties
            grdReports.Columns(miSelectCol).Width = 50
            grdReports.Columns(miReportNameCol).Width = 300

            'disable sorting
            grdReports.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            'disable row deletion
            grdReports.AllowUserToAddRows = False
            grdReports.AllowUserToDeleteRows = False
            grdReports.AllowUserToOrderColumns = False
            grdReports.AllowUserToResizeColumns = False
            grdReports.AllowUserToResizeRows = False

            grdReports.SelectionMode = DataGridViewSelectionMode.CellSelect

            'Set readonly columns

            grdReports.Columns(1).ReadOnly = True

            'Set the scroll bars
            grdReports.ScrollBars = ScrollBars.Vertical


        Catch exp As Exception
            moException.HandleException(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts a column of the given kind at iColIndex; a ColumnStyle other than "TextBox" or
    ''' "CheckBox" adds no column.
    ''' </summary>
    Private Sub AddColumnStyle(ByVal iColIndex As Int32, ByVal sHeaderText As String, _
                                   ByVal grdName As DataGridView, ByVal ColumnStyle As String)

        Dim oColumnTextBoxStyle As New DataGridViewTextBoxColumn
        Dim oColumnCheckBoxStyle As New DataGridViewCheckBoxColumn

        Try

            Select Case ColumnStyle

                Case "TextBox"

                    With oColumnTextBoxStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewTextBoxCell
                    End With

                    grdName.Columns.Insert(iColIndex, oColumnTextBoxStyle)

                Case "CheckBox"

                    With oColumnCheckBoxStyle
                        .HeaderText = sHeaderText
                        .CellTemplate = New DataGridViewCheckBoxCell
                    End With


                    grdName.Columns.Insert(iColIndex, oColumnCheckBoxStyle)

            End Select

        Catch exp As Exception
            moException.HandleException(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the name from the first ticked row, scanning from the top. If no row is ticked,
    ''' gsSelectedReportName keeps its earlier value, and the form still closes.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Dim RowCounter As Int32

        Try

            For RowCounter = 0 To grdReports.RowCount - 1
                If grdReports.Item(miSelectCol, RowCounter).Value = True Then
                    gsSelectedReportName = grdReports.Item(miReportNameCol, RowCounter).Value
                    Exit For
                End If
            Next
            Me.Close()

        Catch exp As Exception
            moException.HandleException(exp)
        End Try


    End Sub

    Private Sub btnFindVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindVar.Click

        Dim bFoundVar As Boolean
        Dim RowCounter As Int32
        Dim ReportColVarName As String
        Dim ReportNameVarSearchFor As String


        Try
            ' InputBox returns an empty string when the user cancels or enters nothing, and both
            ' cases are handled by the check below.
            ReportNameVarSearchFor = InputBox("Search for a Report", "Enter Report Name")

            If ReportNameVarSearchFor = "" Then
                grdReports.CurrentCell = grdReports.Item("", 0)
                Exit Sub
            End If

            For RowCounter = 0 To grdReports.RowCount - 1
                ReportColVarName = grdReports.Rows(RowCounter).Cells(1).Value

                ' The match is case-insensitive but must be the whole name, for example "sales"
                ' matches "Sales" but not "Sales 2020". The first matching row becomes the current
                ' cell.
                If ReportNameVarSearchFor.ToLower = ReportColVarName.ToLower Then
                    grdReports.CurrentCell = grdReports.Item(1, RowCounter)
                    bFoundVar = True
                    Exit Sub
                Else
                    bFoundVar = False
                End If
            Next RowCounter

            ' Reached only when the loop ends without a match, because a match leaves the method
            ' at once.
            If bFoundVar = False Then
                grdReports.CurrentCell = grdReports.Item("", 0)
                MsgBox(GetLangString(78))
                Exit Sub
            End If


        Catch exp As Exception
            moException.HandleException(exp)
        End Try

    End Sub


    Private Sub grdReports_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdReports.CellContentClick

        Dim RowCounter As Int32
        Dim RowCounter2 As Int32
        Dim iRowSelected As Int32

        Try

            ' At CellContentClick the clicked box's new state is still a pending edit, so Value
            ' holds committed states. Clearing every committed tick, the clicked row's earlier
            ' value included, leaves the pending edit as the only tick.
            If e.ColumnIndex = miSelectCol Then
                For RowCounter = 0 To grdReports.RowCount - 1
                    If RowCounter = e.RowIndex Then
                        For RowCounter2 = e.RowIndex + 1 To grdReports.RowCount - 1
                            If grdReports.Item(miSelectCol, RowCounter2).Value = True Then
                                grdReports.Item(miSelectCol, RowCounter2).Value = CheckState.Unchecked
                            End If
                        Next
                    End If
                    If grdReports.Item(miSelectCol, RowCounter).Value = True Then
                        grdReports.Item(miSelectCol, RowCounter).Value = CheckState.Unchecked
                    End If
                Next
            End If

            'Count the ticked rows
            iRowSelected = 0
            For RowCounter = 0 To grdReports.RowCount - 1
                ' EditedFormattedValue includes the pending edit of the clicked box, which Value
                ' does not yet show. Example: A is ticked and the user clicks B. The loop above
                ' clears A, B's pending tick counts as 1, and Accept is enabled.
                If grdReports.Item(miSelectCol, RowCounter).EditedFormattedValue = True Then
                    iRowSelected = iRowSelected + 1
                End If
            Next

            If iRowSelected = 0 Then
                btnAccept.Enabled = False
            Else
                btnAccept.Enabled = True
            End If


        Catch exp As Exception
            moException.HandleException(exp)
        End Try

    End Sub

End Class
