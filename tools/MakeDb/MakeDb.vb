Imports PriroZo
Imports PriroZo.mCommonGlobals
''' <summary>
''' Build step: MakeDb &lt;database file&gt; &lt;modify script .DAT or -&gt; [&lt;seed .sql&gt; ...]. Starts an empty
''' Access file, brings it to the current schema with DBModifyNet's own script run, then runs each
''' seed line (one statement a line, "--" starts a comment) through PriroZo.cDatabase.
''' </summary>
Module MakeDb

    Function Main(ByVal sArgs() As String) As Integer
        Dim sDbFile As String = IO.Path.GetFullPath(sArgs(0))
        Dim sWorkFile As String = sDbFile & ".new"
        Dim oDatabase As New cDatabase
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sDbFile))
        IO.File.WriteAllBytes(sWorkFile, New Byte() {})
        If sArgs(1) <> "-" Then
            ' The engine asks before appending to an earlier log, so each run (builds may run at once) has its own.
            Dim oModDB As New DBModifyNet.cModifyDatabase With {.LogFileName = Guid.NewGuid().ToString("N") & ".Log"}
            DBModifyNet.cModifyDatabase.DatabaseType = DBModifyNet.mGlobal.EnumDatabaseType.Access
            oModDB.DatabaseFilePath = sWorkFile
            oModDB.DatFilePath = IO.Path.GetFullPath(sArgs(1))
            If Not oModDB.StartDBModification(False) Then
                Console.Error.WriteLine(sArgs(1) & ": " & oModDB.ErrMessage)
                Return 1
            End If
            IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, oModDB.LogFileName))
        End If
        oDatabase.DatabaseType = DataSourceType.Access
        oDatabase.MDBPath = sWorkFile
        oDatabase.DatabaseName = IO.Path.GetFileName(sWorkFile)
        If Not oDatabase.OpenConnection Then
            Console.Error.WriteLine(sDbFile & ": " & oDatabase.ErrorMsg)
            Return 1
        End If
        For iSeed As Integer = 2 To sArgs.Length - 1
            For Each sLine As String In IO.File.ReadAllLines(sArgs(iSeed))
                If sLine.Trim() = "" Or sLine.TrimStart().StartsWith("--") Then Continue For
                oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sLine)
                If oDatabase.ErrorMsg <> "" Then
                    Console.Error.WriteLine(sArgs(iSeed) & ": " & oDatabase.ErrorMsg & ": " & sLine)
                    Return 1
                End If
            Next
        Next
        oDatabase.CloseConnection()
        If IO.File.Exists(sDbFile) Then IO.File.Delete(sDbFile)
        IO.File.Move(sWorkFile, sDbFile)
        Return 0
    End Function

End Module
