' Starts the feedback utility. It refuses to run a second copy, finds the settings file beside the
' executable, loads language strings for this program and for the PriroZo component library, reads
' database settings from appSettings, and proves a connection opens before showing frmMain
' modally. The steps in main run in a fixed order because each one stores module state the next
' one reads: msConfigFile feeds GetJALNENEXDatabaseDetails, whose fields feed
' SetDatabaseProperties, which builds moDatabase for the Database property. Failures come back as
' Boolean results with a message in a ByRef string, which is shown once before the application
' exits.
Option Strict Off
Option Explicit On
Option Infer On
Imports PriroZo

Imports PriroZo.cDatabase

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.Configuration

Module mGlobal
    Public Const gsProgramId As String = "AMTSUSERFBAPP"

    ''' <summary>
    ''' Shared handler for exceptions caught in this module's routines.
    ''' </summary>
    Private moException As New cException

    Public gsTitle As String = ""

    ''' <summary>
    ''' Chosen in main from the DatabaseType setting: "1" selects SQL Server, "2" selects Access,
    ''' and an empty value selects NotSet.
    ''' </summary>
    Private muDatabaseSelected As mCommonGlobals.DataSourceType
    ''' <summary>
    ''' These connection fields are filled from same-named appSettings keys and stay "" when a key
    ''' is absent.
    ''' </summary>
    Private msJALNENEXDatabasePath As String = ""
    Private msDatabaseType As String = ""
    Private msDatabaseServer As String = ""
    Private msDatabaseName As String = ""
    Private msSQLLoginId As String = ""
    Private msSQLPassword As String = ""
    Private msSQLExpress As String = ""
    Private msTrustedConnection As String = ""
    ''' <summary>
    ''' Nothing until SetDatabaseProperties runs, and replaced by a new instance on each call.
    ''' </summary>
    Private moDatabase As PriroZo.cDatabase = Nothing
    ''' <summary>
    ''' Set only after CheckAMTSV2ConfigFilePresent has confirmed that the file exists.
    ''' </summary>
    Private msConfigFile As String = ""

    ''' <summary>
    ''' Exposes the database object that main configured and test-opened; its connection is left
    ''' closed after that test.
    ''' </summary>
    ReadOnly Property Database() As cDatabase
        Get
            Database = moDatabase
        End Get
    End Property

    Sub main()
        Dim bResult As Boolean = True
        Dim sMsgExit As String = ""
        Dim bExit As Boolean = True
        Dim bContinue As Boolean = True
        Dim sMessage As String = ""
        Dim sMsg As String = ""

        Try
            ' The lookup by name includes the current process, so a count above 1 means another
            ' instance is running.
            If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
                sMsgExit = "JALNENEX User Feedbank Utility is already running and probably minimized." & vbCrLf & "Please check taskbar."
                bResult = False
            Else
                bResult = True
            End If
            ' Each stage runs only while bResult is still True, so the first failure's message is
            ' the one that gets shown.
            If bResult Then
                bResult = CheckAMTSV2ConfigFilePresent(sMsgExit)
            End If
            If bResult Then
                ' This program's language must load first, because SetComponentLanguage copies its
                ' LanguageId to the component library.
                If InitMyLanguage() Then
                    If SetComponentLanguage(sMsgExit) Then
                        ' The title is translated, so it can only be read after the language file
                        ' has loaded.
                        gsTitle = GetLangString("JALNENEX User Feedbank Utility")
                        If GetJALNENEXDatabaseDetails() Then
                            If msDatabaseType <> "" Then
                                If msDatabaseType = "1" Then
                                    muDatabaseSelected = DataSourceType.SQLServer
                                ElseIf msDatabaseType = "2" Then
                                    muDatabaseSelected = DataSourceType.Access
                                End If
                            Else
                                muDatabaseSelected = DataSourceType.NotSet
                            End If
                            ' A database is configured and test-opened only when a known type was
                            ' selected.
                            If muDatabaseSelected <> DataSourceType.NotSet Then
                                If SetDatabaseProperties(sMsgExit) Then
                                    bResult = True
                                Else
                                    bResult = False
                                End If
                            End If
                        Else
                            bResult = False
                            sMsgExit = GetLangString("Error occured while getting JALNENEX Database details")
                        End If
                    Else
                        bResult = False
                        sMsgExit = "Error occured while getting language file for JALNENEX User Feedbank Utility."
                    End If
                Else
                    bResult = False
                    sMsgExit = "Error occured while getting language file for JALNENEX User Feedbank Utility."
                End If
            End If

            If bResult Then
                ' ShowDialog blocks until the form closes; clearing the default form instance
                ' afterwards releases it.
                frmMain.ShowDialog()
                frmMain = Nothing
            Else
                ' A stage that failed inside a handled exception sets no message, so only the exit
                ' call runs.
                If sMsgExit <> "" Then
                    sMsgExit = sMsgExit & vbCrLf & "Apllication Will be terminated"
                    System.Windows.Forms.MessageBox.Show(sMsgExit, "JALNENEX Feedbank Manager", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                System.Windows.Forms.Application.Exit()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at once when a language is already loaded; otherwise it points the loader at
    ''' the executable and the LanguageFile folder under the startup path.
    ''' </summary>
    Private Function InitMyLanguage() As Boolean
        Dim bRetValue As Boolean = False

        If Not (cLangInitialize.LanguageLoaded) Then
            cLangInitialize.ClientConfigPath = System.Windows.Forms.Application.StartupPath & "\" & "AlneRen.exe"
            cLangInitialize.LanguageFilePath = System.Windows.Forms.Application.StartupPath & "\" & "LanguageFile"
            If cLangInitialize.LoadLanguage() Then
                bRetValue = True
            End If
        Else
            bRetValue = True
        End If

        Return bRetValue
    End Function

    ''' <summary>
    ''' Copies the language id and file paths onto the PriroZo library's own language holder so both
    ''' use the same language. It sets an error message only when the library's load fails.
    ''' </summary>
    Private Function SetComponentLanguage(ByRef sErrorMessage As String) As Boolean
        Dim bRetValue As Boolean = False
        Dim bResult As Boolean = False
        Try

            bRetValue = False
            bResult = False
            'Set Language of Generic Utilities
            bRetValue = False

            'Set the language properties 
            PriroZo.cLangInitialize.LanguageId = cLangInitialize.LanguageId
            PriroZo.cLangInitialize.LanguageFilePath = System.Windows.Forms.Application.StartupPath & "\" & "LanguageFile"
            PriroZo.cLangInitialize.ClientConfigPath = System.Windows.Forms.Application.StartupPath & "\" & "AlneRen.exe"
            'Load the Language File For Generic Utilities
            If Not (PriroZo.cLangInitialize.LanguageLoaded) Then
                If PriroZo.cLangInitialize.LoadLanguage() Then
                    bResult = True
                Else
                    sErrorMessage = "Error occured while getting language For Generic Uitilities "
                End If
            End If

        Catch ex As Exception
            bResult = False
        Finally
            ' The assignment sits in Finally so that an exception path still returns the value
            ' bResult holds.
            SetComponentLanguage = bResult
        End Try
    End Function

    ''' <summary>
    ''' Builds a new cDatabase, fills it for the selected source type, then opens and closes a
    ''' connection as a test. On a failed open, the object's ErrorMsg becomes the caller's message.
    ''' </summary>
    Friend Function SetDatabaseProperties(ByRef sErrorMsg As String) As Boolean
        Dim bRetVal As Boolean = False

        Try
            moDatabase = New cDatabase
            Select Case muDatabaseSelected
                Case mCommonGlobals.DataSourceType.Access
                    bRetVal = SetAccessDatabaseProperties(sErrorMsg)
                Case mCommonGlobals.DataSourceType.SQLServer
                    bRetVal = SetSQLServerDatabaseProperties(sErrorMsg)
                Case Else
                    bRetVal = False
                    sErrorMsg = "Database is not set"
            End Select

            If bRetVal Then
                With moDatabase
                    ' The connection is opened only to prove the settings work and is closed
                    ' straight away.
                    If .OpenConnection Then
                        bRetVal = True
                        .CloseConnection()
                    Else
                        bRetVal = False
                        sErrorMsg = .ErrorMsg
                    End If
                End With
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetDatabaseProperties = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Accepts the configured file only if it exists and is not read-only; CheckFileAttributes
    ''' writes the message when it is read-only.
    ''' </summary>
    Private Function SetAccessDatabaseProperties(ByRef sErrMsg As String) As Boolean
        Dim bRetVal As Boolean = False
        Dim oFileInf As FileInfo = Nothing

        Try
            If Dir(msJALNENEXDatabasePath) <> "" Then
                If File.Exists(msJALNENEXDatabasePath) Then
                    'Code to check if File is Read only
                    If CheckFileAttributes(msJALNENEXDatabasePath, sErrMsg) Then
                        'All is well ..... proceed the way you want
                        oFileInf = New FileInfo(msJALNENEXDatabasePath)

                        With moDatabase
                            .DatabaseType = DataSourceType.Access
                            .MDBPath = msJALNENEXDatabasePath
                            .DatabasePassword = "ACCESS_DB_PASSWORD_PLACEHOLDER"
                            ' DatabaseName gets the file name with its extension, e.g.
                            ' C:\data\fb.mdb gives "fb.mdb".
                            .DatabaseName = oFileInf.Name
                            .ProviderString = ""

                            bRetVal = True
                        End With
                    Else
                        bRetVal = False
                    End If
                Else
                    sErrMsg = GetLangString("Could not found database") & " : " & vbCrLf & msJALNENEXDatabasePath
                    bRetVal = False
                End If
            Else
                sErrMsg = GetLangString("Database") & " : " & Space(1) & msJALNENEXDatabasePath & Space(1) & GetLangString("Not found")
                bRetVal = False
            End If
        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        Finally
            SetAccessDatabaseProperties = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Copies the SQL Server fields onto moDatabase. SQLExpress and TrustedConnection are switched
    ''' on only for an exact, case-sensitive "Y"; any other value leaves the object's defaults.
    ''' Returns True unless a property setter throws.
    ''' </summary>
    Private Function SetSQLServerDatabaseProperties(ByRef sErrorMsg As String) As Boolean
        Dim bRetVal As Boolean = False

        Try
            bRetVal = True
            With moDatabase
                .DatabaseType = DataSourceType.SQLServer
                .DatabaseServer = msDatabaseServer
                .DatabaseName = msDatabaseName
                .SQLLoginId = msSQLLoginId
                .SQLPassword = msSQLPassword
                If msSQLExpress = "Y" Then
                    .SQLExpress = True
                End If
                If msTrustedConnection = "Y" Then
                    .TrustedConnection = True
                End If
            End With

        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        Finally
            SetSQLServerDatabaseProperties = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Opens msConfigFile as a mapped exe configuration at ConfigurationUserLevel.None, so only
    ''' that file is read, not per-user files. Returns True even when it finds no settings.
    ''' </summary>
    Private Function GetJALNENEXDatabaseDetails() As Boolean
        Dim bResult As Boolean = False
        Dim oConfig As Configuration
        Dim oFileMap As ExeConfigurationFileMap = Nothing
        Dim Settings() As String

        Try
            oFileMap = New ExeConfigurationFileMap
            oFileMap.ExeConfigFilename = msConfigFile
            oConfig = ConfigurationManager.OpenMappedExeConfiguration(oFileMap, ConfigurationUserLevel.None)


            If oConfig.AppSettings.Settings.Count = 0 Then
                'Do nothing
            Else
                Settings = oConfig.AppSettings.Settings.AllKeys
                ' BinarySearch needs an array sorted with the same comparer it uses; both use the
                ' default string comparer here, and a negative result means the key is absent.
                Array.Sort(Settings)


                If (Array.BinarySearch(Settings, "DatabasePath")) >= 0 Then
                    ' Concatenating with "" turns a Nothing value into an empty string.
                    msJALNENEXDatabasePath = "" & oConfig.AppSettings.Settings("DatabasePath").Value
                End If

                If (Array.BinarySearch(Settings, "DatabaseType")) >= 0 Then
                    msDatabaseType = "" & oConfig.AppSettings.Settings("DatabaseType").Value
                End If

                If (Array.BinarySearch(Settings, "Server")) >= 0 Then
                    msDatabaseServer = "" & oConfig.AppSettings.Settings("Server").Value
                End If

                If (Array.BinarySearch(Settings, "DatabaseName")) >= 0 Then
                    msDatabaseName = "" & oConfig.AppSettings.Settings("DatabaseName").Value
                End If

                If (Array.BinarySearch(Settings, "SQLUserId")) >= 0 Then
                    msSQLLoginId = "" & oConfig.AppSettings.Settings("SQLUserId").Value
                End If

                If (Array.BinarySearch(Settings, "SQLPassword")) >= 0 Then
                    msSQLPassword = "" & oConfig.AppSettings.Settings("SQLPassword").Value
                End If

                If (Array.BinarySearch(Settings, "ExpressEdition")) >= 0 Then
                    msSQLExpress = "" & oConfig.AppSettings.Settings("ExpressEdition").Value
                End If

                If (Array.BinarySearch(Settings, "TrustedConnection")) >= 0 Then
                    msTrustedConnection = "" & oConfig.AppSettings.Settings("TrustedConnection").Value
                End If
            End If

            ' An empty appSettings also reaches here, leaving msDatabaseType "" so that main
            ' selects NotSet.
            bResult = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oFileMap = Nothing
            oConfig = Nothing
            GetJALNENEXDatabaseDetails = bResult
        End Try
    End Function

    ''' <summary>
    ''' Tests only the ReadOnly bit. E.g. Archive|ReadOnly (0x21) And ReadOnly (0x1) gives 1, so the
    ''' file is rejected. If reading the attributes throws, it shows the exception text and returns
    ''' False without setting sErrMsg.
    ''' </summary>
    Public Function CheckFileAttributes(ByVal sFileName As String, ByRef sErrMsg As String) As Boolean
        Dim bRetVal As Boolean = False
        Try
            If (System.IO.File.GetAttributes(sFileName) And FileAttributes.ReadOnly) <> 0 Then
                bRetVal = False
                sErrMsg = GetLangString("Please check attributes of file") & " : " & vbCrLf & sFileName
            Else
                bRetVal = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            CheckFileAttributes = bRetVal
        End Try
    End Function

    Private Function CheckAMTSV2ConfigFilePresent(ByRef sErrorMsg As String) As Boolean
        Dim sConfigFile As String = ""
        Dim bRetVal As Boolean = False

        Try
            ' The main program (OBVEVEX.1.exe, whose settings are in its own .exe.config) wins
            ' over BELVATECV3.exe when both are present. When neither exists, sConfigFile stays
            ' "" and File.Exists("") is False, so the message shows an empty path.
            If File.Exists(System.Windows.Forms.Application.StartupPath & "\" & "OBVEVEX.1.exe") Then
                sConfigFile = System.Windows.Forms.Application.StartupPath & "\" & "OBVEVEX.1.exe.config"
            ElseIf File.Exists(System.Windows.Forms.Application.StartupPath & "\" & "BELVATECV3.exe") Then
                ' This file name is not the executable name plus ".config", unlike the first case.
                sConfigFile = System.Windows.Forms.Application.StartupPath & "\" & "BELVATECV3.Config"
            End If

            If File.Exists(sConfigFile) Then
                bRetVal = True
                ' Stored only on success, for GetJALNENEXDatabaseDetails to open later.
                msConfigFile = sConfigFile
            Else
                bRetVal = False
                sErrorMsg = "Config File " & vbCrLf & sConfigFile & vbCrLf & "Not Found"
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckAMTSV2ConfigFilePresent = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Looks up text in this program's own language table, not the PriroZo library's table, so this
    ''' program's language must be loaded first.
    ''' </summary>
    Public Function GetLangString(ByVal sLangID As String) As String
        Return cLangInitialize.GetLangString(sLangID)
    End Function
End Module
