' Applies a text file of schema-change records to an Access or SQL Server database and writes a
' log of what happened. StartDBModification either opens the editor form or calls StartProcessing.
' StartProcessing opens or creates the log, connects through ValidateDatabaseInfo (which also
' reads the stored version from the DBINFO key/value table), then reads the data file line by
' line. Each version line is split into mArrLine, compared with that stored version, turned into
' one action structure by ReadArray, checked, and executed by DoModifications through cDBCommands.
' CompareWithPreviousVersion keeps the highest applied version, and UpdateDBInfo writes it back
' once the file ends. Per-line state lives in instance fields that InitStructures resets before
' every line, while the log file number, database type and log-mode flags are Shared and so common
' to all instances.
Imports PriroZo
Imports System.IO
Imports System.Math
Public Class cModifyDatabase
    ''' <summary>
    ''' Version, date, table and action of the data-file line being processed; InitStructures clears
    ''' it before each line and ReadArray fills it from mArrLine.
    ''' </summary>
    Private mStruDbDetails As DbDetails
    '*********************************************************************************************************************************

    'Private structures for checking the modifications and creations in a database.
    Private Structure AddFieldAction
        ''' <summary>
        ''' Used by both AF and MF lines: the field name, the numeric type code from GetDataType,
        ''' and a width that stays 0 when the line gives none.
        ''' </summary>
        Dim sFldName As String
        Dim iFldType As Integer
        Dim iFldWidth As Integer
    End Structure

    Private Structure AddIndexAction
        ''' <summary>
        ''' The field part may hold several comma-joined column names, rebuilt by ReadArray from the
        ''' tokens after the index name.
        ''' </summary>
        Dim sIdxName As String
        Dim sFldName As String
    End Structure

    Private Structure AddPrimaryKeyAction
        Dim sConstraintNm As String
        Dim sFldName As String
    End Structure

    ''' <summary>
    ''' Single-column relations use sFldName and sPrimaryFldName; when the foreign-key token
    ''' contains "|" the flag below is set and the two arrays hold the split column lists instead.
    ''' </summary>
    Private Structure AddRelationAction
        Dim sConstraintNm As String
        Dim sFldName As String
        Dim sPrimaryTbNm As String
        Dim sPrimaryFldName As String
        Dim sForeignKeyFields() As String
        Dim sPrimaryKeyFields() As String
        ''' <summary>
        ''' Set by ReadArray for every AR line and read by both CheckActionInputs and
        ''' DoModifications to choose between the string fields and the array fields.
        ''' </summary>
        Dim bForMultipleFieldsOfForignKey As Boolean
    End Structure

    Private Structure DeleteFieldAction
        Dim sFldName As String
    End Structure

    Private Structure DeleteIndexAction
        Dim sIdxName As String
    End Structure

    Private Structure DeleteRelationAction
        Dim sRelName As String
    End Structure

    '*********************************************************************************************************************************

    Private Structure DbDetails
        ''' <summary>
        ''' Holds the raw first token, leading "V" included; CompareWithPreviousVersion and
        ''' UpdateDBInfo strip that letter before comparing or storing.
        ''' </summary>
        Dim sVersion As String
        Dim sDate As String
        ''' <summary>
        ''' Database name, server and credentials here are only filled by GetDBParameters from
        ''' msDBInFo; the connection itself uses the class properties.
        ''' </summary>
        Dim sDbName As String
        Dim sServerName As String
        Dim sUserName As String
        Dim sUserPwd As String
        Dim sTbName As String
        ''' <summary>
        ''' Set by SelectAction from the third token; None means the code was not recognised and
        ''' CheckActionInputs will reject the line.
        ''' </summary>
        Dim uDbAction As EnumDatabaseActions
    End Structure

    ''' <summary>
    ''' One instance per action kind; only the one that matches mStruDbDetails.uDbAction is filled
    ''' and read for a given line.
    ''' </summary>
    Private mStruDbAI As AddIndexAction
    Private mStruDbAF As AddFieldAction
    Private mStruDbAP As AddPrimaryKeyAction
    Private mStruDbAR As AddRelationAction
    Private mStruDbDF As DeleteFieldAction
    Private mStruDbDI As DeleteIndexAction
    Private mStruDbDR As DeleteRelationAction

    Public Event ProcessingDBModify(ByVal iIncrement As Integer)

    ''' <summary>
    ''' Shared, so one exception handler and one database type serve every instance, and the Shared
    ''' GetDataType can read the type without an instance.
    ''' </summary>
    Private Shared moException As New cException
    Private Shared muDatabaseType As EnumDatabaseType
    Private msErrMsg As String
    Private msServerName As String
    Private msDatabaseFilePath As String
    Private msDatabaseFile As String
    Private msLoginId As String
    Private msPassword As String

    Private msDatFilePath As String
    Private msDatFile As String
    Private msLogFile As String
    Private msStore_DBVersionToUpdate As String
    Private msStore_DBDateToUpdate As String
    ''' <summary>
    ''' File number of the open log; 0 means no log is open, and OpenLogFile does nothing unless it
    ''' is 0. StartProcessing sets it back to 0 in its Finally block.
    ''' </summary>
    Friend Shared mihFile As Integer
    ''' <summary>
    ''' Together with the next flag this chooses how OpenLogFile opens the log: overwrite, append
    ''' after asking the user once, or append silently.
    ''' </summary>
    Private Shared mbLogFileAppend As Boolean
    Private Shared mbLogFileAppendAsk As Boolean
    Private Shared msLogFileName As String
    ''' <summary>
    ''' Kind markers stored beside each keyword in mArrProperties: a stand-alone keyword takes no
    ''' value, a VAL keyword takes the next token as its value.
    ''' </summary>
    Friend Const msPropertyKind_StandAlone As String = "T/EL"
    Friend Const msPropertyKind_WithValue As String = "VAL"

    Friend Const msIdentity As String = "IDENTITY"
    Friend Const msIdentitySeed As String = "IDENTITY SEED"
    Friend Const msIdentityIncrement As String = "IDENTITY INCREMENT"
    Friend Const msNotNull As String = "NOT NULL"
    Friend Const msNull As String = "NULL"
    Friend Const msDefault As String = "DEFAULT"
    Friend Const msUnique As String = "UNIQUE"


    ''' <summary>
    ''' Column names and key values of the DBINFO table, which stores one DBVersion row and one
    ''' DBDate row.
    ''' </summary>
    Private Const msField_DbKey As String = "DBKey"
    Private Const msField_DbValue As String = "DBValue"
    Private Const msTable_DbInfo As String = "DBINFO"
    Private Const msConst_DBVersion As String = "DBVersion"
    Private Const msConst_DBDate As String = "DBDate"
    ''' <summary>
    ''' Index of the version token inside mArrLine; ParseLine strips the first character of this
    ''' token into msLineVersion.
    ''' </summary>
    Private Const miConst_LineVersion As Integer = 0


    ''' <summary>
    ''' Number of property keywords; mArrProperties holds one row per keyword with its name in
    ''' column 0 and its kind in column 1.
    ''' </summary>
    Friend Const miCnt_Property As Integer = 7
    Private mArrProperties(miCnt_Property - 1, 1) As String
    ''' <summary>
    ''' Comma-separated tokens of the current data line: 0 version, 1 date, 2 action code, 3 table,
    ''' then action-specific values from index 4.
    ''' </summary>
    Private mArrLine() As String
    Private msDBInFo As String
    ''' <summary>
    ''' The version from the current line without its first character, with the decimal symbol
    ''' replaced by cGlobalGen.ReplaceDecimalSymbol.
    ''' </summary>
    Private msLineVersion As String
    ''' <summary>
    ''' Last message written by this class; StartProcessing checks whether ReadArray left it empty
    ''' to decide whether to log a generic failure line.
    ''' </summary>
    Private Shared msLogMsg As String

    Private miIncrement As Integer
    ''' <summary>
    ''' Table of the previous non-relation line, so ReadArray writes a table heading to the log only
    ''' when the table changes; msTableName2 does the same for the primary table of relation lines.
    ''' </summary>
    Private msTableName1 As String
    Private msTableName2 As String
    Private muLoginForSystem As LoginForSystem
    Private mbIsTrustedConnection As Boolean = False
    Private moGlobalGen As New cGlobalGen


    ' the version contained in the database,  or 0 if DB doesn't support versionning
    Private mnCurrentVersion As Single = 0
    ''' <summary>
    ''' Version string read from DBINFO when connecting; every data line is compared against this
    ''' value, which is not updated while the file is processed.
    ''' </summary>
    Private msCurrentVersion As String = ""

    ''' <summary>
    ''' Login system passed to the editor form and used by CheckFileExist to apply a file-name rule
    ''' to .dat files for one specific system.
    ''' </summary>
    Public WriteOnly Property ModifyDBForSystem() As LoginForSystem
        Set(ByVal Value As LoginForSystem)
            muLoginForSystem = Value
        End Set
    End Property

    Public WriteOnly Property TrustedConnnection() As Boolean
        Set(ByVal Value As Boolean)
            mbIsTrustedConnection = Value
        End Set
    End Property

    Private Shared mbDeleteCascade As Boolean = False
    Friend Shared WriteOnly Property DeleteCascade() As Boolean
        Set(ByVal Value As Boolean)
            mbDeleteCascade = Value
        End Set
    End Property

    Private Shared mbUpdateCascade As Boolean = False
    Friend Shared WriteOnly Property UpdateCascade() As Boolean
        Set(ByVal Value As Boolean)
            mbUpdateCascade = Value
        End Set
    End Property

    Private Shared muShowDatabaseTypes As EnumShowDatabaseTypes = EnumShowDatabaseTypes.ShowAll
    ''' <summary>
    ''' Chooses which database-type radio buttons ShowDBModifyEditor shows; the Shared default shows
    ''' both.
    ''' </summary>
    Public WriteOnly Property ShowDatabaseTypes() As EnumShowDatabaseTypes
        Set(ByVal Value As EnumShowDatabaseTypes)
            muShowDatabaseTypes = Value
        End Set
    End Property

    ' Database Log File
    Public Property LogFileName() As String
        Get
            LogFileName = msLogFile
        End Get
        Set(ByVal Value As String)
            msLogFile = Value
        End Set
    End Property

    ' Error Message
    Public ReadOnly Property ErrMessage() As String
        Get
            ErrMessage = msErrMsg
        End Get
    End Property

    ' DatabaseType
    Public Shared Property DatabaseType() As EnumDatabaseType
        Get
            DatabaseType = muDatabaseType
        End Get
        Set(ByVal Value As EnumDatabaseType)
            muDatabaseType = Value
        End Set
    End Property

    'Access Database File path
    Public WriteOnly Property DatabaseFilePath() As String
        Set(ByVal Value As String)
            msDatabaseFilePath = Value
        End Set
    End Property

    ' SQL Server Database Name
    Public Property DatabaseFile() As String
        Get
            DatabaseFile = msDatabaseFile
        End Get
        Set(ByVal Value As String)
            msDatabaseFile = Value
        End Set
    End Property


    'SQL Server Database Server Name
    Public WriteOnly Property ServerName() As String
        Set(ByVal Value As String)
            msServerName = Value
        End Set
    End Property

    'Login Id for SQL Server database
    Public WriteOnly Property LoginId() As String
        Set(ByVal Value As String)
            msLoginId = Value
        End Set
    End Property

    'Login Password for SQL Server database
    Public WriteOnly Property Password() As String
        Set(ByVal Value As String)
            msPassword = Value
        End Set
    End Property

    'Database Default File Path
    Public Property DatFilePath() As String
        Get
            DatFilePath = msDatFilePath
        End Get
        Set(ByVal Value As String)
            msDatFilePath = Value
        End Set
    End Property

    ' Validates the inputs like Database type,Database file path from System.ini for Modification
    Private Function ValidateInputs() As Boolean
        Dim bStatus As Boolean
        Dim bError As Boolean = False
        Try
            ' The type must be exactly Access or SqlServer; any other enum value is logged as an
            ' error.
            If muDatabaseType <> EnumDatabaseType.Access And muDatabaseType <> EnumDatabaseType.SqlServer Then

                bError = True
                msLogMsg = mGlobal.GetLangString(28)
                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)

            End If


            If msDatabaseFilePath = "" Then
                bError = True
                msLogMsg = mGlobal.GetLangString(29)
                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            End If

            ' Only SQL Server needs a server name; an Access setup passes with it blank.
            If muDatabaseType = EnumDatabaseType.SqlServer Then
                If msServerName = "" Then
                    bError = True
                    msLogMsg = mGlobal.GetLangString(30)
                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                End If
            End If

            ' Trim makes a path made only of spaces count as missing.
            If Trim(msDatFilePath) = "" Then
                bError = True
                msLogMsg = mGlobal.GetLangString(31)
                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            End If

            If bError Then
                bStatus = False
            Else
                bStatus = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Assigned in Finally so that an exception, caught above, returns the False default of
            ' bStatus.
            ValidateInputs = bStatus
        End Try
    End Function

    ' Description: Start the Data file Processing to be used for database modifications.
    ' arguments: Boolean 
    ' returns: boolean
    Public Function StartDBModification(ByVal bShowDBModifyEditor As Boolean) As Boolean
        Try
            'Show the Editor for Database Modifications-Only for use with
            If bShowDBModifyEditor Then
                ShowDBModifyEditor()
                StartDBModification = True
            Else
                'If Dat file processing fails then log the error in the log file


                If Not StartProcessing() Then

                    'Display this error message,if the log file is not processed.
                    'Errors are logged into the different log files.
                    msErrMsg = mGlobal.GetLangString(22) & vbNewLine & mGlobal.GetLangString(23) & " " & msLogFileName

                Else
                    StartDBModification = True
                    'Display the message that database updation is completed
                    msErrMsg = mGlobal.GetLangString(24) & vbNewLine & mGlobal.GetLangString(23) & " " & msLogFileName

                End If


            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ' Shows the Database Modify Editor
    Private Sub ShowDBModifyEditor()
        Dim oForm As New frmModifyDatabase

        Try

            oForm.LoginForSystem = muLoginForSystem

            If muDatabaseType = EnumDatabaseType.Access Then

                oForm.rdbAccess.Checked = True

                ' The Access path label is filled only when both the folder and the file name are
                ' set, joined with a backslash.
                If Not msDatabaseFilePath Is Nothing Then
                    If Not msDatabaseFile Is Nothing Then
                        oForm.lblMdbPathDisp.Text = msDatabaseFilePath.Trim & "\" & msDatabaseFile.Trim
                    End If

                End If
                If Not msDatFilePath Is Nothing Then
                    oForm.lblDatFileDisp.Text = msDatFilePath.Trim
                End If

                If Not msPassword Is Nothing Then
                    oForm.lblPWRD.Text = msPassword
                End If
                If Not msLoginId Is Nothing Then
                    oForm.lblUserID.Text = msLoginId
                End If

            ElseIf muDatabaseType = EnumDatabaseType.SqlServer Then
                oForm.IsSQLServer = True

                oForm.rdbSqlServer.Checked = True

                oForm.txtDbName.Text = msDatabaseFile
                oForm.txtPassword.Text = msPassword
                oForm.txtUserName.Text = msLoginId
                oForm.txtServerName.Text = msServerName
                ' The two options are set as a pair so exactly one of them reflects
                ' mbIsTrustedConnection.
                oForm.optYes.Checked = mbIsTrustedConnection
                oForm.optNo.Checked = Not mbIsTrustedConnection

                If Not msDatFilePath Is Nothing Then
                    oForm.lblDatFileDisp.Text = msDatFilePath.Trim
                End If

            End If

            ' HideAll hides the whole group box, while the other values hide at most one radio
            ' button and keep the group visible.
            Select Case muShowDatabaseTypes

                Case EnumShowDatabaseTypes.Access
                    oForm.rdbSqlServer.Visible = False
                    oForm.rdbAccess.Visible = True
                    oForm.grpDbTypes.Visible = True

                Case EnumShowDatabaseTypes.SqlServer
                    oForm.rdbSqlServer.Visible = True
                    oForm.rdbAccess.Visible = False
                    oForm.grpDbTypes.Visible = True

                Case EnumShowDatabaseTypes.ShowAll
                    oForm.rdbAccess.Visible = True
                    oForm.rdbSqlServer.Visible = True
                    oForm.grpDbTypes.Visible = True

                Case EnumShowDatabaseTypes.HideAll
                    oForm.rdbAccess.Visible = False
                    oForm.rdbSqlServer.Visible = False
                    oForm.grpDbTypes.Visible = False

            End Select

            oForm.ShowDialog()
            oForm.Dispose()
            oForm = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the text as first/second/third separated by "/" and rebuilds it as second/first/third,
    ''' keeping at most four year characters, so month and day swap places before CDate parses it.
    ''' Any failure sets msErrMsg, which callers test, and returns the default DateTime; an empty
    ''' input also returns the default and leaves msErrMsg empty.
    ''' </summary>
    Private Function ConvertToDate(ByVal sDate As String) As DateTime
        Dim dtDate As DateTime
        Dim sNewDate As String
        Dim iPos As Integer
        Dim sMonth As String
        Dim sDay As String
        Dim sYear As String

        Try
            msErrMsg = ""
            If sDate <> "" Then
                sNewDate = sDate

                Dim systemFormat As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                Dim systemSeparator As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator

                ' With no "/" InStr gives 0, and Mid with a length of -1 raises, which is caught
                ' below and reported through msErrMsg.
                iPos = InStr(1, sDate, "/", vbTextCompare)
                sMonth = Mid(sDate, 1, iPos - 1)

                sNewDate = Mid(sNewDate, iPos + 1, sNewDate.Length)

                iPos = InStr(1, sNewDate, "/", vbTextCompare)

                sDay = Mid(sNewDate, 1, iPos - 1)
                sYear = Mid(sNewDate, iPos + 1, 4)

                dtDate = CDate(sDay & "/" & sMonth & "/" & sYear)
                ' Formatting with the current short date pattern and parsing again drops any time
                ' part.
                dtDate = CDate(Format(dtDate, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern))
            End If
        Catch ex As Exception
            msErrMsg = mGlobal.GetLangString(32)
        Finally
            ConvertToDate = dtDate
        End Try
    End Function

    ''' <summary>
    ''' Accepts the line when its version starts with "V" and its date parses with
    ''' Convert.ToDateTime. If that parse throws, the Catch retries with ConvertToDate and accepts
    ''' the line when that succeeds, so dates with month and day swapped are also allowed.
    ''' </summary>
    Private Function CheckVersionDate() As Boolean
        Dim bFlag As Boolean = False
        Dim sNewVersion As String = ""
        Dim oGlobalGen As New cGlobalGen
        Dim dTempDate As DateTime

        Try
            bFlag = False
            If Left(UCase(mStruDbDetails.sVersion), 1) = "V" Then
                ' Convert.ToDateTime throws on text it cannot read, so a bad date jumps to the
                ' Catch block instead of just making IsDate false.
                If IsDate(Convert.ToDateTime(Trim(mStruDbDetails.sDate))) Then
                    bFlag = True
                End If
            End If

            If bFlag Then
                sNewVersion = mStruDbDetails.sVersion
                If UCase(Left(sNewVersion, 1)) = "V" Then
                    sNewVersion = Mid(sNewVersion, 2)
                End If
                If Not cDBCommands.msDBVersion Is Nothing Then
                    If (ValidateVersionNumbers(sNewVersion & "", cDBCommands.msDBVersion & "")) Then
                        bFlag = True
                    Else
                        bFlag = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Second chance for the date with day and month swapped; only when this also fails is
            ' the line rejected and the exception handled.
            dTempDate = ConvertToDate(mStruDbDetails.sDate)
            If Not msErrMsg = "" Then
                bFlag = False
                msLogMsg = mGlobal.GetLangString(33)
                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                moException.HandleException(ex)
            Else
                If IsDate(dTempDate) Then
                    bFlag = True
                End If
            End If
        Finally
            CheckVersionDate = bFlag
            oGlobalGen = Nothing
        End Try
    End Function

    ' Description: Deletes the file previously written on disk and Create a new log file
    ' Arguments: String
    ' Returns:None
    Friend Shared Sub OpenLogFile()
        Dim sLine As String

        Try
            If mihFile = 0 Then
                mihFile = FreeFile()
                If mbLogFileAppend Then
                    If Not mbLogFileAppendAsk Then
                        ' let's log errors on the current record
                        mbLogFileAppendAsk = True
                        ' The question is asked at most once per run because the flag is set just
                        ' before the prompt, and StartProcessing clears it again at the start of
                        ' each run.
                        If MsgBox(msLogFileName & vbCrLf & mGlobal.GetLangString(34), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                                gsTitle) = MsgBoxResult.Yes Then
                            ' Clears read-only and other attributes so the file can be opened for
                            ' writing; this needs the file to exist, which StartProcessing ensures
                            ' by creating it first.
                            SetAttr(msLogFileName, vbNormal)
                            FileOpen(mihFile, msLogFileName, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
                            sLine = "----------------------------------------------------------------------------------------------------"
                            mGlobal.WriteToLog(mihFile, vbNewLine & sLine)
                            mGlobal.WriteToLog(mihFile, mGlobal.GetLangString(35) & " " & CStr(Now))
                        Else
                            SetAttr(msLogFileName, vbNormal)
                            FileOpen(mihFile, msLogFileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                            sLine = "----------------------------------------------------------------------------------------------------"
                            mGlobal.WriteToLog(mihFile, vbNewLine & sLine)
                            mGlobal.WriteToLog(mihFile, mGlobal.GetLangString(35) & " " & CStr(Now))
                        End If

                    Else
                        SetAttr(msLogFileName, vbNormal)
                        FileOpen(mihFile, msLogFileName, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
                        sLine = "----------------------------------------------------------------------------------------------------"
                        mGlobal.WriteToLog(mihFile, vbNewLine & sLine)
                        mGlobal.WriteToLog(mihFile, mGlobal.GetLangString(35) & " " & CStr(Now))
                    End If
                Else
                    ' create a new log file (first run)
                    mbLogFileAppend = True
                    ' Setting both flags here makes any later reopen in this run append instead of
                    ' wiping what was just written.
                    mbLogFileAppendAsk = True
                    SetAttr(msLogFileName, vbNormal)
                    FileOpen(mihFile, msLogFileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                    sLine = "----------------------------------------------------------------------------------------------------"
                    mGlobal.WriteToLog(mihFile, vbNewLine & sLine)
                    mGlobal.WriteToLog(mihFile, mGlobal.GetLangString(35) & " " & CStr(Now))
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    'Checks for the files that are specified in the system.ini file.
    Friend Function CheckFileExist(ByRef sFilePath As String) As Boolean
        ' returns true on success
        msErrMsg = ""
        Dim bErrorStatus As Boolean
        Dim sDbName As String = ""
        Dim sDbFileName As String = ""

        Try
            bErrorStatus = False
            ' An empty path fails with msErrMsg left empty, so callers fall back to their own
            ' message.
            If sFilePath <> "" Then

                If System.IO.File.Exists(sFilePath) Then
                    If CheckFileAttr(sFilePath) Then
                        bErrorStatus = True
                    Else
                        bErrorStatus = False
                        msErrMsg = mGlobal.GetLangString(36) & " " & vbCrLf & sFilePath
                    End If
                Else
                    bErrorStatus = False
                    msErrMsg = mGlobal.GetLangString(37) & " " & sFilePath & " " & mGlobal.GetLangString(38)
                    ' Clears the caller's variable too; StartProcessing rebuilds the log path
                    ' after this for that reason.
                    sFilePath = ""
                End If
            Else
                bErrorStatus = False
            End If


            If bErrorStatus Then
                Select Case muLoginForSystem
                    Case LoginForSystem.BrilliantFormulation
                        ' Only .dat files get the name rule, so log files and Access database
                        ' files passed here skip it.
                        If System.IO.Path.GetExtension(sFilePath).ToLower = ".dat" Then
                            If muDatabaseType = EnumDatabaseType.Access Then
                                sDbName = "BRLTFORMMODIFY"
                                ' for Access check that database name has the correct name
                                If System.IO.Path.GetFileNameWithoutExtension(sFilePath).ToString.ToLower <> sDbName.ToLower Then
                                    bErrorStatus = False
                                    msErrMsg = mGlobal.GetLangString(136)
                                Else
                                    bErrorStatus = True
                                End If
                            ElseIf muDatabaseType = EnumDatabaseType.SqlServer Then
                                sDbName = "BRLTFORMMODIFY_SQL"
                                sDbFileName = System.IO.Path.GetFileNameWithoutExtension(sFilePath).ToString.ToLower

                                ' A prefix match, so for SQL Server any base name that begins with
                                ' the required text passes, whatever follows it.
                                If Not sDbFileName.StartsWith(sDbName.ToLower) Then
                                    bErrorStatus = False
                                    msErrMsg = mGlobal.GetLangString(137)
                                Else
                                    bErrorStatus = True
                                End If

                            End If
                        Else
                            bErrorStatus = True
                        End If
                    Case Else
                        bErrorStatus = True
                End Select
            End If

            CheckFileExist = bErrorStatus
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckFileExist = bErrorStatus
        End Try
    End Function

    ' Checks Dat file and that log file is not a system file, a hidden
    ' file or a read only file.
    Private Function CheckFileAttr(ByVal sFilePath As String) As Boolean
        Dim bFlag As Boolean = True
        Dim iFileAttr As Integer


        Try
            If sFilePath <> "" Then
                If Dir(sFilePath) <> "" Then
                    iFileAttr = 0
                    iFileAttr = GetAttr(sFilePath) And vbReadOnly
                    ' The system bit is read only when the file is not read-only; any non-zero
                    ' result then rejects the file.
                    If iFileAttr = 0 Then iFileAttr = GetAttr(sFilePath) And vbSystem
                    If iFileAttr Then
                        bFlag = False
                    End If
                Else
                    bFlag = False
                End If
            Else
                bFlag = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckFileAttr = bFlag
        End Try
    End Function

    ' Subroutine FillPropertiesInArray()
    ' Purpose:This Subroutine fills the properties information in Array
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub FillPropertiesInArray()
        Dim lIndex As Integer

        Try
            lIndex = 0
            mArrProperties(lIndex, 0) = msIdentity
            mArrProperties(lIndex, 1) = msPropertyKind_StandAlone

            lIndex = 1
            mArrProperties(lIndex, 0) = msIdentitySeed
            mArrProperties(lIndex, 1) = msPropertyKind_WithValue

            lIndex = 2
            mArrProperties(lIndex, 0) = msIdentityIncrement
            mArrProperties(lIndex, 1) = msPropertyKind_WithValue

            lIndex = 3
            mArrProperties(lIndex, 0) = msNotNull
            mArrProperties(lIndex, 1) = msPropertyKind_StandAlone

            lIndex = 4
            mArrProperties(lIndex, 0) = msNull
            mArrProperties(lIndex, 1) = msPropertyKind_StandAlone

            lIndex = 5
            mArrProperties(lIndex, 0) = msDefault
            mArrProperties(lIndex, 1) = msPropertyKind_WithValue

            lIndex = 6
            mArrProperties(lIndex, 0) = msUnique
            mArrProperties(lIndex, 1) = msPropertyKind_StandAlone

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Subroutine InitStructures()
    ' Purpose:This Subroutine initializes all the structures
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub InitStructures()
        Try
            mStruDbDetails = New DbDetails()
            With mStruDbDetails
                .sDate = ""
                .uDbAction = EnumDatabaseActions.None
                .sDbName = ""
                .sServerName = ""
                .sTbName = ""
                .sUserName = ""
                .sUserPwd = ""
                .sVersion = ""
            End With

            ' ReDim without Preserve discards the previous line's properties; the upper bound 5
            ' gives six slots, indexes 0 to 5.
            ReDim cDBCommands.muPropertyFldArray(miCnt_Property - 2)

            With mStruDbAF
                .iFldWidth = 0
                .sFldName = ""
                .iFldType = 0
            End With

            mStruDbAI.sFldName = ""
            mStruDbAI.sIdxName = ""

            mStruDbAP.sConstraintNm = ""
            mStruDbAP.sFldName = ""

            With mStruDbAR
                .sConstraintNm = ""
                .sFldName = ""
                .sPrimaryFldName = ""
                .sPrimaryTbNm = ""
            End With

            mStruDbDF.sFldName = ""

            mStruDbDI.sIdxName = ""

            mStruDbDR.sRelName = ""

            ' Both key-column arrays go back to a single empty element; a multi-key AR line
            ' replaces them with Split results.
            ReDim mStruDbAR.sForeignKeyFields(0)
            ReDim mStruDbAR.sPrimaryKeyFields(0)


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Subroutine ParseLine()
    ' Purpose:This Subroutine parses the line in the array
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sTxtLine   String     In      Text Line ParseLine
    ' 2   asDataArray String Array Out     Data Array
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub ParseLine(ByVal sTxtLine As String, ByRef asDataArray() As String)
        Dim iToken As Integer
        Dim iIndex As Integer
        Try
            ' Commas are counted on the trimmed text, and StartProcessing already passes a trimmed
            ' line, so count and tokens match.
            iToken = CountToken(Trim(sTxtLine), ",") + 1
            ReDim asDataArray(iToken - 1)
            For iIndex = 0 To (iToken - 1)
                ' GetNextToken shortens sTxtLine on each call; it is ByVal here, so the caller's
                ' line is left whole.
                asDataArray(iIndex) = GetNextToken(sTxtLine, ",")

                ' the first token is the version
                If iIndex = miConst_LineVersion Then
                    msLineVersion = asDataArray(iIndex)
                    ' remove the first character 'v' 
                    msLineVersion = msLineVersion.Remove(0, 1)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Function CountToken()
    ' Purpose:This Function counts the tokens in the string
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sStr        String     In      String
    ' 2   sSepChar    String     In      Separation Character
    '----------------------------------------------------------------
    ' Returns:Integer
    Private Function CountToken(ByVal sStr As String, ByVal sSepChar As String) As Integer
        Dim iToken As Integer
        Dim i As Integer
        Dim iCount As Integer
        Try
            iToken = 0
            If sStr <> "" Then
                For i = 1 To Len(sStr)
                    If Mid(sStr, i, 1) = sSepChar Then iCount = iCount + 1
                Next
                iToken = iCount
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CountToken = iToken
        End Try
    End Function

    ' Function GetNextToken()
    ' Purpose:This Function gets the next token from the string
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sToken      String     In      Token string
    ' 2   sSepChar    String     In      Sepration Character
    '----------------------------------------------------------------
    ' Returns:String
    Private Function GetNextToken(ByRef sToken As String, ByVal sSepChar As String)
        Dim i As Integer
        Dim sTempVar As String = ""
        Dim bFlag As Boolean
        Try
            bFlag = False
            If sToken <> "" Then
                For i = 1 To Len(sToken)
                    If Mid(sToken, i, 1) = sSepChar Then
                        sTempVar = Left(sToken, i - 1)
                        sToken = Mid(sToken, i + 1)
                        bFlag = True
                        Exit For
                    End If
                Next
            End If
            If bFlag = False Then
                sTempVar = sToken
                sToken = ""
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetNextToken = sTempVar
        End Try
    End Function


    ' Function StartProcessing()
    ' Purpose:This Function checks Data file and starts processing Data file
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Boolean
    Friend Function StartProcessing() As Boolean
        Dim bStatus As Boolean
        Dim iFile As Integer
        Dim sTextLine As String
        Dim iEqualPos As Integer
        Dim bCheckPoint As Boolean
        Dim bChkTable As Boolean
        Dim bVersionDateInBrac As Boolean = False
        Dim bDatabaseConnected As Boolean

        Try
            bDatabaseConnected = False
            bStatus = False
            bCheckPoint = False
            bChkTable = False
            ' Cleared on every run so that OpenLogFile asks about appending again in each run.
            mbLogFileAppendAsk = False
            cDBCommands.msDBNameInFile = ""

            ' check if the log file exists - trim the line as some log file were created
            ' with a size of 1100 by another unknow process
            If Trim(msLogFile) = "" Then
                msLogFile = "MODIFYDB.Log"
            End If

            ' The log always lives in the application startup folder.
            msLogFileName = Application.StartupPath & "\" & msLogFile
            ' An existing, writable log is appended to. Otherwise the file is created empty and
            ' overwritten. Either way mihFile is forced to 0 first because OpenLogFile ignores the
            ' call while a number is set.
            If CheckFileExist(msLogFileName) Then

                ' append to current log file
                mbLogFileAppend = True
                mihFile = 0 ' force next OpenLogFile() call to re-evaluate 
                OpenLogFile()
            Else
                ' Rebuilt because the failed CheckFileExist above cleared msLogFileName through
                ' its ByRef parameter.
                msLogFileName = Application.StartupPath & "\" & msLogFile
                ' Created and closed at once only so that SetAttr in OpenLogFile finds an existing
                ' file.
                File.Create(msLogFileName).Close()

                If msLogFileName <> "" Then
                    ' start a new log file
                    mbLogFileAppend = False
                    mbLogFileAppendAsk = False
                    mihFile = 0 ' force next OpenLogFile() call to re-evaluate 
                    ' creates log file
                    OpenLogFile()
                End If
            End If

            ' Connecting also reads the database version into msCurrentVersion, which must be set
            ' before any line is compared.
            If ValidateDatabaseInfo() Then

                ' Database was connected
                bDatabaseConnected = True

                ' Database OK, check that data file exists
                If CheckFileExist(msDatFilePath) Then
                    bStatus = True
                Else
                    If msErrMsg <> "" Then
                        msLogMsg = msErrMsg
                    Else
                        msLogMsg = mGlobal.GetLangString(27)
                    End If
                    mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                End If

                'If data file is OK, proceed with processing
                If bStatus Then
                    ' Reset so the final result reflects whether any change was applied, not
                    ' merely that the files were found.
                    bStatus = False

                    ' Kept for GetDBParameters, which parses it into mStruDbDetails.
                    msDBInFo = msDatabaseFilePath

                    ' initializes the properties array for IDENTITY, NOTNULL etc.
                    FillPropertiesInArray()
                    iFile = FreeFile()

                    FileOpen(iFile, msDatFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
                    Do While Not (EOF(iFile))
                        InitStructures() ' initialize structures for each input line
                        sTextLine = LineInput(iFile)

                        'If the line starts with ;, check if it contains 'NODBINFO' 
                        If Left(sTextLine, 1) = ";" Then
                            If InStr(sTextLine, "NODBINFO") <> 0 Then
                                bCheckPoint = False
                            End If
                        End If

                        'If the line starts with 'V' or 'v', or with 'DBNAME', process it 
                        If String.Compare(UCase(Left(Trim(sTextLine), 1)), UCase("V")) = 0 Or Left(sTextLine, 6) = "DBNAME" Then
                            If Left(sTextLine, 6) = "DBNAME" Then

                                ' DBNAME=value stores the trimmed value for cDBCommands; a DBNAME
                                ' line without "=" is ignored.
                                iEqualPos = InStr(sTextLine, "=")
                                If iEqualPos > 0 Then
                                    cDBCommands.msDBNameInFile = Trim(Mid((sTextLine), iEqualPos + 1))
                                End If

                            Else

                                ParseLine(Trim(sTextLine), mArrLine)
                                cGlobalGen.ReplaceDecimalSymbol(msLineVersion)


                                ' Checks the version in Dat file with the database version.
                                ' If present database version is lower than that of File version,
                                ' processes the file.

                                If ValidateVersionNumbers(Mid(mArrLine(miConst_LineVersion), 2), msCurrentVersion) Then

                                    ' The DBINFO check runs once per run, before the first newer
                                    ' line is handled.
                                    If Not bChkTable Then
                                        'Checks existence of DBINFO Table
                                        cDBCommands.CheckDBInfoExists()
                                        bChkTable = True
                                    End If

                                    If ReadArray(sTextLine) Then

                                        If Not bChkTable Then
                                            'Checks existence of DBINFO Table
                                            cDBCommands.CheckDBInfoExists()
                                            bChkTable = True
                                        End If

                                        ' Only a successful change records its version for DBINFO
                                        ' and marks the run as having applied something.
                                        If DoModifications() Then
                                            CompareWithPreviousVersion()
                                            bCheckPoint = True
                                            bStatus = True
                                        End If
                                    Else
                                        ' give an opportunity to display the error instead of Open dialog box
                                        If mihFile = 0 Then
                                            ' need an output file
                                            OpenLogFile()
                                        End If

                                        ' output log file  error
                                        If msLogMsg = "" Then
                                            msLogMsg = mGlobal.GetLangString(39) & " " & sTextLine
                                            DBModifyNet.mGlobal.WriteToLog(mihFile, msLogMsg)
                                        End If
                                    End If
                                Else
                                    ' no error to report, just do not process the current line.
                                    If bVersionDateInBrac = False Then
                                        bVersionDateInBrac = False
                                    End If
                                End If
                            End If
                        Else
                            ' no error to report, just do not process the current line.
                            If bVersionDateInBrac = False Then
                                bVersionDateInBrac = False
                            End If
                        End If
                    Loop
                    ' DBINFO is written once, after the whole file, and only when a change was
                    ' applied, DBINFO was checked, and no later NODBINFO comment cleared the
                    ' checkpoint.
                    If bCheckPoint And bChkTable Then
                        UpdateDBInfo()
                    End If
                    ' gbWrittenToLog was cleared after the connection header; if it is still
                    ' False, one fixed message is added before the end time.
                    If Not gbWrittenToLog Then
                        WriteToLog(mihFile, vbTab & vbTab & GetLangString(127))
                    End If
                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & mGlobal.GetLangString(40) & " " & CStr(Now))
                End If
            End If

            ' Clears per-run tracking so that a later run on the same instance starts with fresh
            ' table headings and no stored version.
            msTableName1 = ""
            msTableName2 = ""
            msStore_DBVersionToUpdate = ""
            msStore_DBDateToUpdate = ""
            cInit.Database.ProviderString = ""
        Catch ex As Exception
            bStatus = False
            msErrMsg = mGlobal.GetLangString(41)
            If moException.WriteToLog Then
                msErrMsg = msErrMsg & vbNewLine & mGlobal.GetLangString(42)
            End If
            moException.HandleException(ex)
        Finally
            ' The connection is closed only when ValidateDatabaseInfo was reached and returned.
            ' The log number is then reset to 0 so the next run's OpenLogFile opens the file
            ' again.
            If bDatabaseConnected Then
                cInit.Database.CloseConnection()
            End If
            FileClose(iFile)
            FileClose(DBModifyNet.cModifyDatabase.mihFile)
            mihFile = 0
            iFile = 0
            StartProcessing = bStatus
        End Try
    End Function

    ''' <summary>
    ''' Keeps in msStore_DBVersionToUpdate and msStore_DBDateToUpdate the highest version applied so
    ''' far and its date. Example: stored "V2.3" and applied "V2.5" compare as 2.5 against 2.3, so
    ''' "V2.5" replaces it; a later "V2.4" does not replace it.
    ''' </summary>
    Private Sub CompareWithPreviousVersion()
        Dim sPreviousDBVersion As String = ""
        Dim sFileVersion As String = ""
        Dim oGlobalGen As New cGlobalGen
        Dim bFlag As Boolean = False

        Try
            'Get the Database version in file
            sPreviousDBVersion = msStore_DBVersionToUpdate
            sFileVersion = mStruDbDetails.sVersion

            ' Both strings lose their leading V so ValidateVersionNumbers gets plain numbers; the
            ' stored value keeps its V, and UpdateDBInfo strips it again.
            GetVersionNumberFromString(sPreviousDBVersion)
            GetVersionNumberFromString(sFileVersion)

            If (ValidateVersionNumbers(Convert.ToString(sFileVersion), sPreviousDBVersion & "")) Then
                bFlag = True
            Else
                bFlag = False
            End If


            If bFlag Then
                msStore_DBVersionToUpdate = mStruDbDetails.sVersion
                msStore_DBDateToUpdate = mStruDbDetails.sDate
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oGlobalGen = Nothing
        End Try
    End Sub

    ' Function DoModifications()
    ' Purpose:This Function calls the other functions,depending on actions
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function DoModifications() As Boolean
        Dim bStatus As Boolean = False

        Try

            Select Case mStruDbDetails.uDbAction

                Case EnumDatabaseActions.AddField  'Addnew Field

                    If cDBCommands.AddNewField(mStruDbDetails.sTbName, mStruDbAF.sFldName, mStruDbAF.iFldType, mStruDbAF.iFldWidth, cDBCommands.muPropertyFldArray) Then bStatus = True

                Case EnumDatabaseActions.AddIndex  'Addnew Index

                    If cDBCommands.AddNewIndex(mStruDbDetails.sTbName, mStruDbAI.sIdxName, mStruDbAI.sFldName) Then bStatus = True

                Case EnumDatabaseActions.AddTable  'Addnew Table

                    If cDBCommands.AddNewTable(mStruDbDetails.sTbName) Then bStatus = True

                Case EnumDatabaseActions.AddPrimaryKey  'Add Primary key

                    If cDBCommands.AddPrimaryKey(mStruDbDetails.sTbName, mStruDbAP.sConstraintNm, mStruDbAP.sFldName) Then bStatus = True

                Case EnumDatabaseActions.AddRelation  'Add Relations

                    ' ReadArray sets this flag from whether the foreign-key token contained "|".
                    If Not mStruDbAR.bForMultipleFieldsOfForignKey Then

                        If cDBCommands.AddRelation(mStruDbAR.sConstraintNm, mStruDbAR.sPrimaryTbNm, mStruDbDetails.sTbName, mStruDbAR.sPrimaryFldName, mStruDbAR.sFldName) Then bStatus = True

                    Else

                        ' Examples
                        'Primary Table,Foreign Table,PK1|pk2,Fk1|Fk2
                        'User,UserPhoneNo,FirstName|Last_Name,FNM|LNM					
                        If cDBCommands.AddRelation(mStruDbAR.sConstraintNm, mStruDbAR.sPrimaryTbNm, mStruDbDetails.sTbName, mStruDbAR.sPrimaryKeyFields, mStruDbAR.sForeignKeyFields) Then bStatus = True

                    End If

                Case EnumDatabaseActions.DropField  'Delete Field

                    If cDBCommands.DeleteField(mStruDbDetails.sTbName, mStruDbDF.sFldName) Then bStatus = True

                Case EnumDatabaseActions.DropIndex  'Delete Index

                    If cDBCommands.DeleteIndex(mStruDbDetails.sTbName, mStruDbDI.sIdxName) Then bStatus = True

                ' Dropping a primary key and dropping a relation both go through DeleteRelation
                ' with the constraint name.
                Case EnumDatabaseActions.DropRelation, EnumDatabaseActions.DropPrimaryKey  'Drop Relation or Primary Key

                    If cDBCommands.DeleteRelation(mStruDbDR.sRelName, mStruDbDetails.sTbName) Then bStatus = True

                Case EnumDatabaseActions.DropTable  'Drop Table

                    If cDBCommands.DropTable(mStruDbDetails.sTbName) Then bStatus = True

                Case EnumDatabaseActions.ModifyField

                    If cDBCommands.ModifyField(mStruDbDetails.sTbName, mStruDbAF.sFldName, mStruDbAF.iFldType, mStruDbAF.iFldWidth, cDBCommands.muPropertyFldArray) Then bStatus = True

            End Select

        Catch Ex As Exception
            ' An exception here is logged under the table section and the line counts as not
            ' applied.
            msLogMsg = mGlobal.GetLangString(41)
            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            moException.HandleException(Ex)
        Finally
            DoModifications = bStatus
        End Try
    End Function

    ' Function SelectAction()
    ' Purpose:This Function selects the action to perfom on the file
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sAction     String     In      Action Key 
    '----------------------------------------------------------------
    ' Returns:Integer
    Private Function SelectAction(ByVal sAction As String) As EnumDatabaseActions
        Try
            Select Case sAction

                Case "AF"  'Addnew Field

                    SelectAction = EnumDatabaseActions.AddField

                Case "AT"  'Add ew Table

                    SelectAction = EnumDatabaseActions.AddTable

                Case "AI"  'Addnew Index

                    SelectAction = EnumDatabaseActions.AddIndex

                Case "AR"  'Add Relations

                    SelectAction = EnumDatabaseActions.AddRelation

                Case "AP"   'Add Primary key

                    SelectAction = EnumDatabaseActions.AddPrimaryKey

                Case "DF"   'Delete Field

                    SelectAction = EnumDatabaseActions.DropField

                Case "DT"   'Drop Table

                    SelectAction = EnumDatabaseActions.DropTable

                Case "DI"   'Delete Index

                    SelectAction = EnumDatabaseActions.DropIndex

                Case "DR"    'Drop Relation 

                    SelectAction = EnumDatabaseActions.DropRelation

                Case "DP"    'Drop Primary Key constraint

                    SelectAction = EnumDatabaseActions.DropPrimaryKey

                Case "MF"    'Modify Field

                    SelectAction = EnumDatabaseActions.ModifyField

                Case Else

                    SelectAction = EnumDatabaseActions.None

            End Select

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ' Subroutine GetDBParameters()
    ' Purpose:This Subroutine Gets the all the database paramters
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub GetDBParameters()
        Dim sDbInfo As String
        Dim iCntToken As Integer
        Dim sTempString As String
        Try
            With mStruDbDetails
                sDbInfo = msDBInFo
                If InStr(sDbInfo, ":") = 0 Then
                    .sDbName = sDbInfo
                Else
                    If InStr(sDbInfo, ".mdb") <> 0 Then
                        'For Access Database.
                        sTempString = ""
                        iCntToken = CountToken(Trim(sDbInfo), ":")
                        ' Example: "C:\db.mdb:pw" has two colons, so the name is "C:\db.mdb" and
                        ' "pw", which has no semicolon, becomes the password.
                        If iCntToken = 2 Then
                            sTempString = GetNextToken(sDbInfo, ":") & ":"
                            .sDbName = sTempString & GetNextToken(sDbInfo, ":")

                            iCntToken = CountToken(Trim(sDbInfo), ";")
                            ' Two semicolons give user then password; with fewer, only the text up
                            ' to the first semicolon, or all of it, is taken as the password.
                            If iCntToken = 2 Then
                                .sUserName = GetNextToken(sDbInfo, ";")
                                .sUserPwd = GetNextToken(sDbInfo, ";")
                            Else
                                .sUserPwd = GetNextToken(sDbInfo, ";")
                            End If
                        ElseIf iCntToken = 1 Then
                            .sDbName = msDBInFo
                        End If
                    ElseIf InStr(sDbInfo, ":") <> 0 And InStr(sDbInfo, ".mdb") = 0 Then
                        '// For SQLServer Database.
                        .sDbName = GetNextToken(sDbInfo, ":")
                        .sServerName = GetNextToken(sDbInfo, ";")
                        .sUserName = GetNextToken(sDbInfo, ";")
                        .sUserPwd = GetNextToken(sDbInfo, ";")
                    End If
                End If
            End With
        Catch ex As Exception
            msLogMsg = mGlobal.GetLangString(43)
            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            moException.HandleException(ex)
        End Try
    End Sub

    ' Function ReadArray()
    ' Purpose:This Function reads the Array and fills the structure accordingly
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sTextLine   String     In      Text Line
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function ReadArray(ByVal sTextLine As String) As Boolean
        Dim bStatus As Boolean
        Dim iLen As Integer
        Dim i As Integer
        Dim iLoopInd As Integer
        Dim sTempString As String = ""
        msLogMsg = ""
        Dim bPrintLog As Boolean = False
        Dim sPrevTableName As String = ""

        Try
            bStatus = False

            With mStruDbDetails
                .sVersion = mArrLine(miConst_LineVersion)
                .sDate = mArrLine(1).ToString()
                .sTbName = mArrLine(3)
                .uDbAction = SelectAction(mArrLine(2))

                ' Relation lines write their own heading later, naming both tables.
                If .uDbAction = EnumDatabaseActions.AddRelation Then
                    ' does not appear to be working (no display in log file)
                Else
                    If Trim(msTableName1) <> Trim(.sTbName) Then
                        msLogMsg = mGlobal.GetLangString(44) & " " & .sTbName
                        DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg & vbNewLine)
                    End If
                End If
                ' The previous table is kept so the relation branch can tell whether the foreign
                ' table changed.
                sPrevTableName = msTableName1
                msTableName1 = .sTbName
                ' A line with a bad version prefix or an unreadable date is logged as skipped and
                ' nothing below runs.
                If CheckVersionDate() Then
                    bStatus = True

                Else
                    ' record was not written to log because of errors in format, missing information
                    ' or lower version date
                    msLogMsg = mGlobal.GetLangString(45) & " " & sTextLine
                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & vbTab & msLogMsg)

                End If
            End With

            If bStatus Then

                i = 4 'Next element after ActionKey

                If (i) > mArrLine.Length Then


                    ' error because not enough information
                    msLogMsg = mGlobal.GetLangString(46) & " " & sTextLine
                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                    bStatus = False
                End If


                Select Case mStruDbDetails.uDbAction

                    'Addnew Field

                    Case EnumDatabaseActions.AddField, EnumDatabaseActions.ModifyField

                        mStruDbAF.sFldName = mArrLine(i)
                        i = i + 1
                        ' A line that ends after the field name leaves the type at 0, which
                        ' CheckActionInputs rejects unless the BigInt exception applies.
                        If i < mArrLine.Length Then
                            mStruDbAF.iFldType = GetDataType(mArrLine(i))
                        End If

                        If i < mArrLine.Length Then

                            i = i + 1
                            If i < mArrLine.Length Then

                                iLen = CInt(Val(mArrLine(i)))

                            End If

                            ' A literal width of "0" is not consumed, so it is then read as a
                            ' property name, which fails the line.
                            If iLen <> 0 Then
                                mStruDbAF.iFldWidth = iLen
                                i = i + 1
                            End If

                            FillProperties(i, bStatus)
                            If Not bStatus Then

                                msLogMsg = mGlobal.GetLangString(46) & " " & sTextLine
                                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                                ' Remembered so the final validation does not log the same format
                                ' error twice.
                                bPrintLog = True

                                'A format error!
                                bStatus = False

                            End If
                        Else
                            mStruDbAF.iFldWidth = 0
                        End If


                    Case EnumDatabaseActions.AddIndex  'Addnew Index

                        'Check if this is syntax error i.e. Text Line is in quoted strings.
                        If InStr(mArrLine(i), Chr(34)) = 0 Then
                            mStruDbAI.sIdxName = mArrLine(i)

                            i = i + 1

                            If i = UBound(mArrLine) Then
                                mStruDbAI.sFldName = mArrLine(i)
                            ElseIf i > UBound(mArrLine) Then
                                mStruDbAI.sFldName = ""

                            Else

                                sTempString = ""
                                For iLoopInd = i To UBound(mArrLine)
                                    sTempString = sTempString + Trim(mArrLine(iLoopInd)) + ","
                                Next

                                ' Drops the trailing comma the loop added.
                                sTempString = Mid(sTempString, 1, Len(sTempString) - 1)
                                mStruDbAI.sFldName = sTempString
                            End If


                        End If

                    Case EnumDatabaseActions.AddPrimaryKey  'Add Primary key

                        'Check if this is syntax error i.e. Text Line is in quoted strings.
                        If InStr(mArrLine(i), Chr(34)) = 0 Then
                            mStruDbAP.sConstraintNm = mArrLine(i)

                            i = i + 1

                            If i = UBound(mArrLine) Then
                                mStruDbAP.sFldName = mArrLine(i)
                            ElseIf i > UBound(mArrLine) Then
                                mStruDbAP.sFldName = ""

                            Else

                                sTempString = ""
                                For iLoopInd = i To UBound(mArrLine)

                                    sTempString = sTempString + Trim(mArrLine(iLoopInd)) + ","

                                Next

                                sTempString = Mid(sTempString, 1, Len(sTempString) - 1)
                                mStruDbAP.sFldName = sTempString
                            End If
                        End If

                    ' Layout from index 4: constraint, foreign field or fields, primary table,
                    ' primary field or fields. Whether the foreign token contains "|" decides the
                    ' mode for both field tokens. Example: "A|B" and "X|Y" give {A,B} and {X,Y}. A
                    ' missing token raises here and the Catch block rejects the line.
                    Case EnumDatabaseActions.AddRelation  'Add Relations
                        mStruDbAR.sConstraintNm = mArrLine(i)
                        i = i + 1

                        ' see if relation is defined for only one set of keys

                        If mArrLine(i).Contains("|") Then

                            ' more than 1 set of keys
                            mStruDbAR.bForMultipleFieldsOfForignKey = True
                        Else
                            'only 1 foreign key
                            mStruDbAR.bForMultipleFieldsOfForignKey = False

                        End If

                        If Not mStruDbAR.bForMultipleFieldsOfForignKey Then

                            mStruDbAR.sFldName = mArrLine(i)

                        Else
                            mStruDbAR.sForeignKeyFields = mArrLine(i).Split("|"c)

                        End If

                        i = i + 1

                        mStruDbAR.sPrimaryTbNm = mArrLine(i)
                        i = i + 1

                        If Not mStruDbAR.bForMultipleFieldsOfForignKey Then
                            mStruDbAR.sPrimaryFldName = mArrLine(i)

                        Else
                            mStruDbAR.sPrimaryKeyFields = mArrLine(i).Split("|"c)

                        End If

                        ' A heading is logged when either the foreign or the primary table differs
                        ' from the previous relation line.
                        If Trim(sPrevTableName) <> Trim(mStruDbDetails.sTbName) Or Trim(msTableName2) <> Trim(mStruDbAR.sPrimaryTbNm) Then

                            msLogMsg = mGlobal.GetLangString(47) & " " & mStruDbDetails.sTbName & mGlobal.GetLangString(48) & " " & mStruDbAR.sPrimaryTbNm
                            DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg & vbNewLine)

                        End If

                        msTableName2 = mStruDbAR.sPrimaryTbNm


                    ' Drop actions read only token 4; a line that ends at the table name raises
                    ' and is rejected by the Catch block.
                    Case EnumDatabaseActions.DropField  'Delete Field

                        mStruDbDF.sFldName = mArrLine(i)

                    Case EnumDatabaseActions.DropIndex  'Delete Index

                        mStruDbDI.sIdxName = mArrLine(i)

                    Case EnumDatabaseActions.DropRelation, EnumDatabaseActions.DropPrimaryKey  'Drop Relation or Primary Key

                        mStruDbDR.sRelName = mArrLine(i)

                End Select


                ' Runs only when the earlier steps succeeded; a failing required-input check logs
                ' a format error unless one was already logged.
                If bStatus Then
                    If Not CheckActionInputs(mStruDbDetails.uDbAction) Then

                        If Not bPrintLog Then

                            msLogMsg = mGlobal.GetLangString(46) & " " & sTextLine
                            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
                        End If

                        bStatus = False
                    Else
                        bStatus = True
                    End If
                Else
                    ' Record not written to log file
                End If
            End If
        Catch ex As Exception

            msLogMsg = mGlobal.GetLangString(49) & " " & sTextLine
            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            moException.HandleException(ex)

        Finally
            ReadArray = bStatus
        End Try
    End Function

    ' Subroutine FillProperties()
    ' Purpose:This Subroutine fills the properties from File structure
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iNo         Integer    In      Index No
    ' 2   bStatus     Boolean    Out     Boolean Status
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub FillProperties(ByVal iNo As Integer, ByRef bStatus As Boolean)
        Try
            bStatus = True

            bStatus = FillPropertiesInStruc(iNo)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Function FillPropertiesInStruc()
    ' Purpose:This Function fills up the properties of the fields in the Property Structure for  for 
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iArrIdx     Integer    In      Index from which loop will run
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function FillPropertiesInStruc(ByVal iArrIdx As Integer) As Boolean
        Dim bStatus As Boolean
        Dim iCntArr As Integer
        Dim sChkProp As String
        Dim sNextTok As String = ""
        Dim iCntProp As Integer
        Dim bChkPropName As Boolean
        Dim bChkVal As Boolean

        Try

            bStatus = True

            iCntProp = 0


            If Not iArrIdx > UBound(mArrLine) Then

                For iCntArr = iArrIdx To UBound(mArrLine)
                    sChkProp = UCase(mArrLine(iCntArr))

                    ' Expecting a keyword: neither a name is pending nor a value awaited.
                    If Not bChkPropName And Not bChkVal Then

                        bChkPropName = CheckingPropNameVal(sChkProp, sNextTok)
                        If Not bChkPropName Then
                            bStatus = False
                            Exit For
                        End If

                    ElseIf sNextTok = msPropertyKind_WithValue And bChkVal Then

                        FillPropertyVal(iCntProp, iCntArr, sNextTok, bChkVal)

                    End If

                    ' A keyword found in this pass is written at once, in the same iteration.
                    If bChkPropName And Not bChkVal Then

                        FillPropertyStucture(iCntProp, sChkProp, sNextTok, bChkVal, bChkPropName)

                    End If

                Next

            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            FillPropertiesInStruc = bStatus
        End Try
    End Function

    ' Subroutine FillPropertyVal()
    ' Purpose:This Subroutine Fills the values of the property in Property Structure for addnewfield
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iCntProp    Integer    Out     Property Count
    ' 2   iCntArr     Integer    In      Array Count
    ' 3   sNextTok    String     In      Next Token
    ' 4   bChkVal     Boolean    Out     Boolean Value 
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub FillPropertyVal(ByRef iCntProp As Integer, ByVal iCntArr As Integer, ByVal sNextTok As String, ByRef bChkVal As Boolean)
        Try
            cDBCommands.muPropertyFldArray(iCntProp).sPropertyValue = mArrLine(iCntArr)
            iCntProp = iCntProp + 1
            sNextTok = ""
            bChkVal = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Subroutine FillPropertyStucture()
    ' Purpose:This Subroutine check for the existence of properties in file structure,fills it up
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iCntProp    Integer    Out     Property Count
    ' 2   sChkProp    String     In      String to Check
    ' 3   sNextTok    String     In      Next Token
    ' 4   bChkVal     Boolean    Out     Boolean Value  
    ' 5   bChkFlag    Boolean    Out     Boolean Value  
    '----------------------------------------------------------------
    ' Returns:Void
    Private Sub FillPropertyStucture(ByRef iCntProp As Integer, ByVal sChkProp As String, ByVal sNextTok As String, ByRef bChkVal As Boolean, ByRef bChkFlag As Boolean)
        Try


            'Check properties like 'IDENTITY'

            cDBCommands.muPropertyFldArray(iCntProp).sPropertyName = sChkProp

            Select Case sNextTok
                Case msPropertyKind_StandAlone
                    iCntProp = iCntProp + 1
                    sNextTok = ""
                    bChkVal = False
                    bChkFlag = False
                Case msPropertyKind_WithValue
                    bChkVal = True
                    bChkFlag = False
            End Select
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Function CheckingPropNameVal()
    ' Purpose:This Function checks for Property Name and Value
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sChkPropNm  String     In      Check Prop Value
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function CheckingPropNameVal(ByVal sChkPropNm As String, ByRef sNextToken As String) As Boolean
        Dim iCnt As Integer
        Try

            CheckingPropNameVal = False

            sNextToken = ""
            iCnt = 0

            Do While (iCnt <= (miCnt_Property - 1))

                If UCase(mArrProperties(iCnt, 0)) = Trim(UCase(sChkPropNm)) Then
                    CheckingPropNameVal = True
                    sNextToken = mArrProperties(iCnt, 1)
                    Exit Do
                End If

                iCnt = iCnt + 1
            Loop
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ' Function CheckActionInputs()
    ' Purpose:This Function check the relevant action inputs and returns the boolean value
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iAction     Integer    In      Action Key
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function CheckActionInputs(ByVal uDbAction As EnumDatabaseActions) As Boolean
        Dim bFlag As Boolean
        Dim bChkFldLen As Boolean
        Try
            bFlag = True

            Select Case uDbAction

                Case EnumDatabaseActions.AddField, EnumDatabaseActions.ModifyField 'AF=Addnew Field and MF=Modify Field

                    ' iFldType is 0 when the type name was missing or unknown, and also for
                    ' BigInt on SQL Server, which is accepted.
                    If mStruDbAF.sFldName = "" Or (mStruDbAF.iFldType = 0 And Not (muDatabaseType = EnumDatabaseType.SqlServer AndAlso UBound(mArrLine) >= 5 AndAlso UCase(mArrLine(5)) = UCase("BigInt"))) Then
                        bFlag = False
                    Else

                        ' Only checked once name and type pass: the width must suit the type.
                        bChkFldLen = CheckFldWidth(mStruDbAF.iFldWidth, mStruDbAF.iFldType)
                        If Not bChkFldLen Then
                            bFlag = False
                        End If

                    End If


                Case EnumDatabaseActions.AddIndex  'Addnew Index

                    If (mStruDbAI.sFldName = "" Or mStruDbAI.sIdxName = "") Then
                        bFlag = False
                    End If

                ' Table-level actions need nothing but the table name.
                Case EnumDatabaseActions.AddTable, EnumDatabaseActions.DropTable

                    If mStruDbDetails.sTbName = "" Then
                        bFlag = False
                    End If

                Case EnumDatabaseActions.AddPrimaryKey  'Add Primary key

                    If (mStruDbAP.sConstraintNm = "" Or mStruDbAP.sFldName = "") Then
                        bFlag = False
                    End If

                Case EnumDatabaseActions.AddRelation  'Add Relations
                    If Not mStruDbAR.bForMultipleFieldsOfForignKey Then

                        If (mStruDbAR.sConstraintNm = "" Or mStruDbAR.sFldName = "" Or mStruDbAR.sPrimaryFldName = "" Or mStruDbAR.sPrimaryTbNm = "") Then
                            bFlag = False
                        End If
                    Else
                        ' In multi-key mode only the presence of the arrays is tested; their
                        ' element counts are not compared.
                        If (mStruDbAR.sConstraintNm = "" Or mStruDbAR.sPrimaryKeyFields Is Nothing Or mStruDbAR.sForeignKeyFields Is Nothing Or mStruDbAR.sPrimaryTbNm = "") Then
                            bFlag = False
                        End If
                    End If


                Case EnumDatabaseActions.DropField  'Delete Field

                    If mStruDbDF.sFldName = "" Then
                        bFlag = False
                    End If

                Case EnumDatabaseActions.DropIndex  'Delete Index

                    If mStruDbDI.sIdxName = "" Then
                        bFlag = False
                    End If

                Case EnumDatabaseActions.DropRelation, EnumDatabaseActions.DropPrimaryKey  'DR=Drop Relation, DP=Drop PK
                    If mStruDbDR.sRelName = "" Then
                        bFlag = False
                    End If
                Case Else
                    bFlag = False
            End Select
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckActionInputs = bFlag
        End Try
    End Function

    ' Function ValidateDatabaseInfo()
    ' Purpose:This Function Reads System.ini file,Validatesthe Database Info and returns the boolean value
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function ValidateDatabaseInfo() As Boolean
        Dim bStatus As Boolean
        Dim sDBVersion As String = ""
        Dim sDBType As String = ""
        Dim bDBConn As Boolean = False

        Try

            If muDatabaseType = EnumDatabaseType.Access Then
                ' A missing Access file also clears msDatabaseFilePath through the ByRef parameter
                ' before the message below is built.
                If CheckFileExist(msDatabaseFilePath) Then
                    bDBConn = True
                Else

                    If msErrMsg <> "" Then
                        msLogMsg = msErrMsg
                    Else
                        msLogMsg = mGlobal.GetLangString(50) & " " & msDatabaseFilePath & " " & mGlobal.GetLangString(51)
                    End If
                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg)

                End If

                If bDBConn Then

                    ' DatabaseFile is replaced by the file-name part of the path, so the caller's
                    ' earlier value is lost.
                    msDatabaseFile = System.IO.Path.GetFileName(msDatabaseFilePath)

                    With cInit.Database

                        .DatabaseType = DataSourceType.Access
                        .DatabaseName = msDatabaseFile
                        .MDBPath = msDatabaseFilePath
                        .DatabasePassword = msPassword

                        If .OpenConnection Then
                            bStatus = True

                            sDBType = GetLangString(3)
                            ' The boolean result is ignored, so a failed version read does not
                            ' fail the connection; it only changes which lines count as newer.
                            GetDBVersion(sDBVersion)

                        Else


                            bStatus = False
                            If Trim(.ErrorMsg) <> "" Then
                                msErrMsg = mGlobal.GetLangString(134)
                            Else
                                msErrMsg = mGlobal.GetLangString(52)
                            End If
                            DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msErrMsg)
                        End If

                    End With

                End If

            ElseIf muDatabaseType = EnumDatabaseType.SqlServer Then

                With cInit.Database

                    .DatabaseType = DataSourceType.SQLServer
                    .DatabaseServer = msServerName
                    .SQLLoginId = msLoginId
                    .SQLPassword = msPassword
                    .DatabaseName = msDatabaseFilePath
                    ' SQLExpress is always set for SQL Server connections, whatever server is
                    ' named.
                    .SQLExpress = True
                    .TrustedConnection = mbIsTrustedConnection

                    If .OpenConnection Then
                        bStatus = True

                        sDBType = GetLangString(4)
                        GetDBVersion(sDBVersion)

                    Else

                        bStatus = False

                        If Trim(.ErrorMsg) <> "" Then
                            msErrMsg = mGlobal.GetLangString(135)
                        Else
                            msErrMsg = mGlobal.GetLangString(52)
                        End If

                        DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msErrMsg)
                    End If

                End With

            End If

            If bStatus Then
                ' Keeps cDBCommands on the same database type before any command is issued.
                cDBCommands.DatabaseType = muDatabaseType
                msLogMsg = mGlobal.GetLangString(53) & _
              " """ & msDatFilePath & """"

                DBModifyNet.mGlobal.WriteToLog(mihFile, msLogMsg)

                msLogMsg = mGlobal.GetLangString(54) & " " & sDBType
                msLogMsg = msLogMsg & " " & mGlobal.GetLangString(55) & " " & msDatabaseFilePath
                If (cInit.Database.DatabaseType = DataSourceType.SQLServer) Then
                    msLogMsg = msLogMsg & " " & mGlobal.GetLangString(56) & " " & msServerName
                End If
                DBModifyNet.mGlobal.WriteToLog(mihFile, msLogMsg)
            Else
                bStatus = False
                msLogMsg = mGlobal.GetLangString(57)
                DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            End If

            msLogMsg = "----------------------------------------------------------------------------------------------------"
            DBModifyNet.mGlobal.WriteToLog(mihFile, msLogMsg)
            ' Cleared so StartProcessing can tell whether anything was logged after this header.
            DBModifyNet.mGlobal.gbWrittenToLog = False

        Catch ex As Exception
            msLogMsg = mGlobal.GetLangString(58)
            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            moException.HandleException(ex)
        Finally
            ValidateDatabaseInfo = bStatus
        End Try

    End Function

    ''' <summary>
    ''' Reads DBVersion from DBINFO with one scalar query. msCurrentVersion keeps the text for
    ''' ValidateVersionNumbers, and mnCurrentVersion holds a Single made after the decimal symbol is
    ''' replaced. Returns True when the database object reports no error message.
    ''' </summary>
    Private Function GetDBVersion(ByRef sVersion As String) As Boolean
        Dim sSql As String = ""
        Dim bOk As Boolean = False
        Dim sTempVersion As String = ""

        Try


            sSql = "SELECT DBValue FROM DBINFO WHERE DBKey=" & moGlobalGen.QuotedString(msConst_DBVersion, False)

            With cInit.Database

                sVersion = .ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSql)
                ' remember the version to continue modification with the same version
                sTempVersion = sVersion
                msCurrentVersion = sVersion & ""
                cGlobalGen.ReplaceDecimalSymbol(sTempVersion)
                mnCurrentVersion = moGlobalGen.CSng1(sTempVersion & "")

                If .ErrorMsg = "" Then bOk = True


            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetDBVersion = bOk
        End Try

    End Function

    ''' <summary>
    ''' Removes one leading V or v in place: "V2.3" becomes "2.3", while "2.3" is unchanged.
    ''' </summary>
    Private Sub GetVersionNumberFromString(ByRef sVersionValue As String)
        If UCase(Left(sVersionValue, 1)) = "V" Then
            sVersionValue = Mid(sVersionValue, 2)
        End If
    End Sub

    ''' <summary>
    ''' Writes the stored date and then the version without its V into DBINFO, and does nothing if
    ''' either is blank. The version is written only when the date write succeeded. For each key, a
    ''' missing row is added through Save_To_Database; an existing row is changed by a direct UPDATE
    ''' on SQL Server or edited in the DataSet on Access; and a missing table result falls back to
    ''' INSERT.
    ''' </summary>
    Private Sub UpdateDBInfo()
        Dim sSql As String
        Dim sDBVersion As String
        Dim sDBDate As String
        Dim oDs As DataSet
        Dim oDr As DataRow = Nothing
        Dim bTempStatus As Boolean = False

        Try

            sDBVersion = msStore_DBVersionToUpdate
            sDBDate = msStore_DBDateToUpdate
            GetVersionNumberFromString(sDBVersion)

            With cInit.Database

                ' Opening again before the writes; StartProcessing closes the connection in its
                ' Finally block.
                If .OpenConnection Then
                    If Trim(sDBDate) <> "" And Trim(sDBVersion) <> "" Then
                        sSql = "SELECT * FROM " & msTable_DbInfo & _
                               " WHERE " & msField_DbKey & " = 'DBDate'"

                        oDs = New DataSet
                        oDs = .GetDataSet(sSql, msTable_DbInfo)
                        If Not oDs Is Nothing Then
                            ' Table exists
                            ' Add row if not there
                            If oDs.Tables(0).Rows.Count = 0 Then
                                oDr = oDs.Tables(0).NewRow
                                ' New rows are filled by column position, which assumes DBKey is
                                ' column 0 and DBValue column 1.
                                oDr(0) = msConst_DBDate
                                oDr(1) = sDBDate
                                oDs.Tables(0).Rows.Add(oDr)
                            Else

                                If muDatabaseType = EnumDatabaseType.SqlServer Then
                                    sSql = "UPDATE " & msTable_DbInfo & _
                                           " SET " & msField_DbValue & _
                                            " = '" & Replace(sDBDate, "'", "''") & _
                                            "' WHERE " & msField_DbKey & " = 'DBDate'"
                                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

                                    If .ErrorMsg = "" Then bTempStatus = True
                                Else
                                    oDs.Tables(0).Rows(0).Item(msField_DbValue) = Trim(sDBDate)
                                End If
                            End If
                            ' Access always saves through the DataSet. SQL Server saves this way
                            ' only when a new row was added, because an existing row was already
                            ' updated by the statement above.
                            If Not muDatabaseType = EnumDatabaseType.SqlServer Or oDs.Tables(0).Rows(0).RowState = DataRowState.Added Then
                                If .Save_To_Database(oDs.Tables(0), sSql) Then bTempStatus = True
                            End If

                        Else
                            'Insert into DBINFO 
                            sSql = "INSERT INTO DBINFO(DBKey, DBValue) VALUES('DBDate','" & Replace(Trim(sDBDate), "'", "''") & "')"
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

                            If .ErrorMsg = "" Then bTempStatus = True

                        End If

                        ' The version step runs only when the date step succeeded, so a failed
                        ' date write leaves both rows unchanged.
                        If bTempStatus Then
                            sSql = "SELECT * FROM " & msTable_DbInfo & _
                                   " WHERE " & msField_DbKey & " = 'DBVersion'"

                            oDs = New DataSet
                            oDs = .GetDataSet(sSql, msTable_DbInfo)

                            If Not oDs Is Nothing Then
                                ' Table exists
                                ' Add row if not there
                                If oDs.Tables(0).Rows.Count = 0 Then
                                    oDr = oDs.Tables(0).NewRow
                                    oDr(0) = msConst_DBVersion
                                    oDr(1) = Trim(sDBVersion)
                                    oDs.Tables(0).Rows.Add(oDr)
                                Else
                                    If muDatabaseType = EnumDatabaseType.SqlServer Then
                                        sSql = "UPDATE " & msTable_DbInfo & _
                                               " SET " & msField_DbValue & _
                                                " = '" & Replace(Trim(sDBVersion), "'", "''") & _
                                                "' WHERE " & msField_DbKey & " = 'DBVersion'"
                                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

                                        If .ErrorMsg = "" Then
                                            msLogMsg = mGlobal.GetLangString(59) & " """ & sDBVersion & """"
                                            DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg)
                                        End If
                                    Else
                                        oDs.Tables(0).Rows(0).Item(msField_DbValue) = Trim(sDBVersion)
                                    End If
                                End If
                                If Not muDatabaseType = EnumDatabaseType.SqlServer Or oDs.Tables(0).Rows(0).RowState = DataRowState.Added Then
                                    If .Save_To_Database(oDs.Tables(0), sSql) Then
                                        msLogMsg = mGlobal.GetLangString(59) & " """ & sDBVersion & """"
                                        DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg)

                                    End If
                                End If

                            Else
                                'Insert into DBINFO 
                                sSql = "INSERT INTO DBINFO(DBKey, DBValue) VALUES('DBVersion','" & Replace(Trim(sDBVersion), "'", "''") & "')"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

                                If .ErrorMsg = "" Then
                                    msLogMsg = mGlobal.GetLangString(59) & " """ & sDBVersion & """"
                                    DBModifyNet.mGlobal.WriteToLog(mihFile, vbNewLine & vbTab & msLogMsg)

                                End If
                            End If
                        End If
                    End If
                End If

            End With
        Catch ex As Exception
            msLogMsg = mGlobal.GetLangString(60)
            DBModifyNet.mGlobal.WriteToLog(mihFile, vbTab & msLogMsg)
            moException.HandleException(ex)
        End Try

    End Sub

    ' Function GetDataType()
    ' Purpose:This Function returns the Data type integer
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   sDataType   String     In      DataType
    '----------------------------------------------------------------
    ' Returns:Integer
    Friend Shared Function GetDataType(ByVal sDataType As String) As Integer
        Dim iRetVal As Integer
        Try
            iRetVal = 0
            If muDatabaseType = EnumDatabaseType.Access Then
                ' for Access, return the dao data type
                Select Case UCase(sDataType)
                    Case UCase("AutoIncrement")
                        iRetVal = 50 ' auto incrementing long integer
                    Case UCase("Text")
                        iRetVal = 202 'text string
                    Case UCase("Memo")
                        iRetVal = 203 'multi-lines text
                    Case UCase("Byte"), UCase("TinyInt")
                        iRetVal = 17 ' 17 look 18 = small integer
                    Case UCase("Integer"), UCase("Int")
                        iRetVal = 2
                    Case UCase("Long Integer") 'Long in French (long in english?)
                        iRetVal = 3
                    Case UCase("Single"), UCase("Real")
                        iRetVal = 4
                    Case UCase("Double"), UCase("Float")
                        iRetVal = 5
                    Case UCase("ReplicationId"), UCase("UniqueIdentifier")
                        iRetVal = 72
                    Case UCase("Decimal")
                        iRetVal = 14
                    Case UCase("Date"), UCase("DateTime")
                        iRetVal = 7
                    Case UCase("Currency"), UCase("Money")
                        iRetVal = 6
                    Case UCase("OleObject"), UCase("Image")
                        iRetVal = 205
                    Case UCase("Bit")
                        iRetVal = 11
                    Case Else
                        iRetVal = 0
                End Select
            ElseIf muDatabaseType = EnumDatabaseType.SqlServer Then
                ' for SQLServer, return ADO data type
                Select Case UCase(sDataType)
                    Case UCase("Text")
                        iRetVal = 18
                    Case UCase("NText")
                        iRetVal = 11
                    Case UCase("TinyInt"), UCase("Byte")
                        iRetVal = 20
                    Case UCase("SmallInt")
                        iRetVal = 16
                    Case UCase("Int"), UCase("Integer")
                        iRetVal = 8
                    Case UCase("Real"), UCase("Single")
                        iRetVal = 13
                    Case UCase("Float"), UCase("Double")
                        iRetVal = 6
                    Case UCase("UniqueIdentifier"), UCase("ReplicationId")
                        iRetVal = 14
                    Case UCase("Decimal")
                        iRetVal = 5
                    Case UCase("DateTime"), UCase("Date")
                        iRetVal = 19
                    Case UCase("Money"), UCase("Currency")
                        iRetVal = 9
                    Case UCase("Bit")
                        iRetVal = 2
                    Case UCase("Image"), UCase("OleObject")
                        iRetVal = 7 'Image in llbllookup
                    Case UCase("BigInt")
                        iRetVal = 0
                    Case UCase("Binary")
                        iRetVal = 1
                    Case UCase("Char")
                        iRetVal = 3
                    Case UCase("NChar")
                        iRetVal = 10
                    Case UCase("NVarChar"), UCase("String")
                        iRetVal = 12
                    Case UCase("VarBinary")
                        iRetVal = 21
                    Case UCase("VarChar")
                        iRetVal = 22
                    Case UCase("Sql_Variant")
                        iRetVal = 23
                    Case Else 'default
                        iRetVal = 0
                End Select
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetDataType = iRetVal
        End Try
    End Function

    ' Function CheckFldWidth()
    ' Purpose:This Function checks the Field Width value according to the datatype provided
    ' Parameters:
    ' No:Name     Type          In/Out  Description
    ' 1   iFldWidth   Integer    In      Field Width
    ' 2   iFType      Integer    In      Type of Field
    '----------------------------------------------------------------
    ' Returns:Boolean
    Private Function CheckFldWidth(ByVal iFldWidth As Integer, ByVal iFType As Integer) As Boolean
        Try
            CheckFldWidth = True
            If muDatabaseType = EnumDatabaseType.Access Then
                Select Case iFType
                    ' Only the code held in cDBCommands.FldOleDb_VarWChar needs a width on Access.
                    Case cDBCommands.FldOleDb_VarWChar        'Text
                        If iFldWidth = 0 Then CheckFldWidth = False
                    Case 2, 3, 4, 5, 6, 7, 11, 14, 17, 50, 203, 205
                        If Not iFldWidth = 0 Then CheckFldWidth = False
                        'Note: don't check for large text field length. Max length in Access = 65536
                    Case 8, 9, 10, 12, 13, 15, 16, 204
                End Select
            ElseIf muDatabaseType = EnumDatabaseType.SqlServer Then
                Select Case iFType
                    ' Code 0 is here, so a BigInt field on SQL Server must be given without a
                    ' width.
                    Case 0, 2, 3, 5, 6, 7, 8, 9, 11, 13, 14, 16, 18, 19, 20, 23
                        If Not iFldWidth = 0 Then CheckFldWidth = False
                    Case 1, 10, 12, 21, 22
                        If iFldWidth = 0 Then CheckFldWidth = False
                End Select
            Else
                Exit Function
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    'Purpose: To validate whether the file Version is greater than the Database Version.
    'Args   : The database versions
    'Returns: True or False

    Public Function ValidateVersionNumbers(ByVal sNewVersion As String, ByVal sDBVersion As String) As Boolean

        Dim bFlag As Boolean = False
        Dim iDotIndex As Integer
        Dim iNewMajorVersion As Integer
        Dim iNewMinorVersion As Integer
        Dim iDBMajorVersion As Integer
        Dim iDBMinorVersion As Integer
        Dim oGlobalGen As New cGlobalGen

        Try
            'Get the major and minor version of File and Database
            iDotIndex = 0
            iDotIndex = InStr(sNewVersion, ".")
            If iDotIndex > 0 Then
                ' A plain string is assigned to an Integer here, so the implicit conversion raises
                ' on non-numeric text.
                iNewMajorVersion = Mid(sNewVersion, 1, iDotIndex - 1)
                iNewMinorVersion = Mid(sNewVersion, iDotIndex + 1)
            Else
                iNewMajorVersion = oGlobalGen.CLng1((sNewVersion & ""))
                iNewMinorVersion = 0
            End If

            iDotIndex = 0
            iDotIndex = InStr(sDBVersion, ".")
            If iDotIndex > 0 Then
                iDBMajorVersion = Mid(sDBVersion, 1, iDotIndex - 1)
                iDBMinorVersion = Mid(sDBVersion, iDotIndex + 1)
            Else
                iDBMajorVersion = oGlobalGen.CLng1((sDBVersion & ""))
                iDBMinorVersion = 0
            End If


            If iNewMajorVersion = iDBMajorVersion Then
                If iNewMinorVersion <= iDBMinorVersion Then
                    bFlag = False
                Else
                    bFlag = True
                End If
            Else
                If iNewMajorVersion < iDBMajorVersion Then
                    bFlag = False
                Else
                    bFlag = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ValidateVersionNumbers = bFlag
        End Try

    End Function

    ''' <summary>
    ''' Shares exception settings and the message-box title through Shared and global fields, so
    ''' creating any instance changes them for all of them.
    ''' </summary>
    Public Sub New()
        mbLogFileAppendAsk = False
        moException.WriteToLog = True
        gbShowExceptionMessage = True
        moException.ShowMessage = gbShowExceptionMessage
        gsTitle = GetLangString(1)
    End Sub

End Class
