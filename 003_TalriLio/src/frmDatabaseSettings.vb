' Lets the user pick either an Access-type database file (DataSourceType.ACCESS) or a SQL Server
' database, tests the choice by opening a connection, and writes the settings to configuration. On
' load the form reads the saved settings into its controls, and the radio-button handlers switch
' muSelectedDatabase, show the matching group and resize the form. Key presses in the SQL Server
' group, the file and folder pickers and option changes mark the form as changed through
' ChangesMade, which enables Accept. Accept, or Yes at the closing prompt, runs SaveDataToConfig,
' which calls ValidateConnection (and InitilizeDatabase for a new file) before writing any key;
' CloseCommonObjects then updates the startup flag or the database properties.
Option Explicit On
Imports PriroZo
Imports LanriVex

Public Class frmDatabaseSettings

#Region " INITIALISE OBJECTS AND DECLARE VARS"
    ''' <summary>
    ''' Created in InitCommonObjects and used by most Catch blocks, so any handler that reaches
    ''' HandleException must run after Load has called InitCommonObjects.
    ''' </summary>
    Private moException As cException
    Private moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Changed only through ChangesMade, so it stays in step with btnAccept.Enabled; when False,
    ''' SaveDataToConfig returns True without validating or writing, and FormClosing closes without
    ''' asking.
    ''' </summary>
    Private mbChangesMade As Boolean
    Private mbNewBtnClicked As Boolean
    ''' <summary>
    ''' True for the whole of Load, so the option handlers do not mark changes while
    ''' ControlStatus_OnLoad and AssignDataToScreen set the radio buttons; the text-box and
    ''' txtDbName handlers do not check it.
    ''' </summary>
    Private mbDataLoading As Boolean
    ''' <summary>
    ''' Set only by the two database radio handlers; it chooses the branch in both
    ''' ValidateConnection and SaveDataToConfig.
    ''' </summary>
    Private muSelectedDatabase As mCommonGlobals.DataSourceType
    ''' <summary>
    ''' Becomes True only when Accept leads to a successful save; CloseCommonObjects uses it to
    ''' decide whether to clear gbDatabaseStartUp.
    ''' </summary>
    Private mbAccept As Boolean = False
    ''' <summary>
    ''' Filled by ValidateConnection in the Access branch (the picked file or the newly copied one)
    ''' and read straight afterwards by SaveDataToConfig, so the path saved is always the one that
    ''' passed the connection test.
    ''' </summary>
    Private msAccessDatabasePath As String = ""


    ''' <summary>
    ''' Lets the caller read, after the dialog closes, whether the settings were accepted and saved.
    ''' </summary>
    Friend ReadOnly Property CloseMainScreen() As Boolean
        Get
            Return mbAccept
        End Get
    End Property

    ''' <summary>
    ''' Must run before any code that calls moException.HandleException; Load calls it before
    ''' SetText and the other setup steps.
    ''' </summary>
    Private Sub InitCommonObjects()

        Try
            moException = New cException
            moGlobalGen = New cGlobalGen
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Called from every FormClosing path that lets the form close. In startup mode the startup
    ''' flag is cleared only after an accepted save, so a cancelled first run leaves it set;
    ''' otherwise SetDatabaseProperties is called, and the error text it returns is not used.
    ''' </summary>
    Private Sub CloseCommonObjects()
        Dim sError As String = ""

        Try

            moException = Nothing
            moGlobalGen = Nothing

            If gbDatabaseStartUp Then
                If mbAccept Then
                    gbDatabaseStartUp = False
                End If
            Else
                SetDatabaseProperties(sError)
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "ControlStatus_OnLoad"

    ''' <summary>
    ''' The single place that sets the change flag, keeping it and the Accept button in step.
    ''' </summary>
    Private Sub ChangesMade(ByVal bStatus As Boolean)
        Try
            mbChangesMade = bStatus
            btnAccept.Enabled = bStatus
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the Access defaults before AssignDataToScreen replaces them with the saved
    ''' configuration.
    ''' </summary>
    Private Sub ControlStatus_OnLoad()

        Try
            rdbAccess.Checked = True
            optInitializeDatabase.Checked = False
            grpInitialieDB.Enabled = False
            rdbSQLServer.Checked = False
            GroupStatus(True, False, False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' The Access group follows the first argument and the SQL Server group follows the third, so
    ''' the SQL Server handler passes (False, False, True) to show it.
    ''' </summary>
    Private Sub GroupStatus(ByVal bAccess As Object, ByVal bSQLServer As Object, ByVal bOracle As Object)
        Try
            grpAccess.Visible = bAccess
            grpSQLServer.Visible = bOracle

            grpAccess.Enabled = bAccess
            grpSQLServer.Enabled = bOracle
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "frmDatabaseSettings_FormClosing"
    ''' <summary>
    ''' With unsaved changes the user chooses: Yes saves and closes only if the save succeeds, No
    ''' discards and closes, and Cancel keeps the form open.
    ''' </summary>
    Private Sub frmDatabaseSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim Dr As DialogResult

        If mbChangesMade Then
            Dr = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title)
            If Dr = DialogResult.Yes Then
                If SaveDataToConfig() Then
                    ChangesMade(False)
                    CloseCommonObjects()
                Else
                    e.Cancel = True
                End If
            ElseIf Dr = DialogResult.No Then
                e.Cancel = False
                CloseCommonObjects()

            Else
                e.Cancel = True
            End If
        Else
            CloseCommonObjects()
        End If
    End Sub
#End Region

#Region "FORM LOAD"

    ''' <summary>
    ''' Order matters here: mbDataLoading is raised first so the option handlers stay quiet,
    ''' ChangesMade(False) disables Accept, and the key handlers are wired to the SQL Server text
    ''' boxes before the saved values are loaded into them.
    ''' </summary>
    Private Sub frmDatabaseSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mbDataLoading = True
        Me.CancelButton = btnClose
        Me.Icon = frmMainScreen.Icon
        InitCommonObjects()

        SetText()
        ChangesMade(False)
        AddHandlerTextBox(grpSQLServer)
        ControlStatus_OnLoad()
        AssignDataToScreen()
        mbDataLoading = False

    End Sub

    ''' <summary>
    ''' Every caption comes from GetLangString; the paired radio buttons and groups share the same
    ''' string.
    ''' </summary>
    Private Sub SetText()
        Me.Text = GetLangString(905)
        grpDatabase.Text = GetLangString(296)
        rdbAccess.Text = GetLangString(292)
        grpAccess.Text = GetLangString(292)
        rdbSQLServer.Text = GetLangString(916)
        grpSQLServer.Text = GetLangString(916)
        lblDatabasePath.Text = GetLangString(917)
        lblInitDatabasePath.Text = GetLangString(917)
        lblInitDatabaseName.Text = GetLangString(918)
        lblSQLDatabaseName.Text = GetLangString(918)
        optInitializeDatabase.Text = GetLangString(919)
        optStartupDatabase.Text = GetLangString(920)
        optSampleDatabase.Text = GetLangString(921)
        grpExpressEdition.Text = GetLangString(922)
        grpTrustedConnection.Text = GetLangString(923)
        optExpress_YesOption.Text = GetLangString(924)
        optTrusted_YesOption.Text = GetLangString(924)
        optExpress_NoOption.Text = GetLangString(925)
        optTrusted_NoOption.Text = GetLangString(925)
        lblSQLUserName.Text = GetLangString(926)
        lblSQLUserPassword.Text = GetLangString(40)
        lblSQLServerName.Text = GetLangString(927)
    End Sub

#End Region

#Region "ControlStatus_DatabaseSelection_Changed"

    ''' <summary>
    ''' Choosing SQL Server disables and clears the new-database option and stacks the SQL group
    ''' under the database group. If grpDatabase.Bottom is 80, the group starts at 82, the button
    ''' panel starts 2 pixels below the group, and the form is 30 pixels taller than the panel's
    ''' bottom.
    ''' </summary>
    Private Sub rdbSQLServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSQLServer.CheckedChanged

        If rdbSQLServer.Checked Then
            optInitializeDatabase.Enabled = False
            optInitializeDatabase.Checked = False
            muSelectedDatabase = mCommonGlobals.DataSourceType.SQLSERVER
            GroupStatus(False, False, True)
            grpSQLServer.Top = grpDatabase.Bottom + 2
            pnlBottomButtons.Top = grpSQLServer.Bottom + 2
            Me.Height = pnlBottomButtons.Bottom + 30
            ' Both SQL options are reset to No each time SQL Server is chosen; during load
            ' AssignDataToScreen then sets them from configuration.
            optTrusted_NoOption.Checked = True
            optExpress_NoOption.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Same layout stacking as for SQL Server, using the Access group; the new-database option
    ''' becomes available again but stays unchecked.
    ''' </summary>
    Private Sub rdbAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAccess.CheckedChanged

        If rdbAccess.Checked Then
            optInitializeDatabase.Enabled = True
            optInitializeDatabase.Checked = False
            muSelectedDatabase = mCommonGlobals.DataSourceType.ACCESS
            GroupStatus(True, False, False)
            grpAccess.Top = grpDatabase.Bottom + 2
            pnlBottomButtons.Top = grpAccess.Bottom + 2
            Me.Height = pnlBottomButtons.Bottom + 30
        End If

    End Sub

#End Region

#Region "btnOpenDatabase_Click"

    ''' <summary>
    ''' OpenMdbFile already marks the change and fills the path, so its result needs no handling
    ''' here.
    ''' </summary>
    Private Sub btnOpenDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDatabase.Click
        If OpenMdbFile() Then

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms a file. The dialog starts in the folder of the
    ''' current path, and the chosen full path goes to txtDatabasePath for ValidateConnection to
    ''' check.
    ''' </summary>
    Private Function OpenMdbFile() As Boolean

        Dim Fd As OpenFileDialog = New OpenFileDialog

        Try

            Fd.Filter = "Database Files(*.jalnenex_mfb)|*.jalnenex_mfb"
            Fd.InitialDirectory = GetFolderFromFilePath(txtDatabasePath.Text)

            If Fd.ShowDialog = DialogResult.OK Then
                txtDatabasePath.Text = Fd.FileName
                ChangesMade(True)
                OpenMdbFile = True
            Else : OpenMdbFile = False

            End If

        Catch ex As Exception
        Finally

        End Try

    End Function
#End Region

#Region "btnAccept_Click()"

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' CloseMainScreen reports True only after a successful save. DialogResult ends the modal
        ' dialog without disposing it, so the caller can still read that property.
        mbAccept = SaveDataToConfig()
        If mbAccept Then
            gbExitApplication = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub


    ''' <summary>
    ''' Returns True when nothing changed or when validation and the writes succeed. Validation
    ''' comes first, so no key is written for a choice that fails the connection test. On failure
    ''' sError is shown only if it is not empty, because ValidateConnection clears any message it
    ''' has already displayed.
    ''' </summary>
    Private Function SaveDataToConfig() As Boolean

        Dim bFuncRetValue As Boolean
        Dim sError As String = ""
        bFuncRetValue = False

        Try
            If mbChangesMade Then

                If ValidateConnection(sError) Then
                    ' Set only after a successful test, so the global selection follows what was
                    ' saved.
                    guUserSelectedDatabase = muSelectedDatabase
                    Select Case muSelectedDatabase
                        Case mCommonGlobals.DataSourceType.ACCESS
                            ' The Access branch writes "2" as the type and the validated path; the
                            ' SQL Server branch writes "1" and its own keys.
                            SaveKeyToConfig("DatabaseType", "2")
                            SaveKeyToConfig("DatabasePath", msAccessDatabasePath)

                        Case mCommonGlobals.DataSourceType.SQLSERVER
                            SaveKeyToConfig("DatabaseType", "1")
                            SaveKeyToConfig("Server", txtSQLServerName.Text)
                            SaveKeyToConfig("DatabaseName", txtSQLDatabaseName.Text)
                            SaveKeyToConfig("SQLUserId", txtSQLUserName.Text)
                            SaveKeyToConfig("SQLPassword", txtSQLUserPassword.Text)

                            ' A key is written only if one of its two options is checked; with
                            ' neither checked the stored value is left as it was.
                            If optTrusted_YesOption.Checked Then
                                SaveKeyToConfig("TrustedConnection", "Y")
                            ElseIf optTrusted_NoOption.Checked Then
                                SaveKeyToConfig("TrustedConnection", "N")
                            End If
                            If optExpress_YesOption.Checked Then
                                SaveKeyToConfig("ExpressEdition", "Y")
                            ElseIf optExpress_NoOption.Checked Then
                                SaveKeyToConfig("ExpressEdition", "N")
                            End If

                    End Select

                    ' Clearing the change flag here lets the form close afterwards without the
                    ' save prompt.
                    ChangesMade(False)
                    bFuncRetValue = True
                Else

                    If sError <> "" Then MsgBox(sError, MsgBoxStyle.OkOnly, gsMessageBox_Title)
                    bFuncRetValue = False
                End If

            Else
                bFuncRetValue = True
            End If

        Catch e As Exception

        Finally
            SaveDataToConfig = bFuncRetValue

        End Try

    End Function


    ''' <summary>
    ''' Copies a template database into the chosen folder under the typed name and returns the new
    ''' path through sDatbaseName only when a copy was made. Declining the overwrite prompt, or a
    ''' missing template, returns False with sError untouched, so the caller shows no extra message.
    ''' </summary>
    Private Function InitilizeDatabase(ByRef sDatbaseName As String, ByRef sError As String) As Boolean
        Dim bFuncRetValue As Boolean
        Const _JALNENEX_MFB As String = ".jalnenex_mfb"
        Dim sCopyFrom As String = ""
        Dim sCopyTo As String = ""
        bFuncRetValue = False
        Try

            ' The sample option picks the template with sample data; otherwise the startup
            ' template is used.
            If optSampleDatabase.Checked Then
                sCopyFrom = Application.StartupPath & "\Database\Master Feedbank_SampleData.jalnenex_mfb"
            Else
                sCopyFrom = Application.StartupPath & "\Database\Master Feedbank_StartupData.jalnenex_mfb"
            End If


            ' The extension is added unless the name already contains it anywhere. For example,
            ' "Farm" in C:\Data becomes "C:\Data\Farm.jalnenex_mfb", while "Farm.jalnenex_mfb.bak"
            ' is kept as typed.
            If txtDbName.Text.Contains(_JALNENEX_MFB) Then
                sCopyTo = lblInitDbPath.Text & "\" & txtDbName.Text
            Else
                sCopyTo = lblInitDbPath.Text & "\" & txtDbName.Text & _JALNENEX_MFB
            End If

            'check if valid filename
            If IsValidFileName(sCopyTo) Then

                ' If the template file is missing, nothing is copied and the function returns
                ' False without a message.
                If IO.File.Exists(sCopyFrom) Then
                    ' An existing target is replaced only after the user confirms; with no
                    ' existing target the copy does not overwrite.
                    If IO.File.Exists(sCopyTo) Then
                        If MessageBox.Show(GetLangString(296) & sCopyTo & " " & GetLangString(644) & vbNewLine & GetLangString(645), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            IO.File.Copy(sCopyFrom, sCopyTo, True)
                            bFuncRetValue = True
                        End If
                    Else
                        ' If File.Copy throws after this line, the Catch block sets the result
                        ' back to False and passes the exception message out in sError.
                        bFuncRetValue = True
                        IO.File.Copy(sCopyFrom, sCopyTo, False)
                    End If


                    If bFuncRetValue Then sDatbaseName = sCopyTo
                End If

            Else

                MessageBox.Show(GetLangString(646), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bFuncRetValue = False

            End If

        Catch ex As Exception
            bFuncRetValue = False
            moException.HandleException(ex)
            sError = ex.Message
        Finally
            InitilizeDatabase = bFuncRetValue
        End Try


    End Function


    ''' <summary>
    ''' Returns False only when the FileInfo constructor rejects the path, for example one with
    ''' invalid characters or one that is too long; it does not check that the file exists.
    ''' </summary>
    Private Function IsValidFileName(ByVal fn As [String]) As Boolean
        Try : Dim fi As New System.IO.FileInfo(fn)
        Catch generatedExceptionName As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Fills a cDatabase with the settings for the selected type, then opens and closes a test
    ''' connection. Passing validation sets guUserSelectedDatabase and, for Access,
    ''' msAccessDatabasePath as side effects, so SaveDataToConfig must call it before writing.
    ''' </summary>
    Private Function ValidateConnection(ByRef sErrorMsg As String) As Boolean

        Dim bFuncRetValue As Boolean = True
        Dim oSSITP4 As cDatabase
        Dim sNewDbName As String = ""

        Try
            oSSITP4 = New cDatabase

            With oSSITP4
                Select Case muSelectedDatabase
                    Case mCommonGlobals.DataSourceType.ACCESS
                        ' With the new-database option off, the typed path is checked; with it on,
                        ' a template is copied first and the copy is checked.
                        If Not optInitializeDatabase.Checked Then
                            If CheckFileAttributes(txtDatabasePath.Text, sErrorMsg) Then
                                .DatabaseType = mCommonGlobals.DataSourceType.ACCESS
                                .MDBPath = txtDatabasePath.Text
                                .DatabasePassword = gsMasterFeedbankPassword
                                guUserSelectedDatabase = mCommonGlobals.DataSourceType.ACCESS
                                msAccessDatabasePath = txtDatabasePath.Text
                            Else
                                bFuncRetValue = False
                            End If

                        Else
                            If InitilizeDatabase(sNewDbName, sErrorMsg) Then

                                If CheckFileAttributes(sNewDbName, sErrorMsg) Then
                                    .DatabaseType = mCommonGlobals.DataSourceType.ACCESS
                                    .MDBPath = sNewDbName
                                    .DatabasePassword = gsMasterFeedbankPassword
                                    guUserSelectedDatabase = mCommonGlobals.DataSourceType.ACCESS
                                    msAccessDatabasePath = sNewDbName
                                Else
                                    bFuncRetValue = False
                                    ' The message is shown here and then cleared, so
                                    ' SaveDataToConfig does not show it a second time.
                                    If sErrorMsg.Trim <> "" Then
                                        MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        sErrorMsg = ""
                                    End If

                                End If


                            Else
                                bFuncRetValue = False
                                If sErrorMsg.Trim <> "" Then
                                    MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    sErrorMsg = ""
                                End If
                            End If

                        End If

                    Case mCommonGlobals.DataSourceType.SQLSERVER
                        ' The server name is checked before the database name, and focus moves to
                        ' the first empty box.
                        If txtSQLServerName.Text <> "" Then
                            If txtSQLDatabaseName.Text <> "" Then
                                .DatabaseType = mCommonGlobals.DataSourceType.SQLSERVER
                                .DatabaseServer = txtSQLServerName.Text
                                .DatabaseName = txtSQLDatabaseName.Text
                                .SQLLoginId = txtSQLUserName.Text
                                .SQLPassword = txtSQLUserPassword.Text

                                If optTrusted_YesOption.Checked Then
                                    .TrustedConnection = True
                                ElseIf optTrusted_NoOption.Checked Then
                                    .TrustedConnection = False
                                End If
                                If optExpress_YesOption.Checked Then
                                    .SQLExpress = True
                                ElseIf optExpress_NoOption.Checked Then
                                    .SQLExpress = False
                                End If

                                guUserSelectedDatabase = mCommonGlobals.DataSourceType.SQLSERVER
                                ' The global type is set to "1" before the test and cleared again
                                ' if the connection fails; the Access branch does not set it.
                                gsDatabaseType = "1"
                            Else
                                MessageBox.Show(GetLangString(642), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                txtSQLDatabaseName.Focus()
                                bFuncRetValue = False
                            End If
                        Else
                            MessageBox.Show(GetLangString(643), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            txtSQLServerName.Focus()
                            bFuncRetValue = False
                        End If
                End Select

                ' The connection is tested only when the field checks above passed; a test that
                ' succeeds is closed at once.
                If bFuncRetValue Then

                    If .OpenConnection Then
                        bFuncRetValue = True
                        .CloseConnection()

                    Else

                        bFuncRetValue = False
                        sErrorMsg = .ErrorMsg
                        ' The database error is followed by a language string and the log file
                        ' path, and SaveDataToConfig shows the combined text.
                        sErrorMsg = sErrorMsg & vbNewLine & GetLangString(647) & cInit.LogFilePath

                        gsDatabaseType = ""
                    End If

                End If

            End With


        Catch ex As Exception
        Finally
            ValidateConnection = bFuncRetValue
            oSSITP4 = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Loads the saved configuration into the controls; setting the radio buttons runs their
    ''' handlers, which set muSelectedDatabase and the layout before the saved values fill the
    ''' fields.
    ''' </summary>
    Private Function AssignDataToScreen() As Boolean
        Dim sDatabaseType As String = ""

        Dim sServer As String = ""
        Dim sDatabase As String = ""
        Dim sSQLServerExpress As String = ""
        Dim sUserId As String = ""
        Dim sPassword As String = ""
        Dim sTrusted As String = ""

        Try

            ' The stored type is read directly into the global selection, so the Select below
            ' follows the saved choice.
            GetKeyValueFromConfig("DatabaseType", guUserSelectedDatabase)

            Select Case guUserSelectedDatabase

                Case mCommonGlobals.DataSourceType.ACCESS
                    rdbAccess.Checked = True
                    optInitializeDatabase.Checked = False
                    ' In this branch sDatabaseType holds the saved database path.
                    GetKeyValueFromConfig("DatabasePath", sDatabaseType)

                    If System.IO.File.Exists(sDatabaseType) Then
                        txtDatabasePath.Text = sDatabaseType
                    Else
                        txtDatabasePath.Text = ""
                        ' A saved path that no longer exists leaves the box empty. Since no change
                        ' is flagged during load, this call returns True without validating or
                        ' writing.
                        SaveDataToConfig()
                    End If

                Case mCommonGlobals.DataSourceType.SQLSERVER
                    rdbSQLServer.Checked = True
                    GetKeyValueFromConfig("Server", sServer)
                    GetKeyValueFromConfig("DatabaseName", sDatabase)

                    GetKeyValueFromConfig("SQLUserId", sUserId)
                    GetKeyValueFromConfig("SQLPassword", sPassword)
                    GetKeyValueFromConfig("TrustedConnection", sTrusted)
                    GetKeyValueFromConfig("ExpressEdition", sSQLServerExpress)

                    txtSQLServerName.Text = sServer
                    txtSQLDatabaseName.Text = sDatabase
                    txtSQLUserName.Text = sUserId
                    txtSQLUserPassword.Text = sPassword

                    ' Any value other than "Y", including an empty one, selects No.
                    If sTrusted = "Y" Then
                        optTrusted_YesOption.Checked = True
                    Else
                        optTrusted_NoOption.Checked = True
                    End If
                    If sSQLServerExpress = "Y" Then
                        optExpress_YesOption.Checked = True
                    Else
                        optExpress_NoOption.Checked = True
                    End If

            End Select

        Catch ex As Exception

        Finally

        End Try

    End Function

#End Region

#Region "AddHandlerTextBox()"
    ''' <summary>
    ''' Walks the container's controls recursively, so text boxes nested in inner panels or groups
    ''' also get the handlers; Load calls it only for grpSQLServer.
    ''' </summary>
    Private Sub AddHandlerTextBox(ByVal container As Control)
        Dim childControl As New Control
        Dim kHandlerDown As New KeyEventHandler(AddressOf TextBox_KeyDown)
        Dim kHandlerPress As New KeyPressEventHandler(AddressOf TextBox_KeyPress)
        Try
            For Each childControl In container.Controls


                If TypeOf childControl Is TextBox Or TypeOf childControl Is DataGridView Then
                    AddHandler childControl.KeyDown, kHandlerDown
                    AddHandler childControl.KeyPress, kHandlerPress
                End If

                If childControl.Controls.Count <> 0 Then

                    AddHandlerTextBox(childControl)
                End If

            Next
        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Delete raises no KeyPress event, so Back and Delete are caught here to mark a change in an
    ''' enabled box.
    ''' </summary>
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Try
            Dim TxtObj As TextBox

            TxtObj = sender

            If TxtObj.Enabled = True Then
                If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
                    ChangesMade(True)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Any key that produces a character in an enabled box marks a change, whether or not the text
    ''' ends up different.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim TxtObj As TextBox

        Try

            TxtObj = sender
            If TxtObj.Enabled = True Then
                ChangesMade(True)
            End If

        Catch ex As Exception

            moException.HandleException(ex)

        End Try

    End Sub
#End Region

#Region "btnOpenFolder_Click"

    ''' <summary>
    ''' Checking the option disables the existing-path panel, fills a default name and folder, and
    ''' selects the sample template. Setting txtDbName fires txtDbName_TextChanged, which sets the
    ''' change flag; clearing it on uncheck fires the same handler, which disables Accept but leaves
    ''' the flag set.
    ''' </summary>
    Private Sub optInitializeDatabase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInitializeDatabase.CheckedChanged
        If optInitializeDatabase.Checked = True Then
            grpInitialieDB.Enabled = True
            pnlAccess.Enabled = False

            txtDbName.Text = "Master Feedbank" & ".jalnenex_mfb"
            lblInitDbPath.Text = Application.StartupPath & "\Database"
            optSampleDatabase.Checked = True
            btnAccept.Enabled = True

        Else
            pnlAccess.Enabled = True
            grpInitialieDB.Enabled = False
            txtDbName.Text = ""
            lblInitDbPath.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The change is marked before the dialog opens, so cancelling it still leaves the form
    ''' changed; only a non-blank choice replaces lblInitDbPath, which InitilizeDatabase uses as the
    ''' target folder.
    ''' </summary>
    Private Sub btnOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFolder.Click

        Dim Fd As New FolderBrowserDialog

        Try

            ChangesMade(True)
            Fd.SelectedPath = GetFolderFromFilePath(lblInitDatabasePath.Text)
            If Fd.ShowDialog() = DialogResult.OK Then
                If Fd.SelectedPath.Trim <> "" Then
                    lblInitDbPath.Text = Fd.SelectedPath

                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            Fd = Nothing
        End Try

    End Sub
#End Region

#Region "txtDbName_TextChanged"
    ''' <summary>
    ''' An empty name disables Accept without clearing the change flag, so the closing prompt still
    ''' appears.
    ''' </summary>
    Private Sub txtDbName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDbName.TextChanged
        If txtDbName.Text <> "" Then
            ChangesMade(True)
        Else
            btnAccept.Enabled = False
        End If

    End Sub


#End Region

#Region "optTrusted_YesOption_CheckedChanged"
    '   PURPOSE:  display or hide User Info
    Private Sub optTrusted_YesOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTrusted_YesOption.CheckedChanged

        Try
            ' A trusted connection disables and clears the user name and password, so
            ' SaveDataToConfig later writes empty credentials for it.
            If optTrusted_YesOption.Checked Then
                txtSQLUserName.Enabled = False
                txtSQLUserPassword.Enabled = False

                txtSQLUserName.Text = ""
                txtSQLUserPassword.Text = ""
            Else
                txtSQLUserName.Enabled = True
                txtSQLUserPassword.Enabled = True

            End If
            If mbDataLoading = False Then ChangesMade(True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
#End Region


#Region "opt_CheckedChanged"
    ''' <summary>
    ''' optTrusted_YesOption has its own handler above; this covers the other three options, and a
    ''' change is marked only after loading ends.
    ''' </summary>
    Private Sub opt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles optExpress_YesOption.CheckedChanged, optExpress_NoOption.CheckedChanged, optTrusted_NoOption.CheckedChanged

        Try
            If mbDataLoading = False Then ChangesMade(True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub
#End Region

End Class
