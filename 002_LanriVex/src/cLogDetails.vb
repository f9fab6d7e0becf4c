Option Explicit On

Imports System.IO
Imports System.Environment

''' <summary>
''' Writes a plain-text log for an import, export or other run. A header is written once per
''' instance, each later line is added with PrintLine, and CloseLogFile ends the file with a dashed
''' trailer.
''' </summary>
Public Class cLogDetails

    Public Enum ProcessType
        Import
        Export
        Other
    End Enum

    Private muProcessType As ProcessType
    Private msFileNameToImportExport As String = ""
    Private msLogFileName As String = ""
    Private msErrorMessage As String = ""
    Private mbAbort As Boolean = False
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private moException As PriroZo.cException = Nothing

    ''' <summary>
    ''' Only when this is True does WriteLineIntoLogfile open the file by itself.
    ''' </summary>
    Private mbGenerateLogFile As Boolean
    Private mbAppendToLogFile As Boolean
    Private mbFileOpened As Boolean
    ''' <summary>
    ''' VB file number from FreeFile. It is shared by PrintLine and FileClose until the file is
    ''' closed.
    ''' </summary>
    Private miLogFileNum As Integer
    ''' <summary>
    ''' Keeps the header from being written again when the same instance reopens the file.
    ''' </summary>
    Private mbLogHeaderWritten As Boolean
    Private mbLogFileOpened As Boolean
    Private msAppName As String


    Public WriteOnly Property AppProcessType() As ProcessType
        Set(ByVal value As ProcessType)
            muProcessType = value
        End Set
    End Property
    Public WriteOnly Property ApplicationName() As String
        Set(ByVal value As String)
            msAppName = value
        End Set
    End Property
    Public WriteOnly Property LogFileName() As String
        Set(ByVal value As String)
            msLogFileName = value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return (msErrorMessage)
        End Get
    End Property

    Public WriteOnly Property AppendToFile() As Boolean
        Set(ByVal value As Boolean)
            mbAppendToLogFile = value
        End Set
    End Property
    Public WriteOnly Property ImportExportFileName() As String
        Set(ByVal value As String)
            msFileNameToImportExport = value
        End Set
    End Property

    ''' <summary>
    ''' Clears a read-only attribute, and deletes the existing file unless appending. It then builds
    ''' the header and opens the file for append or output. On any exception it sets ErrorMessage
    ''' and returns False.
    ''' </summary>
    Public Function OpenLogFile() As Boolean

        Dim sMessage As String = ""
        Dim sHeader As String = ""
        Try
            Dim bOK As Boolean = False
            If File.Exists(msLogFileName) Then
                ' Resetting the attributes to Normal lets Kill and the later open-for-write
                ' succeed on a read-only file.
                If (File.GetAttributes(msLogFileName) And FileAttributes.ReadOnly) <> 0 Then
                    File.SetAttributes(msLogFileName, FileAttributes.Normal)
                End If
                If Not mbAppendToLogFile Then
                    Kill(msLogFileName)
                End If
            End If

            Dim iCtrl As Integer
            For iCtrl = 1 To 120
                sMessage = sMessage & "-"
            Next
            ' msAppName itself is extended, so each call adds another timestamp line to it, even
            ' though the header is printed only once.
            msAppName = msAppName & vbNewLine & mGlobal.GetLangString(137) & " " & Now & vbNewLine  ' Method Feed Bank
            If muProcessType = ProcessType.Import Then
                msAppName = msAppName & mGlobal.GetLangString(138) & " " & msFileNameToImportExport
            ElseIf muProcessType = ProcessType.Export Then
                msAppName = msAppName & mGlobal.GetLangString(139) & " " & msFileNameToImportExport
            End If

            ' The header is a 120-dash line, then the application name, the localized label with
            ' the current date and time, the import or export file name when applicable, and
            ' another 120-dash line.
            sHeader = sHeader & sMessage & vbNewLine & msAppName & vbNewLine & sMessage
            miLogFileNum = FreeFile()

            If mbAppendToLogFile Then
                FileOpen(miLogFileNum, msLogFileName, OpenMode.Append)
            Else
                FileOpen(miLogFileNum, msLogFileName, OpenMode.Output)
            End If
            bOK = True
            mbLogFileOpened = True
            If Not mbLogHeaderWritten Then
                PrintLine(miLogFileNum, sHeader)
                mbLogHeaderWritten = True
            End If
            ' After the first open, later opens of this instance append rather than wipe what was
            ' already logged.
            mbAppendToLogFile = True
            OpenLogFile = True
        Catch myException As Exception
            msErrorMessage = mGlobal.GetLangString(146)
            moException.HandleException(myException)
        End Try
    End Function

    ''' <summary>
    ''' Writes the 120-dash trailer and closes the file. It returns False when no file was open,
    ''' leaving nothing to close. The trailer is written with bCloseFile left False, so the call
    ''' does not recurse back into CloseLogFile.
    ''' </summary>
    Public Function CloseLogFile()
        Dim sMessage As String = ""
        CloseLogFile = False
        Try
            Dim iCtrl As Integer
            For iCtrl = 1 To 120
                sMessage = sMessage & "-"
            Next

            If mbLogFileOpened Then
                WriteLineIntoLogfile(sMessage)
                FileClose(miLogFileNum)
                CloseLogFile = True
                mbLogFileOpened = False
            End If
        Catch myException As Exception
            msErrorMessage = mGlobal.GetLangString(140)
            moException.HandleException(myException)
        End Try
    End Function

    ''' <summary>
    ''' Writes one line, opening the file first if automatic logging is enabled. It returns True
    ''' only when the line was actually printed. The Finally block sets the result even after an
    ''' exception.
    ''' </summary>
    Public Function WriteLineIntoLogfile(ByVal sMessage As String, Optional ByVal bCloseFile As Boolean = False) As Boolean
        Dim bOK As Boolean = False
        Try
            WriteLineIntoLogfile = False

            If mbGenerateLogFile = True Then
                If Not mbLogFileOpened Then
                    mbLogFileOpened = OpenLogFile()
                End If
            End If

            If mbLogFileOpened Then
                PrintLine(miLogFileNum, sMessage) ' Write the last message
                ' Closing through CloseLogFile also appends the dashed trailer after this message.
                If bCloseFile Then
                    CloseLogFile()
                End If

                bOK = True
            Else
                bOK = False
            End If
        Catch myException As Exception
            msErrorMessage = mGlobal.GetLangString(141)
            moException.HandleException(myException)
        Finally
            WriteLineIntoLogfile = bOK
        End Try
    End Function

    ''' <summary>
    ''' Starts Notepad from the Windows directory with the log file as its argument. It returns True
    ''' as soon as the launch is attempted. Failures inside ExecuteEXE are handled there, so they do
    ''' not change this result. A missing log file or a missing Notepad returns False with the
    ''' reason in ErrorMessage.
    ''' </summary>
    Public Function ShowLogFile() As Boolean

        Dim sWinDir As String = ""
        Dim sCommandline As String = ""
        Try
            If File.Exists(msLogFileName) Then 'Open it in Notepad...
                sWinDir = GetWindowsDirectory()
                ' The path built here is checked for existence and then run.
                sWinDir = moGlobalGen.GetFilename(sWinDir, "Notepad.exe")
                If File.Exists(sWinDir) Then
                    ShowLogFile = True
                    ExecuteEXE(sWinDir, msLogFileName)
                Else
                    sCommandline = sWinDir & " " & mGlobal.GetLangString(142) & vbNewLine & mGlobal.GetLangString(143) & " " & msLogFileName
                    ShowLogFile = False
                    msErrorMessage = sCommandline
                End If
            Else
                sCommandline = mGlobal.GetLangString(144) & " " & msLogFileName & " " & mGlobal.GetLangString(145)
                ShowLogFile = False
                msErrorMessage = sCommandline
            End If
        Catch myException As Exception
            moException.HandleException(myException)
            ShowLogFile = False
        End Try
    End Function
    ''' <summary>
    ''' Returns the parent of the system directory, for example "C:\Windows" from
    ''' "C:\Windows\System32". It returns "" if that lookup throws.
    ''' </summary>
    Private Function GetWindowsDirectory() As String
        Dim sWindowsDirectory As String = ""
        Try
            moException.WriteToLog = True
            sWindowsDirectory = Path.GetDirectoryName(Environment.SystemDirectory)
        Catch myException As Exception
            moException.HandleException(myException)
        Finally
            GetWindowsDirectory = sWindowsDirectory
        End Try

    End Function
    ''' <summary>
    ''' Checks again that the program file exists before starting it. Errors are passed to the
    ''' exception handler rather than thrown to the caller.
    ''' </summary>
    Private Sub ExecuteEXE(ByVal sApplicationFileName As String, ByVal sParameter As String)
        'Execute an EXE file
        Try
            moException.WriteToLog = True
            If File.Exists(sApplicationFileName) Then
                System.Diagnostics.Process.Start(sApplicationFileName, sParameter)
            Else
                msErrorMessage = sApplicationFileName & " " & mGlobal.GetLangString(142)
            End If
        Catch myException As Exception
            moException.HandleException(myException)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The default application name comes from language string 1, so constructing an instance may
    ''' trigger a language load. moException must be created here because every Catch block in the
    ''' class calls it.
    ''' </summary>
    Public Sub New()
        msAppName = mGlobal.GetLangString(1)
        moGlobalGen = New PriroZo.cGlobalGen
        moException = New PriroZo.cException
    End Sub

End Class
