' Startup support for checking databases, reading configuration and loading languages, with small
' form and keyboard helpers. ValidateAllDatbases checks databases in a fixed order and stops at
' the first one that fails: the configured master, then for Access the sample-data and
' startup-data files, then the user feedbank. Each step goes through ValidateDatabase, which asks
' the user before running a rebuild. Database settings are read from the exe's appSettings through
' GetKeyValueFromConfig and written onto the shared cInit.Database object. Failures come back
' through ByRef message strings, and exceptions go to moException. SetComponentLanguage copies the
' language id held by the application's cLangInitialize into each library, so that value has to be
' set before it runs.
#Region "Imports"
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Printing
Imports PriroZo.mCommonGlobals
Imports PriroZo
Imports System.Configuration
Imports ElsaNix
#End Region

Partial Public Module mGlobal

    '*****************************************************************************
    'A general module used to implement global functions and variables that are not
    'related to a particular form but need to be accesible from any form.
    '*****************************************************************************

#Region "Global Objects/Variables"

#End Region

#Region " Feedbank Validation and reconstruction "
    ''' <summary>
    ''' Returns True only when every database in the order passes, and sErrorMesssage then carries
    ''' the text for the first failure. Each later check runs only while bAnswer is still True.
    ''' bAnswer is reset to False before each check, so a file that is missing, read-only or won't
    ''' open leaves the result False.
    ''' </summary>
    Private Function ValidateAllDatbases(ByRef sErrorMesssage As String) As Boolean
        Dim bAnswer As Boolean = False
        Dim oDatabase As cDatabase = Nothing
        Dim sDatabasePath As String = ""
        Dim bOpened As Boolean = False
        Dim rstGenericTable As DataTable = Nothing
        Dim oKeyRows() As DataRow = Nothing
        Dim newrow As DataRow
        Dim sSELECTString As String = ""
        Try
            'Master Feedbank
            oDatabase = cInit.Database
            ' Only for SQL Server, the DBInfo table is brought to the current key form before
            ' validation: an old DB_Date row is dropped, and a DBDate row with today's date is
            ' added if none exists.
            If oDatabase.DatabaseType = DataSourceType.SQLServer Then
                If oDatabase.OpenConnection Then
                    rstGenericTable = oDatabase.GetDataTableUsingDataReader("Select * FROM DBInfo", "DBInfo")
                    If Not rstGenericTable Is Nothing Then
                        sSELECTString = "DBKey=" & moGlobalGen.QuotedString("DB_Date", False)
                        oKeyRows = rstGenericTable.Select(sSELECTString)
                        If Not oKeyRows Is Nothing Then
                            If oKeyRows.Length > 0 Then
                                ' Delete only marks the row in the in-memory DataTable;
                                ' Save_To_Database below receives the table with that mark.
                                oKeyRows(0).Delete()
                            End If
                        End If

                        sSELECTString = "DBKey=" & moGlobalGen.QuotedString("DBDate", False)
                        oKeyRows = rstGenericTable.Select(sSELECTString)
                        If Not oKeyRows Is Nothing Then
                            If oKeyRows.Length = 0 Then
                                newrow = rstGenericTable.NewRow()
                                ' Column 0 is used as the key and column 1 as the value, the same
                                ' order as the DBKey, DBValue table built in
                                ' AddDBinfoInSampleUserFeedbank.
                                newrow(0) = "DBDate"
                                newrow(1) = Now.Date
                                rstGenericTable.Rows.Add(newrow)
                                oDatabase.Save_To_Database(rstGenericTable, "Select * FROM DBInfo")

                            End If

                        End If
                    End If
                    oDatabase.CloseConnection()
                End If

            End If


            ' The master database is validated whatever its type; for SQL Server this runs after
            ' the connection above has been closed.
            bAnswer = ValidateDatabase(oDatabase, sErrorMesssage, False) ' False specifies that its not the user Feedbank

            'Sample User Feedbank
            If oDatabase.DatabaseType = DataSourceType.Access Then
                If bAnswer Then
                    bAnswer = False
                    oDatabase = Nothing
                    sDatabasePath = Application.StartupPath & "\Database\Master Feedbank_SampleData.jalnenex_mfb"
                    If File.Exists(sDatabasePath) Then

                        If CheckFileAttributes(sDatabasePath, sErrorMesssage) Then
                            Dim oFileInfo As New System.IO.FileInfo(sDatabasePath)

                            oDatabase = New cDatabase
                            With oDatabase
                                .DatabaseType = DataSourceType.Access
                                .MDBPath = sDatabasePath
                                .DatabaseName = oFileInfo.Name
                                .ProviderString = ""
                                .DatabasePassword = gsMasterFeedbankPassword
                                ' The connection is opened and closed here only to prove the file
                                ' opens with the master password. If it doesn't, bOpened stays
                                ' False and so does bAnswer, with no message set here.
                                If .OpenConnection Then
                                    bOpened = True
                                    .CloseConnection()
                                End If
                                If bOpened Then
                                    bAnswer = ValidateDatabase(oDatabase, sErrorMesssage, False) ' False specifies that its not the user Feedbank
                                End If

                            End With

                        End If

                    Else
                        bAnswer = False
                        ' The message places the missing path between two language strings so the
                        ' user sees which file is absent.
                        sErrorMesssage = GetLangString(866) & vbNewLine & sDatabasePath & vbNewLine & GetLangString(863)
                    End If
                End If
                ' The startup-data file follows the same steps as the sample file and is reached
                ' only when the sample passed. bOpened is reset because the sample step may have
                ' left it True.
                If bAnswer Then
                    bAnswer = False
                    oDatabase = Nothing
                    bOpened = False
                    sDatabasePath = Application.StartupPath & "\Database\Master Feedbank_StartupData.jalnenex_mfb"
                    If File.Exists(sDatabasePath) Then

                        If CheckFileAttributes(sDatabasePath, sErrorMesssage) Then
                            oDatabase = New cDatabase
                            Dim oFileInfo As New System.IO.FileInfo(sDatabasePath)

                            With oDatabase
                                .DatabaseType = DataSourceType.Access
                                .MDBPath = sDatabasePath
                                .DatabaseName = oFileInfo.Name
                                .ProviderString = ""
                                .DatabasePassword = gsMasterFeedbankPassword
                                If .OpenConnection Then
                                    bOpened = True
                                    .CloseConnection()
                                End If
                                If bOpened Then
                                    bAnswer = ValidateDatabase(oDatabase, sErrorMesssage, False) ' False specifies that its not the user Feedbank
                                End If

                            End With

                        End If

                    Else
                        bAnswer = False
                        sErrorMesssage = GetLangString(865) & vbNewLine & sDatabasePath & vbNewLine & GetLangString(863)
                    End If
                End If
            End If


            ' The user feedbank path is always StartupPath plus msUserDatabaseName, and it opens
            ' with the library password, not the master one.
            If bAnswer Then
                bAnswer = False
                oDatabase = Nothing
                bOpened = False
                sDatabasePath = Application.StartupPath & msUserDatabaseName
                If File.Exists(sDatabasePath) Then

                    If CheckFileAttributes(sDatabasePath, sErrorMesssage) Then
                        oDatabase = New cDatabase
                        Dim oFileInfo As New System.IO.FileInfo(sDatabasePath)

                        With oDatabase
                            .DatabaseType = DataSourceType.Access
                            .MDBPath = sDatabasePath
                            .DatabasePassword = gsLibraryFeedbankPassword
                            .DatabaseName = oFileInfo.Name
                            If .OpenConnection Then
                                ' While the connection is open, DBInfo is created if missing.
                                ' bOpened here means that table is in place, so validation is
                                ' skipped when creating it fails.
                                bOpened = AddDBinfoInSampleUserFeedbank(oDatabase)
                                .CloseConnection()
                            End If
                            If bOpened Then
                                ' Because this path equals StartupPath & msUserDatabaseName,
                                ' ValidateDatabase skips its stored-version comparison and relies
                                ' on cCheckDBVersion alone.
                                bAnswer = ValidateDatabase(oDatabase, sErrorMesssage, True) ' True specifies that its the user Feedbank
                            End If

                        End With

                    End If

                Else
                    bAnswer = False
                    sErrorMesssage = GetLangString(864) & vbNewLine & sDatabasePath & vbNewLine & GetLangString(863)
                End If
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Assigned in Finally so that an exception still returns the last bAnswer.
            ValidateAllDatbases = bAnswer
        End Try
    End Function
    ''' <summary>
    ''' Expects oDatabase to be open already; the caller opens and closes around it. A failed
    ''' SELECT, shown by a non-empty ErrorMsg or by an exception, is taken to mean DBInfo is absent.
    ''' Returns True when the table already exists or when CREATE TABLE succeeds.
    ''' </summary>
    Private Function AddDBinfoInSampleUserFeedbank(ByVal oDatabase As cDatabase) As Boolean
        Dim bAnswer As Boolean = False
        Dim bReconstruct As Boolean = False
        Dim sSQLQuery As String = ""
        Dim rstGenericTable As DataTable = Nothing
        Try
            Try
                sSQLQuery = "Select * FROM DBInfo"
                rstGenericTable = oDatabase.GetDataTableUsingDataReader(sSQLQuery, "DBInfo")
                If oDatabase.ErrorMsg = "" Then
                    bReconstruct = False
                    bAnswer = True
                    ' Exit Try leaves only the inner Try, so control reaches the bReconstruct
                    ' check with False and the result stays True.
                    Exit Try
                Else
                    bReconstruct = True
                End If
            Catch ex As Exception
                bReconstruct = True
            End Try

            If bReconstruct Then
                ' Key and value are both text of up to 50 characters, and DBKey as primary key
                ' holds each key once.
                sSQLQuery = "CREATE TABLE DBINFO (DBKey TEXT(50) PRIMARY KEY, DBValue TEXT(50))"
                oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLQuery)

                If oDatabase.ErrorMsg = "" Then
                    bAnswer = True
                End If
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            AddDBinfoInSampleUserFeedbank = bAnswer
        End Try

    End Function

    ''' <summary>
    ''' Opens and closes its own connection. The highest Feedbank_Version in Feedbank_Properties
    ''' comes back through nFeedbankVersion. The Boolean only reports that the connection opened and
    ''' the query ran without an exception, not that a row was found.
    ''' </summary>
    Friend Function GetFeedbankVersionofUserFeedbank(ByVal oDatbase As cDatabase, ByRef nFeedbankVersion As Single) As Boolean
        Dim bAnswer As Boolean = False
        Dim sSQLQuery As String = ""
        Try
            If oDatbase.OpenConnection() Then
                sSQLQuery = "Select MAX(Feedbank_Version) As FeedbankVersion FROM Feedbank_Properties"
                ' Prefixing "" turns a Nothing scalar into an empty string before CSng1 converts
                ' it.
                nFeedbankVersion = moGlobalGen.CSng1("" & oDatbase.ExecuteQuery(CommandType.ExecuteScalar, sSQLQuery))
                bAnswer = True
                oDatbase.CloseConnection()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetFeedbankVersionofUserFeedbank = bAnswer
        End Try
    End Function
    ''' <summary>
    ''' Raises every row below gnFeedbankVersion to that value and leaves equal or higher rows
    ''' alone. For example, with gnFeedbankVersion 3.1 a row at 3 becomes 3.1 and a row at 3.2 is
    ''' untouched. Returns True once the statement has been sent, without reading ErrorMsg.
    ''' </summary>
    Friend Function SetFeedbankVersionofUserFeedbank(ByVal oDatbase As cDatabase) As Boolean
        Dim bAnswer As Boolean = False
        Dim sSQLQuery As String = ""
        Try
            If oDatbase.OpenConnection() Then
                sSQLQuery = "UPDATE Feedbank_Properties Set Feedbank_Version = " & gnFeedbankVersion & " WHERE Feedbank_Version < " & gnFeedbankVersion
                oDatbase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLQuery)
                bAnswer = True
                oDatbase.CloseConnection()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetFeedbankVersionofUserFeedbank = bAnswer
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the database can be used: either no rebuild is needed, or the user agreed
    ''' and the rebuilt database passed a second check. Returns False when the user declines or the
    ''' database still fails after ShowDBModify; sErrorMsg then holds the database description
    ''' followed by the validator's text.
    ''' </summary>
    Friend Function ValidateDatabase(ByVal oDatbase As cDatabase, ByRef sErrorMsg As String, ByVal bForUserFeedbank As Boolean) As Boolean
        Dim bAnswer As Boolean = False
        Dim bReconstruct As Boolean = False
        Dim bGetFeedbankVersion As Boolean = False
        Dim sSQLQuery As String = ""
        Dim sMsg As String = ""
        Dim sDBMsg As String = ""
        Dim nUserFeedbankVersion As Single = 0
        Dim oValidateDB As LanriVex.cCheckDBVersion
        Try
            oValidateDB = New LanriVex.cCheckDBVersion
            oValidateDB.DatabaseToValidate = oDatbase
            oValidateDB.ValidateForUserFeedbank = bForUserFeedbank
            ' A True result from ValidateDBVersion means a rebuild is needed, which is why a
            ' second True after ShowDBModify below counts as failure.
            bReconstruct = oValidateDB.ValidateDBVersion(sErrorMsg) ' Just validate the database
            ' sMsg names the database: the file path for Access, or the name and server for SQL
            ' Server. Any other type leaves it empty.
            If oDatbase.DatabaseType = DataSourceType.Access Then
                sMsg = GetLangString(675) & oDatbase.MDBPath
            ElseIf oDatbase.DatabaseType = DataSourceType.SQLServer Then
                sMsg = GetLangString(675) & oDatbase.DatabaseName
                sMsg = sMsg & vbNewLine & GetLangString(676) & oDatbase.DatabaseServer
            End If
            sDBMsg = sMsg & vbNewLine & sErrorMsg
            If bForUserFeedbank Then
                ' For a user feedbank at any other path, the stored version alone decides and
                ' replaces the validator's answer. A stored 2.5 against gnFeedbankVersion 3 forces
                ' a rebuild, while 3 or above cancels one. If reading fails, nUserFeedbankVersion
                ' keeps its starting 0 for the comparison.
                If oDatbase.MDBPath <> Application.StartupPath & msUserDatabaseName Then
                    bGetFeedbankVersion = GetFeedbankVersionofUserFeedbank(oDatbase, nUserFeedbankVersion)
                    If nUserFeedbankVersion < gnFeedbankVersion Then
                        bReconstruct = True
                    Else
                        bReconstruct = False
                    End If
                Else
                    ' At the standard path the version is not read, but bGetFeedbankVersion is
                    ' still set so the version is raised after a successful rebuild.
                    bGetFeedbankVersion = True
                End If
            End If
            ' The prompt adds language string 674 after the description and validator text. sDBMsg
            ' keeps the same text without it, for use as the error message.
            sMsg = sMsg & vbNewLine & sErrorMsg & vbNewLine & GetLangString(674)

            If bReconstruct Then
                bAnswer = True
                If MsgBox(sMsg, MsgBoxStyle.YesNo, gsMessageBox_Title) = MsgBoxResult.Yes Then
                    ' ShowDBModify runs the rebuild for this database. The same validator object
                    ' is then asked again, so its answer reflects the changed database.
                    ShowDBModify(oDatbase, bForUserFeedbank)

                    If oValidateDB.ValidateDBVersion(sErrorMsg) Then
                        bAnswer = False
                        sErrorMsg = sDBMsg
                    Else
                        If bForUserFeedbank And bGetFeedbankVersion Then
                            ' The new version is stamped only after the second check passes, so a
                            ' failed rebuild leaves the stored version low and the prompt appears
                            ' again next time.
                            SetFeedbankVersionofUserFeedbank(oDatbase)
                        End If

                        sDBMsg = ""
                        bAnswer = True
                    End If
                Else
                    bAnswer = False
                    sErrorMsg = sDBMsg
                End If
            Else
                bAnswer = True
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ValidateDatabase = bAnswer
        End Try
    End Function

#End Region

#Region "Total Batch Weight configuration"
    ''' <summary>
    ''' Reads TotalBatchWeight from config and mirrors it into cProgramSettings.DefaultBatchWeight.
    ''' A missing key or a stored 0 both give the default 2000, which is written back to the config.
    ''' The settings value changes only when that save succeeds, though 2000 is returned either way.
    ''' A value that can't be converted to a number raises an exception that is handled, and 0 is
    ''' returned.
    ''' </summary>
    Friend Function GetTotalBatchWeight() As Single
        Dim fTotalBatchWeight As Single
        Dim sKeyValue As String
        Try
            ' Seeding sKeyValue with the converted starting 0 makes a missing key come through as
            ' 0, since GetKeyValueFromConfig leaves the value untouched when the key is absent.
            sKeyValue = fTotalBatchWeight
            GetKeyValueFromConfig("TotalBatchWeight", sKeyValue)
            fTotalBatchWeight = sKeyValue
            If fTotalBatchWeight = 0 Then
                'Not present in config, thus set default in config file
                fTotalBatchWeight = 2000
                If SaveKeyToConfig("TotalBatchWeight", fTotalBatchWeight) Then
                    cProgramSettings.DefaultBatchWeight = fTotalBatchWeight
                End If
            Else
                'Read from config
                cProgramSettings.DefaultBatchWeight = fTotalBatchWeight
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetTotalBatchWeight = fTotalBatchWeight
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Returns True for keys a numeric input filter lets through: backspace, delete, arrows, Home,
    ''' End, Alt, F4, and any key while Ctrl is held. bKeyPressed is only ever set to True here, for
    ''' backspace or delete, and is never cleared by this function.
    ''' </summary>
    Friend Function IsKeyAllowed(ByVal e As System.Windows.Forms.KeyEventArgs, ByRef bKeyPressed As Boolean) As Boolean
        'Accept : backspace and delete, arrow keys and navigation keys
        'Exception : Alt+F4, allow shortcuts
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Right Or _
            e.KeyCode = Keys.Left Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or _
            e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Then
            If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
                'Backspace / Delete
                bKeyPressed = True
            End If
            Return True
        ElseIf e.KeyCode = Keys.Menu Or e.KeyCode = Keys.F4 Then
            'Alt+F4
            Return True
        ElseIf (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            'Shortcuts
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens and closes cInit.Database once to test that the server or file can be reached. On
    ''' failure, sErrorMsg holds the database's own error text, then a language string and the log
    ''' file path.
    ''' </summary>
    Private Function ValidateConnection(ByRef sErrorMsg As String) As Boolean
        Dim bOK As Boolean = True
        Dim sMsg As String = ""
        Try
            'see if we can connect to the computer, server
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection() Then
                bOK = True
                oDatabase.CloseConnection()
            Else
                bOK = False
                sErrorMsg = oDatabase.ErrorMsg
                sErrorMsg = sErrorMsg & vbNewLine & GetLangString(647) & cInit.LogFilePath
            End If
            oDatabase = Nothing
        Catch
        Finally
            ValidateConnection = bOK

        End Try

    End Function


    ''' <summary>
    ''' Looks up text in the application's loaded language table. Numeric ids such as 866 passed
    ''' elsewhere become strings implicitly under Option Strict Off.
    ''' </summary>
    Public Function GetLangString(ByVal sLangID As String) As String
        Return cLangInitialize.GetLangString(sLangID)
    End Function


    ''' <summary>
    ''' Shows oFormToSet modally with a fixed look taken from frmMainScreen: centred, not in the
    ''' taskbar, no minimise or maximise, fixed border, same icon and back colour. KeyPreview lets
    ''' the form's key handlers see keys before its controls do. Pass bCloseForm as False to read
    ''' values from the form after ShowDialog returns.
    ''' </summary>
    Public Sub ShowFormWithProperties(ByRef oFormToSet As Form, Optional ByVal bCloseForm As Boolean = True)
        Try


            With oFormToSet
                .StartPosition = FormStartPosition.CenterScreen
                .ShowInTaskbar = False
                .MinimizeBox = False
                .MaximizeBox = False
                .Icon = frmMainScreen.Icon
                .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
                .BackColor = frmMainScreen.BackColor
                .KeyPreview = True
                .ShowDialog()
            End With
            ' This disposes the form and clears the caller's reference.
            If bCloseForm Then
                oFormToSet.Dispose()
                oFormToSet = Nothing 'clean up
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try

    End Sub


    '******************************************************************
    ' Language routines
    Private Function InitMyLanguage() As Boolean
        Dim bAnswer As Boolean = False
        Dim bOK As Boolean = False
        ' The application language is loaded only once. A later call returns True without
        ' reloading, and both paths point at files in the startup folder.
        If cLangInitialize.LanguageLoaded = False Then
            cLangInitialize.ClientConfigPath = Application.StartupPath & "\OBVEVEX.1.exe"
            cLangInitialize.LanguageFilePath = Application.StartupPath & "\LanguageFile"
            bOK = cLangInitialize.LoadLanguage()
            If bOK Then
                bAnswer = True
            End If
        Else
            bAnswer = True
        End If

        InitMyLanguage = bAnswer

    End Function
    ''' <summary>
    ''' bAnswer becomes True only when a library's language is loaded during this call. If both
    ''' libraries were already loaded, the LanriVex load is skipped and the result is False with
    ''' no message. A later success also overrides an earlier failure, although its message remains
    ''' set.
    ''' </summary>
    Private Function SetComponentLanguage(ByRef sErrorMessage As String) As Boolean
        Dim bAnswer As Boolean = False
        Dim bOK As Boolean = False
        bAnswer = False
        ' load language for GeneralUtilities DLL
        PriroZo.cLangInitialize.LanguageId = cLangInitialize.LanguageId
        PriroZo.cLangInitialize.LanguageFilePath = Application.StartupPath & "\LanguageFile"
        PriroZo.cLangInitialize.ClientConfigPath = Application.StartupPath & "\OBVEVEX.1.exe"

        If PriroZo.cLangInitialize.LanguageLoaded = False Then
            bOK = PriroZo.cLangInitialize.LoadLanguage()
            If bOK Then
                bAnswer = True
            Else
                sErrorMessage = "Error occured while getting language For Generic Uitilities "
            End If
        End If

        ' load language for Reports DLL
        ElsaNix.cLangInitialize.LanguageId = cLangInitialize.LanguageId
        ElsaNix.cLangInitialize.LanguageFilePath = Application.StartupPath & "\LanguageFile"
        ElsaNix.cLangInitialize.ClientConfigPath = Application.StartupPath & "\OBVEVEX.1.exe"
        If ElsaNix.cLangInitialize.LanguageLoaded = False Then
            bOK = ElsaNix.cLangInitialize.LoadLanguage()
            If bOK Then
                bAnswer = True
            Else
                sErrorMessage = "Error occured while getting language For Reports"
            End If
        End If
        ' LanriVex also receives gsDLLProgramId as its ProgramID. It is loaded each time this
        ' block runs, with no LanguageLoaded check, and its result replaces bAnswer.
        If bAnswer Then
            LanriVex.cLangInitialize.ProgramID = gsDLLProgramId
            LanriVex.cLangInitialize.LanguageId = cLangInitialize.LanguageId
            LanriVex.cLangInitialize.LanguageFilePath = Application.StartupPath & "\LanguageFile"
            LanriVex.cLangInitialize.ClientConfigPath = Application.StartupPath & "\OBVEVEX.1.exe"

            bAnswer = LanriVex.cLangInitialize.LoadLanguage
            If bAnswer Then
            Else
                sErrorMessage = "Error occured while getting language For JALNENEX DLL"
            End If
        End If

        SetComponentLanguage = bAnswer
    End Function


    '******************************************************************
    ' Database routines
    Private Function SetAccessDatabaseProperties(ByRef sErrMsg As String) As Boolean
        ' Reads DatabasePath from config and, when the file is usable, writes Access settings onto
        ' cInit.Database. If Dir$ finds nothing, the result is False with a message. If the file
        ' is read-only, the result is False with CheckFileAttributes' message.
        Dim bAnswer As Boolean = False
        Dim sDatabasePath As String = ""
        Try
            ' Get the file path and get the file name.
            GetKeyValueFromConfig("DatabasePath", sDatabasePath)
            If Dir$(sDatabasePath) <> "" Then
                If File.Exists(sDatabasePath) Then
                    If CheckFileAttributes(sDatabasePath, sErrMsg) Then

                        Dim oFileInfo As New System.IO.FileInfo(sDatabasePath)
                        With cInit.Database
                            .DatabaseType = DataSourceType.Access
                            .MDBPath = sDatabasePath
                            .DatabasePassword = "<DATABASE_PASSWORD>"
                            .DatabaseName = oFileInfo.Name
                            .ProviderString = ""
                        End With
                        bAnswer = True
                    Else
                        bAnswer = False
                    End If
                Else
                    ' This case is reached when Dir$ matches but File.Exists is False, as with a
                    ' wildcard pattern. The result is True with a message set and cInit.Database
                    ' unchanged.
                    sErrMsg = GetLangString(157) & " : " & vbNewLine & sDatabasePath
                    bAnswer = True
                End If
            Else
                sErrMsg = GetLangString(296) & " : " & Space(1) & sDatabasePath & Space(1) & GetLangString(157)
                bAnswer = False
            End If


        Catch ex As Exception
            bAnswer = False
            moException.HandleException(ex)
        Finally
            SetAccessDatabaseProperties = bAnswer
        End Try
    End Function

    Private Function SetSQLServerDatabaseProperties(ByRef sErrorMsg As String) As Boolean
        Dim bAnswer As Boolean = False

        Dim sDatabaseName As String = ""
        Dim sServerName As String = ""
        Dim sUserId As String = ""
        Dim sUserPassword As String = ""
        Dim sTrustedConnection As String = ""
        Dim sExpressEdition As String = ""

        Try
            ' The result starts True and turns False only when an exception is thrown; empty or
            ' missing settings do not fail here.
            bAnswer = True
            With cInit.Database
                .DatabaseType = DataSourceType.SQLServer

                ' Get the file path and get the file name.
                GetKeyValueFromConfig("Server", sServerName)
                GetKeyValueFromConfig("DatabaseName", sDatabaseName)
                GetKeyValueFromConfig("SQLUserId", sUserId)
                GetKeyValueFromConfig("SQLPassword", sUserPassword)
                GetKeyValueFromConfig("TrustedConnection", sTrustedConnection)
                GetKeyValueFromConfig("ExpressEdition", sExpressEdition)

                ' Keys missing from config leave these strings empty, and the empty values are
                ' still assigned to the database object.
                .DatabaseServer = sServerName
                .DatabaseName = sDatabaseName
                .SQLLoginId = sUserId
                .SQLPassword = sUserPassword

                ' Only an exact "Y" turns a flag on. Any other value leaves SQLExpress or
                ' TrustedConnection as they already were on cInit.Database, rather than setting
                ' them False.
                If sExpressEdition = "Y" Then
                    .SQLExpress = True
                End If

                If sTrustedConnection = "Y" Then
                    .TrustedConnection = True
                End If

            End With

        Catch ex As Exception
            bAnswer = False
            moException.HandleException(ex)

        Finally
            SetSQLServerDatabaseProperties = bAnswer

        End Try

    End Function
    ''' <summary>
    ''' Opens the executable's configuration on every call, with no caching. When the key is absent
    ''' or appSettings is empty, sKeyValue stays as the caller passed it, and callers rely on that
    ''' for defaults.
    ''' </summary>
    Friend Sub GetKeyValueFromConfig(ByVal sKeyName As String, ByRef sKeyValue As String)
        Dim config As Configuration

        Try
            config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            ' AppSettings is expected to be defined in the config file.
            If config.AppSettings.Settings.Count = 0 Then
            Else
                Dim arr As String()
                arr = config.AppSettings.Settings.AllKeys
                ' AllKeys is sorted so BinarySearch can be used on it. Both calls use the default
                ' comparer, so the sort and the search agree. The value is then fetched by name
                ' through Settings.Item.
                System.Array.Sort(arr)
                If System.Array.BinarySearch(arr, sKeyName) >= 0 Then
                    ' Prefixing "" turns a Nothing value into an empty string.
                    sKeyValue = "" & config.AppSettings.Settings.Item(sKeyName).Value
                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            config = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the file's attributes can be read and the read-only bit is clear.
    ''' </summary>
    Public Function CheckFileAttributes(ByVal sFileName As String, ByRef sErrMsg As String) As Boolean

        Dim bCanProceed As Boolean
        Try

            ' Under Option Strict Off the masked attribute is converted to Boolean, so a set
            ' ReadOnly bit, being non-zero, counts as True.
            If IO.File.GetAttributes(sFileName) And IO.FileAttributes.ReadOnly Then
                bCanProceed = False
                sErrMsg = GetLangString(156) & " : " & vbNewLine & sFileName
            Else
                bCanProceed = True
            End If

        Catch ex As Exception
            ' When GetAttributes throws, for example for a missing file, a message box shows the
            ' exception text. sErrMsg is left as it was and the result stays False.
            MessageBox.Show(ex.Message)
        Finally
            CheckFileAttributes = bCanProceed
        End Try


    End Function

    ''' <summary>
    ''' Decides whether a typed decimal separator may be added, using the current culture's
    ''' separator. With ".": "12.5" gives position 3, so the result is False; "125" gives 0, so the
    ''' result is True. Any other key returns False because bAnswer is never set for it.
    ''' </summary>
    Friend Function CheckSecondDecimalPoint(ByVal sStringToCheck As String, ByVal e As KeyPressEventArgs) As Boolean
        Dim lPosition As Int32
        Dim sChar As String
        Dim bAnswer As Boolean
        Try
            Dim oNumberFormatInfo As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
            With oNumberFormatInfo
                If .NumberDecimalSeparator = e.KeyChar Then
                    sChar = .NumberDecimalSeparator
                    lPosition = InStr(1, sStringToCheck, sChar, CompareMethod.Text)
                    If lPosition > 0 Then
                        'if one dot already in string ignore
                        bAnswer = False
                    Else
                        'Allow dot
                        bAnswer = True
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            CheckSecondDecimalPoint = bAnswer
        End Try

    End Function

    ''' <summary>
    ''' Fills the global gsPermissions array for the logged-in user, with giNoOfSecurity as its
    ''' upper bound. Entries from DBSecurity.MODULE_SETUP_DATABUILD to giNoOfSecurity are copied
    ''' from cUserSecurity, or all set to USER_NONE when the lookup fails. Entries below that start
    ''' index keep their default.
    ''' </summary>
    Friend Sub GetUserPermissions()
        Dim oUserSecurity As New cUserSecurity(giNoOfSecurity)
        Dim bAnswer As Boolean = False
        Dim nSecurityCounter As Integer

        ' ReDim without Preserve discards permissions from any earlier call before they are filled
        ' again.
        ReDim gsPermissions(giNoOfSecurity)
        oUserSecurity.UserId = cInit.CurrentLoggedInUser
        If oUserSecurity.GetUserSecurity = True Then
            For nSecurityCounter = DBSecurity.MODULE_SETUP_DATABUILD To giNoOfSecurity
                gsPermissions(nSecurityCounter) = oUserSecurity.UserPermissions(nSecurityCounter)

            Next
            bAnswer = True
        Else
            For nSecurityCounter = DBSecurity.MODULE_SETUP_DATABUILD To giNoOfSecurity
                gsPermissions(nSecurityCounter) = DBSecurity.USER_NONE
            Next
            bAnswer = False
        End If

    End Sub

End Module
