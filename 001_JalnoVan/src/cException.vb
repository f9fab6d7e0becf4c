''' <summary>
''' Reports an exception by message box, by log entry, or both, depending on two flags that callers
''' set before calling HandleException. By default only the log is written. The log entry carries
''' the exception's text after its message, which is mostly the stack trace.
''' </summary>
Friend Class cException

    Private mbShowMessage As Boolean = False
    Private mbWriteToLog As Boolean = True

    Public Property ShowMessage() As Boolean
        Get
            Return mbShowMessage
        End Get
        Set(ByVal value As Boolean)
            mbShowMessage = value
        End Set
    End Property

    Public Property WriteToLog() As Boolean
        Get
            Return mbWriteToLog
        End Get
        Set(ByVal value As Boolean)
            mbWriteToLog = value
        End Set
    End Property

    Public Sub HandleException(ByVal ex As System.Exception)
        Dim sExplanation As String = ex.Source
        ' The box shows the exception's source on the first line and its message on the next,
        ' titled with the application title.
        If mbShowMessage Then MsgBox(sExplanation & vbCrLf & ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)
        If mbWriteToLog Then
            sExplanation = sExplanation & vbCrLf & ex.Message
            Dim start As Integer = InStr(ex.ToString, ex.Message)
            ' InStr is 1-based, so using its result as a 0-based index skips the message plus the
            ' two characters after it. For example, "E: boom" followed by CR LF and the trace
            ' gives start 4, and 4+4+1=9 is just past the CR LF. Math.Min keeps an exception with
            ' no trailing text from overrunning the string.
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.ToString.Substring(Math.Min(start + Len(ex.Message) + 1, ex.ToString.Length)))
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
        End If
    End Sub

End Class
