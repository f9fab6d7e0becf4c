' Lets the user point a database-modification run at either an Access .mdb file or a SQL Server
' database, pick the .dat file that drives the run, and start it through a cModifyDatabase
' instance. Load fills the captions from language strings, creates that instance, wires
' TextChanged and KeyPress handlers onto every text box, and reads an optional internal-version
' file into the title. The radio buttons set the shared database type, clear the inputs and
' re-enable the right ones. The file buttons check that a file exists and store its path on the
' modify object. Accept validates the inputs, copies the remaining settings and credentials
' across, then runs StartProcessing while the object's ProcessingDBModify event drives the
' progress bar, after which the log file can be opened in Notepad.
Imports System.IO
Imports PriroZo


Public Class frmModifyDatabase
    Inherits System.Windows.Forms.Form

    Private moException As New cException
    ''' <summary>
    ''' Declared WithEvents so mocModifyDatabase_ProcessingDBModify receives progress. It is created
    ''' in InitCommonObjects and set to Nothing on closing, so every handler that uses it depends on
    ''' Load having run first.
    ''' </summary>
    Private WithEvents mocModifyDatabase As cModifyDatabase
    Private moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Passed to the modify object as ModifyDBForSystem each time a dat file is picked, so it must
    ''' be set before that button is used.
    ''' </summary>
    Private muLoginForSystem As mGlobal.LoginForSystem
    ''' <summary>
    ''' Read only in InitCommonObjects, so setting IsSQLServer after the form has loaded does not
    ''' change the selected type.
    ''' </summary>
    Private mbIsSQLServer As Boolean = False

#Region "Public properties"

    ''' <summary>
    ''' Typed as Object but stored into a structure field, so the value is converted on assignment
    ''' and a value of another type raises an exception here.
    ''' </summary>
    Public WriteOnly Property LoginForSystem() As Object
        Set(ByVal value As Object)
            muLoginForSystem = value
        End Set
    End Property

    Friend WriteOnly Property IsSQLServer() As Boolean
        Set(ByVal value As Boolean)
            mbIsSQLServer = value
        End Set
    End Property

#End Region

#Region "Initialize data objects"

    Private Sub InitCommonObjects()

        ' Created before the radio buttons are set below, because checking one raises its
        ' CheckedChanged handler, which clears the screen and calls ButtonStatus.
        mocModifyDatabase = New cModifyDatabase

        ' The flag decides which button is checked: False selects Access and True selects SQL
        ' Server.
        rdbAccess.Checked = Not mbIsSQLServer
        rdbSqlServer.Checked = mbIsSQLServer

        moException.ShowMessage = mGlobal.gbShowExceptionMessage
    End Sub

#End Region

#Region "Load the language strings into the screen controls"

    Private Sub LoadLanguageStrings()
        Try
            ' The caption gets the product version here, and Load may append the internal version
            ' after it.
            Me.Text = GetLangString(1) & " " & Application.ProductVersion
            grpDbTypes.Text = GetLangString(2)
            rdbAccess.Text = GetLangString(3)
            rdbSqlServer.Text = GetLangString(4)
            grpAccess.Text = GetLangString(3)
            lblMdbPath.Text = GetLangString(5)
            grpSqlServer.Text = GetLangString(4)
            lblDbName.Text = GetLangString(6)
            lblServerName.Text = GetLangString(7)
            lblUserName.Text = GetLangString(8)
            lblPassword.Text = GetLangString(9)
            grpSelectDatFile.Text = GetLangString(10)
            lblDatFile.Text = GetLangString(11)
            lblTrustedConn.Text = GetLangString(138)
            optYes.Text = GetLangString(139)
            optNo.Text = GetLangString(140)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Display tool tip text for each action buttons on screen"

    Private Sub SetToolTipText()

        Dim oToolTip As New ToolTip

        Try
            With oToolTip
                ' String 10 serves as this tip and also as the dat-file group caption and dialog
                ' title; string 12 is reused as the MDB dialog title.
                .SetToolTip(btnSelectMdbFile, GetLangString(12))
                .SetToolTip(btnSelectDatFile, GetLangString(10))
                .SetToolTip(btnViewLogFile, GetLangString(13))
                .SetToolTip(btnAccept, GetLangString(16))
                .SetToolTip(btnExit, GetLangString(15))
            End With
            oToolTip = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Set enable/disable status for action buttons"

    ''' <summary>
    ''' The first flag controls the log-view button and the second the Accept button. Callers pass
    ''' (False, False) when nothing is ready, (False, True) once the inputs are complete, and True
    ''' as the first flag after a run.
    ''' </summary>
    Private Sub ButtonStatus(ByVal bViewLogFile As Boolean, _
                             ByVal bAccept As Boolean)

        Try
            btnViewLogFile.Enabled = bViewLogFile
            btnAccept.Enabled = bAccept

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Set screen controls to blank in case of database type change"

    ''' <summary>
    ''' Called whenever the database type changes, so paths and credentials entered for one type are
    ''' not carried into the other. Both action buttons stay disabled until new inputs are chosen.
    ''' </summary>
    Private Sub ClearScreen()

        Try
            'Clear text control contents
            txtDbName.Text = ""
            txtServerName.Text = ""
            txtUserName.Text = ""
            txtPassword.Text = ""
            lblMdbPathDisp.Text = ""
            lblDatFileDisp.Text = ""
            ButtonStatus(False, False)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Enable disable controls according to selected database type"

    Private Sub EnableControlsForSelectedDatabaseType()
        Try
            If rdbAccess.Checked Then
                'Enable appropriate controls for selected database type
                btnSelectMdbFile.Enabled = True
                txtDbName.Enabled = False
                txtServerName.Enabled = False
                optNo.Enabled = False
                optYes.Enabled = False
            ElseIf rdbSqlServer.Checked Then
                'Enable appropriate controls for selected database type
                btnSelectMdbFile.Enabled = False
                txtDbName.Enabled = True
                txtServerName.Enabled = True
                optNo.Enabled = True
                optYes.Enabled = True
                ' Defaults to a non-trusted connection only when no SQL details are present yet,
                ' so an existing choice is kept. Checking optNo raises optYes_CheckedChanged,
                ' which enables the user name and password boxes.
                If txtDbName.Text = "" And _
                    txtServerName.Text = "" Then
                    optNo.Checked = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Release resources"

    ''' <summary>
    ''' Called from FormClosing. After it runs, mocModifyDatabase and moException are Nothing.
    ''' </summary>
    Private Sub CloseCommonObjects()
        mocModifyDatabase = Nothing
        moException = Nothing
    End Sub

#End Region

#Region "Validate user inputs"

    ''' <summary>
    ''' Returns True only when every check for the selected type passes; each failing check shows a
    ''' message, focuses the control to fix and stops further checks. The result is assigned in
    ''' Finally, so after a caught exception it returns whatever bValid held at that point.
    ''' </summary>
    Private Function ValidateInputs() As Boolean
        Dim bValid As Boolean = False
        Dim sMsg As String
        Dim sMdbPath As String = ""
        Dim sDatPath As String = ""
        Dim sDBName As String
        Dim sDatName As String = ""

        Try

            If rdbAccess.Checked Then
                If Trim$(lblMdbPathDisp.Text) = "" Then
                    MsgBox(GetLangString(18), MsgBoxStyle.Information, mGlobal.gsTitle)
                    btnSelectMdbFile.Focus()
                ElseIf Trim$(lblDatFileDisp.Text) = "" Then
                    MsgBox(GetLangString(19), MsgBoxStyle.Information, mGlobal.gsTitle)
                    btnSelectDatFile.Focus()
                Else
                    'Check that MDB file is valid
                    sMdbPath = Trim$(lblMdbPathDisp.Text)
                    ' The path label is filled even when the picker's check failed, so existence
                    ' is tested again here. A non-empty ErrMessage from the modify object is shown
                    ' in preference to the generic message.
                    If mocModifyDatabase.CheckFileExist(sMdbPath) Then
                        'Access database file exists
                        bValid = True
                    Else 'Database file not exists 
                        If mocModifyDatabase.ErrMessage <> "" Then
                            sMsg = mocModifyDatabase.ErrMessage
                        Else
                            sMsg = GetLangString(17)
                        End If
                        MsgBox(sMsg, MsgBoxStyle.Exclamation, mGlobal.gsTitle)
                        lblMdbPathDisp.Text = Trim$(sMdbPath)
                        btnSelectMdbFile.Focus()
                    End If
                End If
                'Check that the dat file matches the selected database
                If bValid = True Then
                    ' For this one database name, compared case-insensitively through ToUpper,
                    ' only the matching dat file name is accepted. Example:
                    ' C:\Data\BrilliantSecurity.mdb with Other.dat shows the message and clears
                    ' bValid, while any other .mdb name skips this check.
                    sDBName = Path.GetFileName(Trim$(lblMdbPathDisp.Text))
                    If sDBName.ToUpper = "BRILLIANTSECURITY.MDB" Then
                        sDatName = Path.GetFileName(Trim$(lblDatFileDisp.Text))
                        If sDatName.ToUpper = "BRLTSECMODIFY.DAT" Then
                        Else
                            sMsg = "Dat File " & Trim$(lblDatFileDisp.Text) & vbCrLf & _
                                   "Not correct for this Database Select File BRLTSECMODIFY.DAT "
                            MsgBox(sMsg, MsgBoxStyle.Exclamation, mGlobal.gsTitle)

                            bValid = False
                        End If
                    End If
                End If
            ElseIf rdbSqlServer.Checked Then
                If Trim$(txtDbName.Text) = "" Then
                    ' An empty database name reuses message 18, the same text shown for a missing
                    ' MDB path.
                    MsgBox(GetLangString(18), MsgBoxStyle.Information, mGlobal.gsTitle)
                    txtDbName.Focus()
                ElseIf Trim$(txtServerName.Text) = "" Then
                    MsgBox(GetLangString(20), MsgBoxStyle.Information, mGlobal.gsTitle)
                    txtServerName.Focus()
                ElseIf Trim$(lblDatFileDisp.Text) = "" Then
                    MsgBox(GetLangString(19), MsgBoxStyle.Information, mGlobal.gsTitle)
                    btnSelectDatFile.Focus()
                Else
                    bValid = True
                End If
            End If
            ' This final step is shared by both types: the dat file must still exist when Accept
            ' is pressed, even though it was checked when it was chosen.
            If bValid = True Then
                'Check selected dat file path is valid
                bValid = False
                sDatPath = Trim$(lblDatFileDisp.Text)
                If mocModifyDatabase.CheckFileExist(sDatPath) Then
                    'Data file exists
                    bValid = True
                Else
                    If mocModifyDatabase.ErrMessage <> "" Then
                        sMsg = mocModifyDatabase.ErrMessage
                    Else
                        sMsg = GetLangString(27)
                    End If
                    MsgBox(sMsg, MsgBoxStyle.OkOnly, mGlobal.gsTitle)
                    lblDatFileDisp.Text = Trim$(sDatPath)
                    btnSelectDatFile.Focus()
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ValidateInputs = bValid
        End Try
    End Function

#End Region

#Region "Read DBModifyInternalversion.txt file"

    ''' <summary>
    ''' Reads only the first line of DBModifyInternalVersion.txt in the startup folder and puts
    ''' eight spaces in front of it to separate it from the caption. If the file is absent the
    ''' argument is left unchanged; on an exception it is set to empty.
    ''' </summary>
    Private Sub ReadInternalVersion(ByRef sInternalVersion As String)
        Dim sTmp As String
        Dim lFileNum As Integer
        Const lSPACE8 As Integer = 8

        Try
            sTmp = ""
            sTmp = Application.StartupPath & "\DBModifyInternalVersion.txt"
            lFileNum = FreeFile()
            If File.Exists(sTmp) Then
                'Open file for reading
                lFileNum = FreeFile()
                ' Opened shared and read-only, then closed right after the single line is read.
                FileOpen(lFileNum, sTmp, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
                sInternalVersion = Space(lSPACE8) & LineInput(lFileNum)
                FileClose(lFileNum)
            End If

        Catch ex As Exception
            sInternalVersion = ""
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Emable and disable accept button"

    ''' <summary>
    ''' AddChanges attaches this to every text box. Any edit re-enables Accept without checking the
    ''' inputs, and ValidateInputs does the checking when Accept is pressed.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        btnAccept.Enabled = True

    End Sub

#End Region

#Region "Allowed maximum 30 characters in all textbox"

    ''' <summary>
    ''' Sets the 30-character limit on the box that received the key, so the limit takes effect from
    ''' the first key pressed in each box rather than at load.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            Dim txt As TextBox = DirectCast(sender, TextBox)
            txt.MaxLength = 30
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Add changes on screen values"

    ''' <summary>
    ''' Walks the control tree depth-first from the given container and attaches the two text-box
    ''' handlers to every TextBox at any depth, such as those inside the group boxes. Handlers are
    ''' added each time this runs, and Load calls it once.
    ''' </summary>
    Private Sub AddChanges(ByVal container As Control)


        Dim ctl As New Control

        Try
            For Each ctl In container.Controls
                'Check to see if the control is a textbox
                If TypeOf ctl Is TextBox Then
                    AddHandler ctl.TextChanged, AddressOf txt_TextChanged
                    AddHandler ctl.KeyPress, AddressOf txt_KeyPress
                End If
                'recurse on containers.such as a panel or groupbox
                If ctl.Controls.Count Then
                    ' Recursion happens only for controls whose Controls.Count is nonzero, since a
                    ' nonzero count converts to True.
                    AddChanges(ctl)
                End If
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "Select Access items"

    ''' <summary>
    ''' Picks an .mdb file. The dialog does not require the file to exist, so the modify object's
    ''' CheckFileExist decides. On success the path goes to DatabaseFilePath and Accept is enabled.
    ''' </summary>
    Private Sub btnSelectMdbFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectMdbFile.Click
        Dim sMsg As String = ""
        Dim sTmp As String = ""

        Try
            With OpenFileDialog1
                .Filter = GetLangString(21) & " (*.mdb)|*.mdb"
                .Title = GetLangString(12)
                .FileName = ""
                .CheckFileExists = False
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sTmp = .FileName
                    'Check that selected MDB file is valid
                    If mocModifyDatabase.CheckFileExist(sTmp) Then
                        'Access database file exists, pass its path to the modify object
                        mocModifyDatabase.DatabaseFilePath = sTmp
                        ButtonStatus(False, True)
                    Else
                        If mocModifyDatabase.ErrMessage <> "" Then
                            sMsg = mocModifyDatabase.ErrMessage
                        Else
                            sMsg = GetLangString(17)
                        End If
                        MsgBox(sMsg, MsgBoxStyle.Exclamation, mGlobal.gsTitle)
                    End If
                    ' The chosen path is shown even when the check failed, so ValidateInputs tests
                    ' it again before any run.
                    lblMdbPathDisp.Text = sTmp
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Select accept button"

    ''' <summary>
    ''' Runs only after ValidateInputs passes. Settings go to the modify object in a fixed order:
    ''' target first, then credentials, then the per-file overrides, so the overrides win over
    ''' anything typed.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim sDbPath As String = ""

        Try
            If ValidateInputs() Then
                With mocModifyDatabase

                    If rdbAccess.Checked Then
                        .DatabaseFilePath = Trim$(lblMdbPathDisp.Text)
                    ElseIf rdbSqlServer.Checked Then
                        .DatabaseFilePath = Trim$(txtDbName.Text)
                        .ServerName = Trim$(txtServerName.Text)
                        .TrustedConnnection = optYes.Checked
                    End If
                    ' When both credential boxes are blank, the values held in lblUserID and
                    ' lblPWRD are used. If either box has text, both typed values are used, even
                    ' if one of them is empty.
                    If Trim$(txtUserName.Text) = "" And _
                        Trim$(txtPassword.Text) = "" Then
                        .LoginId = Trim$(lblUserID.Text)
                        .Password = Trim$(lblPWRD.Text)
                    Else
                        .LoginId = Trim$(txtUserName.Text)
                        .Password = Trim$(txtPassword.Text)
                    End If
                    ' For these two Access file names, compared case-insensitively, the login is
                    ' cleared and a fixed password is set, replacing the credentials chosen above.
                    If rdbAccess.Checked Then
                        sDbPath = Path.GetFileName(Trim$(lblMdbPathDisp.Text))
                        If sDbPath.ToUpper = "BRILLIANTSECURITY.MDB" Then
                            .LoginId = ""
                            .Password = "<ACCESS_DB_PASSWORD_1>"
                        End If
                    End If
                    If rdbAccess.Checked Then
                        sDbPath = Path.GetFileName(Trim$(lblMdbPathDisp.Text))
                        If sDbPath.ToUpper = "LDMSECURITY.MDB" Then
                            .LoginId = ""
                            .Password = "<ACCESS_DB_PASSWORD_2>"
                        End If
                    End If
                    ' The bar starts at zero and is then moved by the ProcessingDBModify handler
                    ' while StartProcessing runs on this thread.
                    ToolStripProgressBar1.Visible = True
                    ToolStripProgressBar1.ProgressBar.Value = 0
                    ToolStripProgressBar1.ProgressBar.Refresh()
                    If .StartProcessing() Then
                        'Successfully processed the modify db request.
                        ToolStripProgressBar1.ProgressBar.Value = ToolStripProgressBar1.ProgressBar.Maximum
                        MsgBox(GetLangString(24) & vbCrLf & _
                                GetLangString(23) & " " & .LogFileName, MsgBoxStyle.OkOnly, mGlobal.gsTitle)
                        ' After success the log can be viewed, and Accept stays disabled until a
                        ' text box is edited or a new file is chosen. After failure both buttons
                        ' stay enabled so the run can be retried.
                        ButtonStatus(True, False)
                    Else
                        'Processing of db modify failed
                        MsgBox(GetLangString(22) & vbCrLf & _
                            GetLangString(23) & " " & .LogFileName, MsgBoxStyle.OkOnly, mGlobal.gsTitle)
                        ButtonStatus(True, True)
                    End If
                End With
                ' The bar is reset and hidden whatever the outcome of the run.
                With ToolStripProgressBar1.ProgressBar
                    .Refresh()
                    .Value = 0
                End With
                ToolStripProgressBar1.Visible = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

#End Region

#Region "Select access radio button"

    Private Sub rdbAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAccess.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so work is done only for the
        ' newly checked one.
        If rdbAccess.Checked = True Then
            ' DatabaseType is set through the class name, so it is a shared member rather than a
            ' setting of mocModifyDatabase alone.
            cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access
            ClearScreen()
            EnableControlsForSelectedDatabaseType()
        End If

    End Sub

#End Region

#Region "Select SQL radio button"

    Private Sub rdbSqlServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSqlServer.CheckedChanged
        If rdbSqlServer.Checked = True Then
            cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer
            ClearScreen()
            EnableControlsForSelectedDatabaseType()
        End If

    End Sub

#End Region

#Region "Form close"
    Private Sub frmModifyDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'General release of resources
        CloseCommonObjects()
    End Sub

#End Region

#Region "Form load"

    ''' <summary>
    ''' The order matters: captions and tips come first, then the modify object and radio state,
    ''' then control enabling and handler wiring. The last branch enables Accept only if the paths,
    ''' and for SQL Server the server and database names, are already filled, and passes the dat
    ''' path on to the modify object.
    ''' </summary>
    Private Sub frmModifyDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sInternalVersion As String = ""
        Try
            ToolStripProgressBar1.Visible = False
            LoadLanguageStrings()
            SetToolTipText()
            InitCommonObjects()
            EnableControlsForSelectedDatabaseType()
            ButtonStatus(False, False)
            AddChanges(Me)
            ' The version is appended only when it is non-blank, and the eight leading spaces
            ' added by ReadInternalVersion do not count as content.
            ReadInternalVersion(sInternalVersion)
            If Not Trim$(sInternalVersion) = "" Then
                Me.Text = Me.Text & " " & sInternalVersion
            End If
            If rdbAccess.Checked And lblMdbPathDisp.Text <> "" And lblDatFileDisp.Text <> "" Then
                mocModifyDatabase.DatFilePath = lblDatFileDisp.Text
                ButtonStatus(False, True)
            ElseIf rdbSqlServer.Checked Then
                If txtServerName.Text <> "" And txtDbName.Text <> "" Then
                    If lblDatFileDisp.Text <> "" Then
                        mocModifyDatabase.DatFilePath = lblDatFileDisp.Text
                        ButtonStatus(False, True)
                    End If
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Select DatFile"

    ''' <summary>
    ''' ModifyDBForSystem is set from the stored login before the file is checked. For SQL Server,
    ''' Accept is enabled here only if the database and server names are filled; otherwise typing
    ''' them later enables it through txt_TextChanged.
    ''' </summary>
    Private Sub btnSelectDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDatFile.Click
        Dim sMsg As String = ""
        Dim sTmp As String = ""

        Try
            With OpenFileDialog1
                .Filter = GetLangString(26) & " (*.dat)|*.dat"
                .Title = GetLangString(10)
                .FileName = ""
                .CheckFileExists = False
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sTmp = .FileName
                    mocModifyDatabase.ModifyDBForSystem = muLoginForSystem
                    'Check that selected file is valid
                    If mocModifyDatabase.CheckFileExist(sTmp) Then
                        mocModifyDatabase.DatFilePath = sTmp
                        If Me.rdbAccess.Checked Then
                            If Trim$(sTmp) <> "" Then
                                ButtonStatus(False, True)
                            End If
                        ElseIf Me.rdbSqlServer.Checked Then
                            If Trim$(Me.txtDbName.Text) <> "" And Trim$(Me.txtServerName.Text) <> "" Then
                                ButtonStatus(False, True)
                            End If
                        End If
                        ' Unlike the MDB picker, the label is updated only when the file exists,
                        ' so a failed pick leaves the earlier choice in place.
                        lblDatFileDisp.Text = sTmp
                    Else
                        If mocModifyDatabase.ErrMessage <> "" Then
                            sMsg = mocModifyDatabase.ErrMessage
                        Else
                            sMsg = GetLangString(27)
                        End If
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, mGlobal.gsTitle)
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Exit from Database modify process"

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Close()
    End Sub

#End Region

#Region "View log file"

    ''' <summary>
    ''' Opens the log in Notepad from the Windows directory. The log is taken to be LogFileName
    ''' inside the application's startup folder, and the path is quoted so that spaces in it
    ''' survive.
    ''' </summary>
    Private Sub btnViewLogFile_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) _
                              Handles btnViewLogFile.Click

        Dim iTaskAppVal As Double
        Dim sCmd As String
        Dim sCmdPath As String
        Dim sExePath As String
        Dim sTmp As String = ""

        Try
            moGlobalGen = New cGlobalGen

            sTmp = mGlobal.GetWindowsDirectory

            sCmdPath = moGlobalGen.GetFilename(sTmp, "Notepad.exe")
            If File.Exists(sCmdPath) Then
                sExePath = sCmdPath & " """ & Application.StartupPath & "\" & mocModifyDatabase.LogFileName & """"

                ' Style 3 opens the window maximized with focus, and Wait is False, so the form
                ' stays responsive while Notepad is open.
                iTaskAppVal = Shell(sExePath, 3, False, -1)

            Else
                MsgBox(GetLangString(25) & " " & mocModifyDatabase.LogFileName, MsgBoxStyle.OkOnly, mGlobal.gsTitle)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

        ' Placed after the Try block so the object is cleared whether or not opening the log
        ' succeeded.
        moGlobalGen = Nothing
    End Sub

#End Region

#Region "Process Db modify started raise this event"

    ''' <summary>
    ''' Each event sets Maximum to the increment plus 100 and Value to the increment, so the bar
    ''' fills to iIncrement/(iIncrement+100). For example, 300 gives 300 of 400, or 75%, and larger
    ''' increments come closer to a full bar without reaching it.
    ''' </summary>
    Private Sub mocModifyDatabase_ProcessingDBModify(ByVal iIncrement As Integer) Handles mocModifyDatabase.ProcessingDBModify
        With ToolStripProgressBar1.ProgressBar
            .Maximum = iIncrement + 100
            .Value = iIncrement
            .Refresh()
        End With
    End Sub

#End Region

#Region "Mdb path click"

    Private Sub lblMdbPathDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMdbPathDisp.Click

    End Sub

#End Region

#Region "Change the use of Username and Password for Trusted connection"
    ''' <summary>
    ''' A trusted connection uses no user name or password, so both boxes are disabled while optYes
    ''' is checked.
    ''' </summary>
    Private Sub optYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYes.CheckedChanged
        If optYes.Checked = True Then
            Me.txtPassword.Enabled = False
            Me.txtUserName.Enabled = False
        Else
            Me.txtPassword.Enabled = True
            Me.txtUserName.Enabled = True
        End If

    End Sub

#End Region

End Class
