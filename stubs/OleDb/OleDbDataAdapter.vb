' Stands in for System.Data.OleDb's OleDbDataAdapter, OleDbCommandBuilder, OleDbRowUpdatedEventArgs
' and OleDbRowUpdatedEventHandler with the Jet provider, which Mono does not implement. Fill, FillSchema
' and Update are ADO.NET's own (DbDataAdapter, DbCommandBuilder) over the OleDbCommand stand-in.
' Written from PriroZo.cDatabase, with only the members it uses. Their bases, SqliteBackedDataAdapter
' and SqliteBackedCommandBuilder, are shared with the SqlClient stand-in (stubs/SqlClient).
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public Delegate Sub OleDbRowUpdatedEventHandler(ByVal sender As Object, ByVal e As OleDbRowUpdatedEventArgs)


    Public NotInheritable Class OleDbRowUpdatedEventArgs
        Inherits RowUpdatedEventArgs

        Public Sub New(ByVal oDataRow As DataRow, ByVal oCommand As IDbCommand, ByVal uStatementType As StatementType, ByVal oTableMapping As DataTableMapping)
            MyBase.New(oDataRow, oCommand, uStatementType, oTableMapping)
        End Sub

    End Class


    Public MustInherit Class SqliteBackedDataAdapter
        Inherits DbDataAdapter

        ' The command builder hands its generated command to Update through this event.
        Friend Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Protected Overrides Sub OnRowUpdating(ByVal e As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, e)
        End Sub

    End Class


    Public NotInheritable Class OleDbDataAdapter
        Inherits SqliteBackedDataAdapter

        Public Event RowUpdated As OleDbRowUpdatedEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSelectCommandText As String, ByVal oConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(sSelectCommandText, oConnection)
        End Sub

        Protected Overrides Function CreateRowUpdatedEvent(ByVal oDataRow As DataRow, ByVal oCommand As IDbCommand, ByVal uStatementType As StatementType, ByVal oTableMapping As DataTableMapping) As RowUpdatedEventArgs
            Return New OleDbRowUpdatedEventArgs(oDataRow, oCommand, uStatementType, oTableMapping)
        End Function

        Protected Overrides Sub OnRowUpdated(ByVal e As RowUpdatedEventArgs)
            RaiseEvent RowUpdated(Me, CType(e, OleDbRowUpdatedEventArgs))
        End Sub

    End Class


    Public MustInherit Class SqliteBackedCommandBuilder
        Inherits DbCommandBuilder

        ' Rows are found by their key alone: values SQLite stores as text (dates) need not compare
        ' equal to what was read.
        Protected Sub New(ByVal oAdapter As SqliteBackedDataAdapter)
            ConflictOption = ConflictOption.OverwriteChanges
            DataAdapter = oAdapter
        End Sub

        Protected Overrides Sub ApplyParameterInfo(ByVal oParameter As DbParameter, ByVal oRow As DataRow, ByVal uStatementType As StatementType, ByVal bWhereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(ByVal iParameterOrdinal As Integer) As String
            Return "@p" & iParameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal sParameterName As String) As String
            Return "@" & sParameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal iParameterOrdinal As Integer) As String
            Return "@p" & iParameterOrdinal
        End Function

        ' Called with the new adapter before DataAdapter holds it, and with the old one when it is
        ' replaced.
        Protected Overrides Sub SetRowUpdatingHandler(ByVal oAdapter As DbDataAdapter)
            If oAdapter Is DataAdapter Then
                RemoveHandler CType(oAdapter, SqliteBackedDataAdapter).RowUpdating, AddressOf OnRowUpdating
            Else
                AddHandler CType(oAdapter, SqliteBackedDataAdapter).RowUpdating, AddressOf OnRowUpdating
            End If
        End Sub

        Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub

    End Class


    Public NotInheritable Class OleDbCommandBuilder
        Inherits SqliteBackedCommandBuilder

        Public Sub New(ByVal oAdapter As OleDbDataAdapter)
            MyBase.New(oAdapter)
        End Sub

        Public Shadows Function GetUpdateCommand() As OleDbCommand
            Return CType(MyBase.GetUpdateCommand(), OleDbCommand)
        End Function

    End Class

End Namespace
