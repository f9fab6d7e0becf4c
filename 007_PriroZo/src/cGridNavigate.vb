Imports System.Windows.Forms
''' <summary>
''' Row stepping for a DataGridView that skips hidden rows. Every public move swallows its errors
''' through cException instead of raising them to the caller.
''' </summary>
<ComClass(cGridNavigate.ClassId, cGridNavigate.InterfaceId, cGridNavigate.EventsId)> _
Public Class cGridNavigate

    Public Const ClassId As String = "AE83C015-C309-4003-A0F6-B471F3E2E149"
    Public Const InterfaceId As String = "E3E08B4C-AA86-4be4-A993-E47B4C4E74AE"
    Public Const EventsId As String = "08B565DE-CD50-454b-BC11-CE56615A834A"

    Private moException As New cException
    Private Enum MoveStep
        First = 0
        Previous = 1
        NextMove = 2
        Last = 3
    End Enum
    ''' <summary>
    ''' Both fields are Shared, so every instance reads and clears the same search state.
    ''' </summary>
    Private Shared miSelectedRowIndex As Integer
    Private Shared mbSearch As Boolean
    Private muMoveStep As MoveStep

    Friend Shared Property SelectedRowIndex() As Integer
        Get
            Return miSelectedRowIndex
        End Get
        Set(value As Integer)
            miSelectedRowIndex = value
        End Set
    End Property

    Friend Shared Property Search As Boolean
        Get
            Return mbSearch
        End Get
        Set(value As Boolean)
            mbSearch = value
        End Set
    End Property

    ''' <summary>
    ''' A hidden first row is skipped forward to the first visible one before the grid scrolls to
    ''' it.
    ''' </summary>
    Public Sub MoveFirst(ByVal grd As DataGridView)
        Dim iRow As Integer
        Try
            muMoveStep = MoveStep.First
            With grd

                If .Rows.Count > 0 Then
                    iRow = 0
                    CheckVisibility(grd, iRow)
                    .FirstDisplayedScrollingRowIndex = .Rows(iRow).Index
                    .Refresh()
                    .CurrentCell = .Rows(iRow).Cells(0)
                    .Rows(iRow).Selected = True
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Public Sub MovePrevious(ByVal grd As DataGridView)
        Dim iRow As Integer
        Try
            muMoveStep = MoveStep.Previous
            With grd
                If .Rows.Count > 0 Then
                    ' After a search has set SelectedRowIndex to a row other than the current
                    ' cell, stepping starts from that row. The flag is cleared here, so only the
                    ' first move after a search uses it.
                    If mbSearch Then
                        If miSelectedRowIndex <> .CurrentCell.RowIndex Then
                            iRow = miSelectedRowIndex
                        Else
                            iRow = .CurrentCell.RowIndex
                        End If
                        mbSearch = False
                    Else
                        iRow = .CurrentCell.RowIndex
                    End If

                    ' When the current row is row 0, iRow becomes -1. The guard below then leaves
                    ' the selection unchanged.
                    iRow = iRow - 1
                    CheckVisibility(grd, iRow)
                    If iRow <> -1 Then
                        .Refresh()
                        .CurrentCell = .Rows(iRow).Cells(0)
                        .Rows(iRow).Selected = True
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Public Sub MoveNext(ByVal grd As DataGridView)
        Dim iRow As Integer
        Try
            muMoveStep = MoveStep.NextMove
            With grd
                ' A grid with a single row never moves.
                If .Rows.Count > 1 Then
                    If mbSearch Then
                        If miSelectedRowIndex <> .CurrentCell.RowIndex Then
                            iRow = miSelectedRowIndex
                        Else
                            iRow = .CurrentCell.RowIndex
                        End If
                        mbSearch = False
                    Else
                        iRow = .CurrentCell.RowIndex
                    End If

                    iRow = iRow + 1
                    ' Stepping past the last row does nothing, and no wrap-around takes place.
                    If iRow <= .Rows.Count - 1 Then
                        CheckVisibility(grd, iRow)
                        .Refresh()
                        .CurrentCell = .Rows(iRow).Cells(0)
                        .Rows(iRow).Selected = True
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Public Sub MoveLast(ByVal grd As DataGridView)
        Dim iRow As Integer
        Try
            muMoveStep = MoveStep.Last
            With grd
                ' At least two rows are needed, so a single-row grid is left as it is.
                If .Rows.Count >= 2 Then
                    iRow = .Rows.Count - 1
                    CheckVisibility(grd, iRow)
                    .FirstDisplayedScrollingRowIndex = .Rows(iRow).Index
                    .Refresh()
                    .CurrentCell = .Rows(iRow).Cells(0)
                    .Rows(iRow).Selected = True
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The step direction comes from muMoveStep, so each move sets it before calling this.
    ''' Recursion stops at the first visible row. Any exception is swallowed, leaving iRow at the
    ''' last index that was tried.
    ''' </summary>
    Private Sub CheckVisibility(ByRef grd As DataGridView, ByRef iRow As Integer)
        Try
            If Not grd.Rows(iRow).Visible Then

                ' Last and Previous search backwards. First and NextMove search forwards.
                If muMoveStep = MoveStep.Last Or muMoveStep = MoveStep.Previous Then
                    iRow = iRow - 1
                ElseIf muMoveStep = MoveStep.NextMove Or muMoveStep = MoveStep.First Then
                    iRow = iRow + 1
                End If
                CheckVisibility(grd, iRow)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
