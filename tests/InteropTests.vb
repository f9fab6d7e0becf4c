Imports System.IO
Imports System.Reflection
Imports Xunit
Imports LanriVex

' The stand-ins for Outlook and ADODB/ADOX, through the program's own callers.
Public Class InteropTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty folder under the
    ''' temp path, named with a fresh GUID so that runs never share files.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "io" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        ' Set in the constructor, so the language file beside the test assembly is chosen before
        ' any test body calls into LanriVex.
        cLangInitialize.LanguageFilePath = Path.Combine(Path.GetDirectoryName(GetType(InteropTests).Assembly.Location), "LanguageFile")
    End Sub

    ' frmEmailFeedbank's job: a feedbank file goes as an attachment to one address.
    <Fact>
    Public Sub SendMail_WritesFeedbankMessageToOutbox()
        ' The file name carries the folder's GUID, so the Outbox search below can tell this run's
        ' message apart from any .eml an earlier run left there.
        Dim sFeedbank As String = Path.Combine(msDir, "Farm" & Path.GetFileName(msDir) & ".mdb")
        File.WriteAllText(sFeedbank, "feedbank")
        Dim oMail As New cSendMail With {.ToAddresses = "vet@example.com", .Attachment = sFeedbank}
        Assert.True(oMail.SendMail(), oMail.ErrorMessage)
        Dim sOutbox As String = Path.Combine(Path.GetDirectoryName(GetType(InteropTests).Assembly.Location), "Outbox")
        ' The message is found by the attachment's name, and Single fails the test if no message
        ' names it or more than one does.
        Dim sMessage As String = Directory.GetFiles(sOutbox, "*.eml").Select(Function(s) File.ReadAllText(s)).Single(Function(s) s.Contains(Path.GetFileName(sFeedbank)))
        Assert.Contains("To: vet@example.com", sMessage)
        ' The whole attachment must appear Base64-encoded, so the check covers the file's full
        ' bytes and not just its name.
        Assert.Contains(Convert.ToBase64String(File.ReadAllBytes(sFeedbank)), sMessage)
    End Sub

    ' The start-up step on an Access file: ADOX walks every column, then the step marks itself done.
    <Fact>
    Public Sub AllowZeroLengthStep_FinishesOnAccessDatabase()
        Dim oDatabase As New PriroZo.cDatabase With {.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access, .MDBPath = Path.Combine(msDir, "user.mdb")}
        ' The database file starts at zero bytes, and OpenConnection is expected to succeed on it.
        File.WriteAllBytes(oDatabase.MDBPath, {})
        Assert.True(oDatabase.OpenConnection(), oDatabase.ErrorMsg)
        ' DBInfo is the key/value table where the check below finds the step's done marker, and
        ' Feeds gives the step one TEXT column and one MEMO column to walk.
        For Each sSql As String In {"CREATE TABLE DBInfo (DBKey TEXT(50) PRIMARY KEY, DBValue TEXT(30))", "INSERT INTO DBInfo VALUES ('DBDate', '1/1/2020')", "CREATE TABLE Feeds (Name TEXT(50), Notes MEMO)"}
            oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSql)
        Next
        ' Closed before the step runs, so the step opens the database through its own connection.
        oDatabase.CloseConnection()
        Dim oCheck As New cCheckDBVersion With {.DatabaseToValidate = oDatabase}
        Dim aArgs() As Object = {""}
        ' The private method is reached by reflection, and Invoke copies its ByRef message back
        ' into aArgs(0), which becomes the failure text.
        Assert.True(CBool(GetType(cCheckDBVersion).GetMethod("UpdateStringColumnsAllowZeroLength", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCheck, aArgs)), CStr(aArgs(0)))
        Assert.True(oDatabase.OpenConnection())
        Assert.Equal("True", oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, "SELECT DBValue FROM DBInfo WHERE DBKey = 'AllowZeroLength'"))
        oDatabase.CloseConnection()
    End Sub
End Class
