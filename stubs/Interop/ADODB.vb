' Stand-in for ADODB (Microsoft ActiveX Data Objects), of which only Connection is called.
' An Access file is a SQLite file here, opened through Mono.Data.Sqlite; a SQLOLEDB string
' goes to PriroZo's stand-in for SqlClient (stubs/SqlClient), found by its name: referenced, it
' would be ambiguous with System.Data's SqlConnection (BC30560).
Imports System.Data.Common

Namespace ADODB
    Public Class Connection
        Public Property ConnectionString As String = ""
        Friend moConnection As DbConnection

        Public Sub Open(ByVal sConnectionString As String)
            Dim oBuilder As New DbConnectionStringBuilder With {.ConnectionString = sConnectionString}
            Dim sProvider As String = "" & If(oBuilder.ContainsKey("Provider"), oBuilder("Provider"), "")
            ConnectionString = sConnectionString
            oBuilder.Remove("Provider")
            If sProvider.ToUpper.StartsWith("SQLOLEDB") Then
                moConnection = CType(Activator.CreateInstance(Type.GetType("System.Data.SqlClient.SqlConnection, PriroZo", True)), DbConnection)
                moConnection.ConnectionString = oBuilder.ConnectionString
            Else
                ' In WAL, as the OleDb stand-in opens it: another journal mode locks while that one is open.
                moConnection = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & CStr(oBuilder("Data Source")).Replace("\", "/") & ";FailIfMissing=True;Journal Mode=WAL")
            End If
            moConnection.Open()
        End Sub

        Public Sub Execute(ByVal sCommandText As String)
            Using oCommand As DbCommand = moConnection.CreateCommand
                oCommand.CommandText = sCommandText
                oCommand.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            moConnection.Close()
        End Sub
    End Class
End Namespace
