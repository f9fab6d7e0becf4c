' Searches a data table for values in one chosen column and steps through the matches in a bound
' DataGridView, selecting one matching grid row per call. The caller sets the form, grid, data set
' or table, sorted column name, index and sort order through write-only properties. It then calls
' GetFirstRow, which reads the data set's first table through the form's CurrencyManager, or
' GetDataTableFirstRow, which compares grid cell values with SourceDataTable, and follows it with
' the matching Next method. The First call builds a filter with SelectDataType, stores the Select
' result in moDataRowFound and resets the shared counters, and each Next call resumes from
' miGridLastRowIndex. SearchNext turns False once as many matches have been visited as Select
' returned, or when the input is invalid.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
''' <summary>
''' Exposed to COM through the ComClass attribute with the three GUID constants below; all search
''' state lives in instance fields, so one instance tracks one search at a time.
''' </summary>
<ComClass(cSearch.ClassId, cSearch.InterfaceId, cSearch.EventsId)> Public Class cSearch

    Public Const ClassId As String = "8F0E8C98-077F-4bd1-AF4B-99E479202B46"
    Public Const InterfaceId As String = "F7990536-98B6-48e1-A59A-D77D30A7C56D"
    Public Const EventsId As String = "E3281C73-DE29-4e54-AA6D-6F009071E8D8"

    ''' <summary>
    ''' True while more matches remain for a Next call; read through SearchNext.
    ''' </summary>
    Dim mbNext As Boolean
    Dim moDataTable As DataTable
    ''' <summary>
    ''' Rows returned by DataTable.Select for the current filter; set by the First methods and
    ''' dereferenced by the Next methods, so a First call has to come first.
    ''' </summary>
    Dim moDataRowFound() As DataRow
    ''' <summary>
    ''' Filter built by SelectDataType; Nothing when the search text does not fit the column type,
    ''' which skips the search. It is not cleared at the start of a First call, so if no column
    ''' index equals miSourceSortedColumnIndex the previous filter is used again.
    ''' </summary>
    Dim msFilterExpression As String
    Dim moSourceForm As Form
    Dim moSourceDataSet As DataSet
    Dim msSourceSortedColumn As String
    ''' <summary>
    ''' Column position used both to pick the data type and to compare values between grid or view
    ''' rows and found rows.
    ''' </summary>
    Dim miSourceSortedColumnIndex As Integer
    Dim moSourceGrid As DataGridView
    Dim mbSearchFound As Boolean
    ''' <summary>
    ''' One past the grid index of the last matched row, so the next search starts after it; 0 means
    ''' no match has been recorded yet.
    ''' </summary>
    Dim miGridLastRowIndex As Integer
    ''' <summary>
    ''' Count of matches visited so far; compared with moDataRowFound.Length to clear mbNext.
    ''' </summary>
    Dim miDataRowLastRowIndex As Integer
    Dim msSortOrder As String

    Dim msErrorMessage As String = ""
    ''' <summary>
    ''' True gives a contains match (%text%) and False a prefix match (text%), for string columns
    ''' only.
    ''' </summary>
    Dim mbSearchTypeEntireString As Boolean = True
    ''' <summary>
    ''' Last text passed to SelectDataType; GetNextRow only moves the selection when it is
    ''' non-empty.
    ''' </summary>
    Dim msSearchString As String = ""
    Dim moException As New cException

    Public Sub New()
        MyBase.New()
        ' Sets ShowMessage on the handler that receives the exceptions caught by every method
        ' below.
        moException.ShowMessage = True
    End Sub

    Public WriteOnly Property SearchTypeEntireString() As Boolean
        Set(ByVal Value As Boolean)
            mbSearchTypeEntireString = Value
        End Set
    End Property
    Public WriteOnly Property SourceForm() As Form
        Set(ByVal Value As Form)
            moSourceForm = Value
        End Set
    End Property
    Public WriteOnly Property SourceDataSet() As DataSet
        Set(ByVal Value As DataSet)
            moSourceDataSet = Value
        End Set
    End Property
    Public WriteOnly Property SourceSortedColumn() As String
        Set(ByVal Value As String)
            msSourceSortedColumn = Value
        End Set
    End Property
    Public WriteOnly Property SourceSortedColumnIndex() As Integer
        Set(ByVal Value As Integer)
            miSourceSortedColumnIndex = Value
        End Set
    End Property
    Public WriteOnly Property SourceGrid() As DataGridView
        Set(ByVal Value As DataGridView)
            moSourceGrid = Value
        End Set
    End Property
    Public ReadOnly Property SearchNext() As Boolean
        Get
            SearchNext = mbNext
        End Get
    End Property
    ''' <summary>
    ''' Set only by the First methods; Next calls leave it unchanged.
    ''' </summary>
    Public ReadOnly Property SearchFound() As Boolean
        Get
            SearchFound = mbSearchFound
        End Get
    End Property
    ''' <summary>
    ''' Used as the search table by GetDataTableFirstRow; GetFirstRow overwrites it with the first
    ''' table of SourceDataSet.
    ''' </summary>
    Public WriteOnly Property SourceDataTable() As DataTable
        Set(ByVal Value As DataTable)
            moDataTable = Value
        End Set
    End Property
    Public WriteOnly Property SourceSortedOrder() As String
        Set(ByVal Value As String)
            msSortOrder = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing in this class clears msErrorMessage, so it keeps the last message even after a later
    ''' successful search.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' Starts a search over the data set's first table: matches are sought in the order of that
    ''' table's DefaultView, up to the CurrencyManager's count, and the view row index is used as
    ''' the grid row index. The CurrencyManager is fetched outside the Try, so a missing form or
    ''' grid raises to the caller.
    ''' </summary>
    Public Sub GetFirstRow(ByVal sSearchString As String)
        Dim moCurrencyMgr As CurrencyManager = moSourceForm.BindingContext.Item(moSourceGrid.DataSource)
        Dim moDataRowView As DataRowView
        Dim bFoundRow As Boolean
        Dim lDataColumn As Integer
        Dim lDataFoundRow As Integer
        Dim lGridRow As Integer

        Try

            lGridRow = 0
            lDataFoundRow = 0
            miDataRowLastRowIndex = 0
            miGridLastRowIndex = 0
            ' Flags are reset before SelectDataType runs, so the False values it sets for invalid
            ' input are what the caller sees.
            mbNext = True
            bFoundRow = False
            mbSearchFound = False

            moCurrencyMgr.Refresh()  'force binding ,updating datasource

            ' Clears selection on grid row 0, since lDataFoundRow is still 0 here; an empty grid
            ' throws and ends in the Catch.
            moSourceGrid.Rows.Item(lDataFoundRow).Selected = False

            moDataRowFound = Nothing
            moDataTable = moSourceDataSet.Tables(0)

            ' Only the column at miSourceSortedColumnIndex matters; its .NET type name, such as
            ' Int32, String or DateTime, picks the filter form.
            For lDataColumn = 0 To moDataTable.Columns.Count - 1
                'If string Like filter Then the acutal column data type is the data type value it should be selected by the
                'selecttype procedure for the search and commit.
                If lDataColumn = miSourceSortedColumnIndex Then
                    SelectDataType(sSearchString, moDataTable.Columns(lDataColumn).DataType.Name)
                    Exit For
                End If
            Next lDataColumn
            ' When SelectDataType rejected the input the filter is Nothing and nothing further
            ' happens; the flags it set stand.
            If Not msFilterExpression Is Nothing Then
                moDataRowFound = moDataTable.Select(msFilterExpression)
                If moDataRowFound.Length <> 0 Then
                    moDataRowView = moSourceDataSet.Tables(0).DefaultView.Item(moCurrencyMgr.Position)

                    ' The outer loop walks view rows in display order and the inner loop tests
                    ' each found row, so the first view row whose sorted-column text equals any
                    ' found row's text wins. Matching is by value, not row identity: with found
                    ' values A and B and view order B, C, A, view row 0 matches first.
                    For lDataFoundRow = 0 To moCurrencyMgr.Count - 1
                        For lGridRow = 0 To moDataRowFound.GetUpperBound(0)
                            moDataRowView = moSourceDataSet.Tables(0).DefaultView.Item(lDataFoundRow)
                            If moDataRowView.Item(miSourceSortedColumnIndex).ToString = moDataRowFound(lGridRow).Item(miSourceSortedColumnIndex).ToString Then
                                moSourceGrid.Refresh() 'force updating grid in case informaton is outdate in the grid
                                'resolve a problem when updating grid there is no current row
                                moSourceGrid.CurrentCell = moSourceGrid.Rows.Item(lDataFoundRow).Cells(moSourceGrid.Columns.Count - 1)
                                moSourceGrid.Rows(lDataFoundRow).Selected = True
                                mbSearchFound = True
                                ' The matched index is published to cGridNavigate together with
                                ' its Search flag.
                                cGridNavigate.SelectedRowIndex = lDataFoundRow
                                cGridNavigate.Search = True
                                ' Stores index plus one so GetNextRow starts after this row; with
                                ' three found rows the counter reaches 3 on the third match and
                                ' mbNext turns False.
                                miGridLastRowIndex = lDataFoundRow + 1
                                miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                                If miDataRowLastRowIndex = moDataRowFound.Length Then
                                    mbNext = False
                                End If
                                bFoundRow = True
                                Exit For
                            End If
                        Next 'lGridRow
                        If bFoundRow Then
                            Exit For
                        End If
                    Next lDataFoundRow
                Else
                    ' No rows matched: clear the selection of each row's last cell, disable Next
                    ' and record the GetLangString(124) text.
                    For lGridRow = 0 To moSourceGrid.Rows.Count - 1
                        moSourceGrid.Rows(lGridRow).Cells(moSourceGrid.Columns.Count - 1).Selected = False
                    Next lGridRow

                    mbNext = False
                    mbSearchFound = False
                    msErrorMessage = GetLangString(124)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as GetFirstRow, but it searches SourceDataTable and compares against the values
    ''' held in the grid's cells, walking grid rows up to RowCount, so the match index comes
    ''' straight from the grid rather than from a view.
    ''' </summary>
    Public Sub GetDataTableFirstRow(ByVal sSearchString As String)
        Dim bFoundRow As Boolean
        Dim lDataColumn As Integer
        Dim lDataFoundRow As Integer
        Dim lGridRow As Integer
        Dim moGridRow As DataGridViewRow

        Try

            lGridRow = 0
            lDataFoundRow = 0
            miDataRowLastRowIndex = 0
            miGridLastRowIndex = 0
            mbNext = True
            bFoundRow = False
            mbSearchFound = False

            moSourceGrid.Rows.Item(lDataFoundRow).Selected = False

            moDataRowFound = Nothing

            For lDataColumn = 0 To moDataTable.Columns.Count - 1
                'If string Like filter Then the acutal column data type is the data type value it should be selected by the
                'selecttype procedure for the search and commit.
                If lDataColumn = miSourceSortedColumnIndex Then
                    SelectDataType(sSearchString, moDataTable.Columns(lDataColumn).DataType.Name)
                    Exit For
                End If
            Next lDataColumn
            If Not msFilterExpression Is Nothing Then
                moDataRowFound = moDataTable.Select(msFilterExpression)
                If moDataRowFound.Length <> 0 Then
                    For lDataFoundRow = 0 To moSourceGrid.RowCount - 1
                        For lGridRow = 0 To moDataRowFound.GetUpperBound(0)
                            ' Re-applies the view sort as column plus order on every inner
                            ' iteration before the row is read; for example, Name and DESC give
                            ' "Name DESC".
                            moDataTable.DefaultView.Sort = msSourceSortedColumn & " " & msSortOrder
                            moGridRow = moSourceGrid.Rows(lDataFoundRow)
                            ' Cells with no value are skipped, so ToString is never called on
                            ' Nothing.
                            If Not moGridRow.Cells(miSourceSortedColumnIndex).Value Is Nothing Then
                                If moGridRow.Cells(miSourceSortedColumnIndex).Value.ToString = moDataRowFound(lGridRow).Item(miSourceSortedColumnIndex).ToString Then
                                    moSourceGrid.Refresh() 'force updating grid in case informaton is outdate in the grid
                                    ' CurrentCell is set only on visible rows, since DataGridView
                                    ' rejects an invisible current cell; the row is still selected
                                    ' either way.
                                    If moSourceGrid.Rows(lDataFoundRow).Visible Then                        'resolve a problem when updating grid there is no current row
                                        moSourceGrid.CurrentCell = moSourceGrid.Rows(lDataFoundRow).Cells(0) 'must set to first cell
                                    End If
                                    moSourceGrid.Rows(lDataFoundRow).Selected = True
                                    mbSearchFound = True
                                    cGridNavigate.SelectedRowIndex = lDataFoundRow
                                    cGridNavigate.Search = True
                                    miGridLastRowIndex = lDataFoundRow + 1
                                    miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                                    If miDataRowLastRowIndex = moDataRowFound.Length Then
                                        mbNext = False
                                    End If
                                    bFoundRow = True
                                    Exit For
                                End If
                            End If
                        Next 'lGridRow
                        If bFoundRow Then
                            Exit For
                        End If
                    Next lDataFoundRow
                Else
                    For lGridRow = 0 To moSourceGrid.Rows.Count - 1
                        moSourceGrid.Rows(lGridRow).Cells(moSourceGrid.Columns.Count - 1).Selected = False
                    Next lGridRow

                    mbNext = False
                    mbSearchFound = False
                    msErrorMessage = GetLangString(124)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the search text into a DataTable.Select filter on msSourceSortedColumn, based on the
    ''' column's type name; the brackets let column names with spaces through.
    ''' </summary>
    Private Sub SelectDataType(ByVal sSearchString As String, ByVal sDataType As String)
        Dim numberRealStr As String = "0.0"
        Try
            Select Case sDataType
                ' Numeric columns need numeric text; CDec followed by InvariantCulture writes it
                ' with a "." decimal point as Select expects, so "42" on a Qty column gives [Qty]
                ' = 42.
                Case "Int16", "Int32", "Int64", "Single", "Double", "Decimal", "Byte", "SByte", "UInt16", "UInt32", "UInt64"
                    If IsNumeric(sSearchString) Then
                        msFilterExpression = "[" & msSourceSortedColumn & "] = " & CDec(sSearchString).ToString(System.Globalization.CultureInfo.InvariantCulture) & ""
                    Else
                        msFilterExpression = Nothing
                        mbSearchFound = False
                        mbNext = False
                        msErrorMessage = GetLangString(125)
                    End If
                Case "String"
                    ' Single quotes are doubled to keep the literal intact, so a'b becomes a''b.
                    ' Text ab gives [Name] Like '%ab%' for an entire-string search and [Name] Like
                    ' 'ab%' otherwise.
                    If mbSearchTypeEntireString Then msFilterExpression = "[" & msSourceSortedColumn & "] Like '%" & Replace(sSearchString, "'", "''") & "%'" Else msFilterExpression = "[" & msSourceSortedColumn & "] Like '" & Replace(sSearchString, "'", "''") & "%'"
                Case "DateTime"
                    If IsDate(sSearchString) Then
                        ' Dates go between # marks in invariant MM/dd/yyyy HH:mm:ss form, so the
                        ' match is an exact equality that includes the time part.
                        msFilterExpression = "[" & msSourceSortedColumn & "] = #" & CDate(sSearchString).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    Else
                        msFilterExpression = Nothing
                        mbSearchFound = False
                        mbNext = False
                        msErrorMessage = GetLangString(125)
                    End If
                ' Any other column type, such as Boolean, cannot be searched and is reported like
                ' invalid input.
                Case Else
                    msFilterExpression = Nothing
                    mbSearchFound = False
                    mbNext = False
                    msErrorMessage = GetLangString(125)
            End Select
            ' Stored even when the text was rejected, so GetNextRow sees the latest text.
            msSearchString = sSearchString
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Continues a GetFirstRow search from the row after the last match, using the same view-order,
    ''' match-by-value comparison. SearchFound is not touched. When no later row matches, the
    ''' previous selection is already cleared and the counters stay as they were.
    ''' </summary>
    Public Sub GetNextRow()
        Dim moCurrencyMgr As CurrencyManager = moSourceForm.BindingContext.Item(moSourceGrid.DataSource)
        Dim moDataRowView As DataRowView
        Dim bFoundRow As Boolean
        Dim lDataFoundRow As Integer
        Dim lGridRow As Integer

        Try
            bFoundRow = False

            ' Deselects the previous match at index minus one; when no match was recorded, row 0
            ' is cleared instead.
            If miGridLastRowIndex <> 0 Then
                moSourceGrid.Rows(miGridLastRowIndex - 1).Selected = False
            Else
                moSourceGrid.Rows(miGridLastRowIndex).Selected = False
            End If

            If moDataRowFound.Length <> 0 Then
                moDataRowView = moSourceDataSet.Tables(0).DefaultView.Item(moCurrencyMgr.Position)

                For lDataFoundRow = miGridLastRowIndex To moCurrencyMgr.Count - 1
                    For lGridRow = 0 To moDataRowFound.GetUpperBound(0)
                        moDataRowView = moSourceDataSet.Tables(0).DefaultView.Item(lDataFoundRow)
                        If moDataRowView.Item(miSourceSortedColumnIndex).ToString = moDataRowFound(lGridRow).Item(miSourceSortedColumnIndex).ToString Then
                            moSourceGrid.Refresh() 'force updating grid in case informaton is outdate in the grid
                            moSourceGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect  'selection of row and column will jumped between row and column when tab rolled cells
                            If msSearchString <> "" And moSourceGrid.SelectedRows.Count > 0 Then 'grid can be empty we do not wnat runtime error here
                                moSourceGrid.CurrentCell = moSourceGrid.Rows(lDataFoundRow).Cells(moSourceGrid.Columns.Count - 1)   'resolve a problem when updating grid there is no current row
                            End If
                            If msSearchString <> "" Then moSourceGrid.Rows(lDataFoundRow).Selected = True    'resolve blink when select in different rows and keeps in the same row when you navigate using tab
                            cGridNavigate.SelectedRowIndex = lDataFoundRow
                            cGridNavigate.Search = True
                            miGridLastRowIndex = lDataFoundRow + 1
                            miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                            ' Same end-of-matches test as the First methods: with 2 found rows,
                            ' the First call brings the counter to 1 and this call to 2, which
                            ' disables Next.
                            If miDataRowLastRowIndex = moDataRowFound.Length Then
                                mbNext = False 'disable Next button
                            End If
                            bFoundRow = True
                            Exit For
                        End If
                    Next lGridRow
                    If bFoundRow Then
                        Exit For
                    End If
                Next lDataFoundRow
            Else
                ' Select returned no rows: clear last-cell selection and keep Next disabled.
                For lGridRow = 0 To moSourceGrid.Rows.Count - 1
                    moSourceGrid.Rows(lGridRow).Cells(moSourceGrid.Columns.Count - 1).Selected = False

                Next lGridRow
                mbNext = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of GetNextRow for GetDataTableFirstRow: it resumes over grid rows from
    ''' miGridLastRowIndex, comparing cell values with found rows and skipping empty cells. Unlike
    ''' GetNextRow, it sets RowHeaderSelect and selects the matched row whatever the search text.
    ''' </summary>
    Public Sub GetDataTableNextRow()
        Dim bFoundRow As Boolean
        Dim lDataFoundRow As Integer
        Dim lGridRow As Integer
        Dim moGridRow As DataGridViewRow

        Try
            bFoundRow = False

            If miGridLastRowIndex <> 0 Then
                moSourceGrid.Rows(miGridLastRowIndex - 1).Selected = False
            Else
                moSourceGrid.Rows(miGridLastRowIndex).Selected = False
            End If
            If moDataRowFound.Length <> 0 Then
                ' The row count comes from the grid, so the index used for selection and for
                ' cGridNavigate is a grid index.
                For lDataFoundRow = miGridLastRowIndex To moSourceGrid.RowCount - 1
                    For lGridRow = 0 To moDataRowFound.GetUpperBound(0)
                        moGridRow = moSourceGrid.Rows(lDataFoundRow)

                        If Not moGridRow.Cells(miSourceSortedColumnIndex).Value Is Nothing Then
                            If moGridRow.Cells(miSourceSortedColumnIndex).Value.ToString = moDataRowFound(lGridRow).Item(miSourceSortedColumnIndex).ToString Then
                                moSourceGrid.Refresh() 'force updating grid in case informaton is outdate in the grid
                                moSourceGrid.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect  'selection of row and column will jumped between row and column when tab rolled cells

                                If moSourceGrid.Rows(lDataFoundRow).Visible Then
                                    moSourceGrid.CurrentCell = moSourceGrid.Rows(lDataFoundRow).Cells(0) 'must set to first cell
                                End If
                                moSourceGrid.Rows(lDataFoundRow).Selected = True  'resolve blink when select in different rows and keeps in the same row when you navigate using tab
                                cGridNavigate.SelectedRowIndex = lDataFoundRow
                                cGridNavigate.Search = True
                                miGridLastRowIndex = lDataFoundRow + 1
                                miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                                If miDataRowLastRowIndex = moDataRowFound.Length Then
                                    mbNext = False 'disable Next button
                                End If
                                bFoundRow = True
                                Exit For
                            End If
                        End If
                    Next lGridRow
                    If bFoundRow Then
                        Exit For
                    End If
                Next lDataFoundRow
            Else
                ' Select returned no rows: clear last-cell selection on every row and keep Next
                ' disabled.
                For lGridRow = 0 To moSourceGrid.Rows.Count - 1
                    moSourceGrid.Rows(lGridRow).Cells(moSourceGrid.Columns.Count - 1).Selected = False
                Next lGridRow
                mbNext = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
