''' <summary>
''' Holds program-wide constants, flags and enums, plus small helpers for translated text, writing
''' to a log file, and finding the Windows folder. WriteToLog sets gbWrittenToLog so other code can
''' later tell whether anything was logged.
''' </summary>
Public Module mGlobal
   Public Const gsProgramId As String = "DBModify"

   Public gbWrittenToLog As Boolean
   Public gbShowExceptionMessage As Boolean
   Private msErrMsg As String
   Public gsTitle As String = ""

   Friend Function GetLangString(ByVal sStr As String) As String
      Return cLangInitialize.GetLangString(sStr)
   End Function

   Public Sub WriteToLog(ByVal ihFile As Integer, ByVal sMessage As String)
      ' PrintLine writes to a file number already opened with FileOpen; the caller opens and
      ' closes that file.
      PrintLine(ihFile, sMessage)
      gbWrittenToLog = True
   End Sub

   Public Function GetWindowsDirectory() As String
      Dim sWindowsDirectory As String = ""
      Dim oException As New PriroZo.cException
      Try
         Try
            oException.WriteToLog = True
            oException.ShowMessage = True
            ' Takes the parent of the system directory, so C:\Windows\System32 gives C:\Windows.
            sWindowsDirectory = System.IO.Path.GetDirectoryName(Environment.SystemDirectory)
         Catch ex As Exception
            ' The handler is set to log and show the error, and the function then returns an empty
            ' string.
            oException.HandleException(ex)
         End Try
      Finally
         oException = Nothing
         GetWindowsDirectory = sWindowsDirectory
      End Try
   End Function

   Public Enum EnumDatabaseActions
      None = 0
      AddField = 1
      AddTable = 2
      AddIndex = 3
      AddRelation = 4
      AddPrimaryKey = 5
      DropField = 6
      DropTable = 7
      DropIndex = 8
      DropRelation = 9
      DropPrimaryKey = 10
      ModifyField = 11
   End Enum

   Public Enum EnumDatabaseType
      Access = 0
      SqlServer = 1
   End Enum

   Public Enum EnumShowDatabaseTypes
      Access = 0
      SqlServer = 1
      ShowAll = 2
      HideAll = 3
   End Enum

   Public Enum LoginForSystem
      BrilliantFormulation = 1
   End Enum

End Module
