Option Strict Off
Option Explicit On
Imports System.IO

<ComClass("A90FCC05-0B9F-42b2-AF53-47F2248CE0FC", "EB31E8D8-DED1-4235-B1BF-63D3C712D023", "B66FD287-C9DC-47be-A4BE-EE05232FE0EE")> _
Public Class cException
    Public Const ClassId As String = "A90FCC05-0B9F-42b2-AF53-47F2248CE0FC"
    Public Const InterfaceId As String = "EB31E8D8-DED1-4235-B1BF-63D3C712D023"
    Public Const EventsId As String = "B66FD287-C9DC-47be-A4BE-EE05232FE0EE"

    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean
    ''' <summary>
    ''' Set by WriteLog or WriteHeaderInLog, written to and closed in WriteLog, and left Nothing
    ''' between calls, so Nothing here means no entry may be written.
    ''' </summary>
    Private oStreamWriter As StreamWriter
    Private msProductVersion As String = ""

    Public Sub HandleException(ByVal ex As Exception)
        Dim sMessage As String
        Dim iPos As Integer
        sMessage = ex.Source

        If mbShowMessage Then
            MsgBox(sMessage & Chr(13) & Chr(10) & ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)
        End If

        If mbWriteToLog = True Then

            ' InStr is 1-based, so iPos + Len(message) + 1 is the 0-based index two characters
            ' past the message, which skips its line break. For ToString "E: abc" CR LF "  at X"
            ' with message "abc", iPos is 4 and the tail starts at index 8, the trace. Math.Min
            ' keeps the index in range when nothing follows the message.
            iPos = InStr(ex.ToString, ex.Message)
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.ToString.Substring(Math.Min(iPos + Len(ex.Message) + 1, ex.ToString.Length)))
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' The trace tail is passed as errClass, so the text file shows it after ">>" with the
            ' message below it.
            WriteLog(ex.ToString.Substring(Math.Min(iPos + Len(ex.Message) + 1, ex.ToString.Length)), "", ex.Message)
        End If

    End Sub

    ''' <summary>
    ''' By default, failures are logged without showing a message box.
    ''' </summary>
    Public Sub New()
        mbShowMessage = False
        mbWriteToLog = True
    End Sub

    Public Property ShowMessage() As Boolean
        Get
            ShowMessage = mbShowMessage
        End Get
        Set(ByVal Value As Boolean)
            mbShowMessage = Value
        End Set
    End Property

    Public Property WriteToLog() As Boolean
        Get
            WriteToLog = mbWriteToLog
        End Get
        Set(ByVal Value As Boolean)
            mbWriteToLog = Value
        End Set
    End Property

    ''' <summary>
    ''' Appears only in the entry line written when appending to an existing file.
    ''' </summary>
    Public WriteOnly Property ProductVersion() As String
        Set(value As String)
            msProductVersion = value
        End Set
    End Property

    Public Sub WriteLog(ByVal errClass As String, ByVal sSrNo As String, ByVal sMessage As String)

        Dim sLogFilePath As String = ""
        Dim lLineNo As Integer

        Dim lErrNumber As String = ""
        Dim lErrDescription As String = ""


        Dim dtTimeString As String = ""

        Dim oFileStream As FileStream = Nothing
        Dim sMsg As String = "", sTimeChars As String


        Dim bProceed As Boolean

        Dim sSubString As String

        If gsLogFilePath <> "" Then
            sLogFilePath = gsLogFilePath
            bProceed = (File.Exists(sLogFilePath))

            If bProceed = True Then
                ' A read-only file leaves oStreamWriter Nothing, so the entry below is skipped.
                If (File.GetAttributes(sLogFilePath) And FileAttributes.ReadOnly) = 0 Then
                    oStreamWriter = New StreamWriter(sLogFilePath, True)
                    oStreamWriter.WriteLine("------------------------------------------------------------------------------------------------------------------------")
                    If msProductVersion.Trim() <> "" Then
                        oStreamWriter.WriteLine(" - New Entry on " + FormatDateTime(Now.ToString, DateFormat.LongDate) + " " + FormatDateTime(Now.ToString, DateFormat.ShortTime) + " For Product Version:- " + msProductVersion)
                    Else
                        oStreamWriter.WriteLine(" - New Entry on " + FormatDateTime(Now.ToString, DateFormat.LongDate) + " " + FormatDateTime(Now.ToString, DateFormat.ShortTime))
                    End If
                    oStreamWriter.WriteLine("------------------------------------------------------------------------------------------------------------------------")
                End If
            Else
                ' A missing file is created and gets a date-only header, without a time or product
                ' version.
                oFileStream = New FileStream(sLogFilePath, FileMode.Create)
                WriteHeaderInLog(oFileStream)
            End If

            If Not oStreamWriter Is Nothing Then
                sSubString = ">> " + errClass
                oStreamWriter.WriteLine(sSubString)
                oStreamWriter.WriteLine("")
                sSubString = Chr(9) + "Error Message: " + sMessage
                oStreamWriter.WriteLine(sSubString)
                ' Closing the writer also closes the FileStream it may wrap, which frees the file
                ' for the next call.
                oStreamWriter.Close()
                oStreamWriter = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaves the writer open in oStreamWriter so that WriteLog can add the entry and close it.
    ''' </summary>
    Private Sub WriteHeaderInLog(ByRef oFileStream As FileStream)

        oStreamWriter = New StreamWriter(oFileStream)
        oStreamWriter.WriteLine("")
        oStreamWriter.WriteLine("------------------------------------------------------------------------------------------------------------------------")
        oStreamWriter.WriteLine(" - New Entry on " + FormatDateTime(Now.ToString, DateFormat.LongDate))
        oStreamWriter.WriteLine("------------------------------------------------------------------------------------------------------------------------")
        oStreamWriter.WriteLine("")

    End Sub

End Class
