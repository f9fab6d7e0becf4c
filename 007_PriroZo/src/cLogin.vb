''' <summary>
''' Shows a login dialog, checks the entered user against a Users table through cDatabase, and
''' manages user records (add, delete, change password) for COM and .NET callers. The caller sets
''' the display properties and configures DataBase, then calls ShowLogin. ShowLogin loops the
''' dialog, copies the inputs into moDatabase and the msUserId/msPassword fields, and validates them
''' through LoginInToSystem, ValidateUser and SetConnection. On success it can save the entries to
''' the exe config appSettings through WriteSettingToConfig, and ReadFromConfig fills them back in
''' on the next run. Passwords are kept in the table and in the config in the numeric '#'-separated
''' form made by EncryptPassword and reversed by DecryptPassword. The other public methods act on
''' the shared msUserId/msPassword/msUserPermissions fields and report through msErrorMsg and
''' message boxes.
''' </summary>
<ComClass(cLogin.ClassId, cLogin.InterfaceId, cLogin.EventsId)> _
Public Class cLogin

#Region "COM GUIDs"
    ''' <summary>
    ''' These three values are the COM class, interface and events identifiers passed to ComClass.
    ''' Changing any of them gives the class a new COM identity, so clients registered against the
    ''' old one no longer find it.
    ''' </summary>
    Public Const ClassId As String = "6EFBE8E6-BF51-4eeb-87D6-33A2A4317A0B"
    Public Const InterfaceId As String = "F71D8841-AED0-454b-A045-24FD2E3CB843"
    Public Const EventsId As String = "A8705EE4-F239-4bb8-9BCA-E8154962F08B"
#End Region

#Region "General Settings"
    ''' <summary>
    ''' Read directly by ValidateUser, DeleteUser and SavaUser, so it must be set through UserId or
    ''' by ShowLogin before those run.
    ''' </summary>
    Private msUserId As String
    ''' <summary>
    ''' Holds the password as typed. Only local copies are encoded, just before they are put into
    ''' SQL text, so this field stays plain.
    ''' </summary>
    Private msPassword As String
    ''' <summary>
    ''' Inserted unchanged as the third column by SavaUser.
    ''' </summary>
    Private msUserPermissions As String
    ''' <summary>
    ''' Last message produced by validation, save, delete or password change, and exposed through
    ''' ErrorMessage.
    ''' </summary>
    Private msErrorMsg As String
    Private msUserTableName As String
    ''' <summary>
    ''' Used only if the file exists at ShowLogin time. Otherwise the logo is hidden and the form is
    ''' resized.
    ''' </summary>
    Private msImagePath As String
    ''' <summary>
    ''' Used both as the login form title and as the title of the config message boxes.
    ''' </summary>
    Private msCaption As String
    'table name
    Private msTableName As String = "Users"
    ''' <summary>
    ''' Single database object shared by every query in the class. ShowLogin loads the server,
    ''' authentication and login values into it, and the DataBase property exposes it to callers.
    ''' </summary>
    Private moDatabase As New cDatabase
    Private moGlobalGen As New cGlobalGen

    ''' <summary>
    ''' Kept so a successful SQL Server login can be written back to the config when remember is
    ''' checked.
    ''' </summary>
    Private msSqlUserId As String 'login database user id
    Private msSqlPassword As String 'login database password

    ''' <summary>
    ''' Set from the remember checkbox after each accepted dialog and saved under RememberPassword.
    ''' The Boolean is converted to the string "True" or "False".
    ''' </summary>
    Private mbRememberpassword As Boolean
    ''' <summary>
    ''' Key names in the exe config appSettings. ShowLogin compares the values read back for the two
    ''' Boolean keys with "True", so they must keep matching what WriteSettingToConfig writes.
    ''' </summary>
    Private Const msKeyServerName As String = "ServerName"
    Private Const msKeyWindowsAuth As String = "WinAuth"
    Private Const msKeySqlServerAuth As String = "SqlServerAuth"
    Private Const msKeySQLUserId As String = "SQLUserId"
    Private Const msKeySQLPassword As String = "SQLPassword"
    Private Const msKeyAppUserId As String = "AppUserId"
    Private Const msKeyAppPassword As String = "AppPassword"
    Private Const msKeyRememberPassword As String = "RememberPassword"
    ''' <summary>
    ''' When left as Nothing, the login form keeps its own icon.
    ''' </summary>
    Private moFormIcon As System.Drawing.Icon = Nothing

#End Region

    ''' <summary>
    ''' Shared handler that every method sends its exceptions to, after setting ShowMessage.
    ''' </summary>
    Private moException As New cException

    ''' <summary>
    ''' SavaUser, DeleteUser and LoginInToSystem take no user parameters, so this must be set before
    ''' calling them outside ShowLogin.
    ''' </summary>
    Public Property UserId() As String
        Get
            'get userid
            UserId = msUserId
        End Get
        Set(ByVal userid As String)
            'set userid
            msUserId = userid
        End Set
    End Property

    ''' <summary>
    ''' Plain text. An empty value makes ValidateUser match on user id and a blank stored password
    ''' instead of comparing encoded passwords.
    ''' </summary>
    Public Property UserPassword() As String
        Get
            'get password
            UserPassword = msPassword
        End Get
        Set(ByVal Password As String)
            'set password
            msPassword = Password
        End Set
    End Property

    Public Property UserPermissions() As String
        Get
            'get permissions
            UserPermissions = msUserPermissions
        End Get
        Set(ByVal permissions As String)
            'set permissions
            msUserPermissions = permissions
        End Set
    End Property

    ''' <summary>
    ''' Not cleared before each operation, so read it right after the call whose outcome is wanted.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            'get the error message
            ErrorMessage = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns the same moDatabase instance, so settings made through it, such as DatabaseType, are
    ''' the ones ShowLogin branches on and every query uses.
    ''' </summary>
    Public ReadOnly Property DataBase() As cDatabase
        Get
            DataBase = moDatabase
        End Get
    End Property

    Public WriteOnly Property ImagePath() As String
        Set(ByVal sImagePath As String)
            msImagePath = sImagePath
        End Set
    End Property

    Public WriteOnly Property Caption() As String
        Set(ByVal sCaption As String)
            msCaption = sCaption
        End Set
    End Property

    ''' <summary>
    ''' The initial value is what ShowLogin writes to the config when the form reports no remember
    ''' state. After each accepted dialog it is replaced by the checkbox state.
    ''' </summary>
    Public Property RememberPassword() As Boolean
        Get
            RememberPassword = mbRememberpassword
        End Get
        Set(ByVal bRem As Boolean)
            mbRememberpassword = bRem
        End Set
    End Property

    Public WriteOnly Property Icon() As System.Drawing.Icon
        Set(ByVal oIcon As System.Drawing.Icon)
            moFormIcon = oIcon
        End Set
    End Property

    ''' <summary>
    ''' Loops the modal login form until a login succeeds or the user cancels. Returns True only for
    ''' a successful login; cancel or any exception leaves the result False.
    ''' </summary>
    Public Function ShowLogin() As Boolean
        Dim bConnSuccess As Boolean
        Dim bSuccess As Boolean
        ' Result of the most recent LoginInToSystem call in the loop. It stays False when the user
        ' cancels before any attempt.
        Dim bResult As Boolean
        ' Set True only when the config file exists and is not read-only, and only then are
        ' remembered entries loaded into the form.
        Dim bLocked As Boolean
        Dim iRetry As Integer
        Dim oConfig As System.Configuration.Configuration
        Dim oLogin As frmLogin
        Dim ofrmLogin As frmLogin
        Dim imgPic As System.Drawing.Image = Nothing
        Dim sImagePath As String = ""
        Dim sConfigPath As String
        Dim sPassword As String
        Dim sDecryptPassword As String
        Dim sRemPassword As String
        Dim sUserMsg As String
        Dim sMsg As String

        Try
            'open form
            oLogin = New frmLogin

            'show form
            bConnSuccess = True
            bLocked = False
            iRetry = 0

            ofrmLogin = oLogin

            ' A missing or empty image path leaves sImagePath blank, which selects the no-logo
            ' layout in both branches below.
            If System.IO.File.Exists(msImagePath) Then
                sImagePath = msImagePath
            Else
                sImagePath = ""
            End If

            If Not moFormIcon Is Nothing Then
                ofrmLogin.Icon = moFormIcon
            End If

            ofrmLogin.Text = msCaption

            ' Only Access and SQLServer change the layout. Any other type keeps the designer
            ' layout and tab order.
            Select Case DataBase.DatabaseType
                Case mCommonGlobals.DataSourceType.Access
                    'hide SqlServer frame
                    ofrmLogin.fraSqlServer.Visible = False

                    'set tabindex
                    ofrmLogin.txtUserId.TabIndex = 1
                    ' With the SQL Server frame hidden, the tab order runs user id, password,
                    ' remember, accept, cancel.
                    ofrmLogin.txtPassword.TabIndex = 2
                    ofrmLogin.chkRemPassword.TabIndex = 3
                    ofrmLogin.cmdAccept.TabIndex = 4
                    ofrmLogin.cmdCancel.TabIndex = 5

                    ' change login form size and location
                    If sImagePath <> "" Then
                        ' Image.FromFile keeps the file open while the image lives, so imgPic is
                        ' held until after the dialog loop and disposed there.
                        imgPic = System.Drawing.Image.FromFile(sImagePath)
                        ofrmLogin.LogoPictureBox.Image = imgPic
                        ' With a logo, the password frame moves up into the slot of the hidden SQL
                        ' frame, and the picture is stretched to the form height less 10.
                        ofrmLogin.fraSystemPassword.Location = ofrmLogin.fraSqlServer.Location
                        ofrmLogin.LogoPictureBox.Height = ofrmLogin.Height - 10
                    Else
                        ofrmLogin.LogoPictureBox.Hide()
                        ' Without a logo, the password frame takes the logo's position and the
                        ' form narrows to the frame width plus 20.
                        ofrmLogin.fraSystemPassword.Location = ofrmLogin.LogoPictureBox.Location
                        ofrmLogin.Width = ofrmLogin.fraSystemPassword.Width + 20
                    End If

                    ' change login form height
                    ofrmLogin.Height = 240

                    'put the cursor in the UserId textbox
                    ofrmLogin.txtUserId.Focus()

                Case mCommonGlobals.DataSourceType.SQLServer
                    'set sqlserver database properties such as servername and database name
                    moDatabase.DatabaseName = DataBase.DatabaseName

                    'show SqlServer frame
                    ofrmLogin.fraSqlServer.Visible = True

                    'set tabindex
                    ofrmLogin.txtServerName.TabIndex = 1
                    ' The SQL Server fields come first in the tab order (server, auth choice, SQL
                    ' user, SQL password), followed by the application login fields.
                    ofrmLogin.optWindowsAuth.TabIndex = 2
                    ofrmLogin.optSqlAuth.TabIndex = 3
                    ofrmLogin.txtSqlUser.TabIndex = 4
                    ofrmLogin.txtSqlPassword.TabIndex = 5
                    ofrmLogin.txtUserId.TabIndex = 6
                    ofrmLogin.txtPassword.TabIndex = 7
                    ofrmLogin.chkRemPassword.TabIndex = 8
                    ofrmLogin.cmdAccept.TabIndex = 9
                    ofrmLogin.cmdCancel.TabIndex = 10

                    ' change login form size and location
                    If sImagePath <> "" Then
                        imgPic = System.Drawing.Image.FromFile(sImagePath)
                        ofrmLogin.LogoPictureBox.Image = imgPic
                    Else
                        ' Without a logo, the SQL frame moves into the logo's place, the form
                        ' narrows to that frame's width plus 20, and the password frame is aligned
                        ' to its left edge.
                        ofrmLogin.LogoPictureBox.Hide()
                        ofrmLogin.Width = ofrmLogin.fraSqlServer.Width + 20
                        ofrmLogin.fraSqlServer.Location = ofrmLogin.LogoPictureBox.Location
                        ofrmLogin.fraSystemPassword.Left = ofrmLogin.fraSqlServer.Left
                    End If
                    'put the cursor in the Servername textbox
                    ofrmLogin.txtServerName.Focus()
            End Select

            ' Runs after either layout branch because it depends on where the password frame ended
            ' up. The button panel sits 5 pixels below that frame.
            ofrmLogin.pnlLogin.Top = ofrmLogin.fraSystemPassword.Bottom + 5
            ofrmLogin.pnlLogin.Left = ofrmLogin.fraSystemPassword.Left

            ' bConnSuccess becomes False only on a successful login or on cancel. A failed
            ' validation or an empty user id shows the same form instance again.
            Do While (bConnSuccess = True)

                'fill last user entry from config file since this is save here not in the registry
                oConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
                If Not oConfig Is Nothing Then
                    sConfigPath = oConfig.FilePath
                    If System.IO.File.Exists(sConfigPath) Then
                        ' A non-zero And with the ReadOnly attribute means the file is read-only.
                        ' The user is told, and remembered values are not loaded.
                        If Not (System.IO.File.GetAttributes(sConfigPath) And System.IO.FileAttributes.ReadOnly) = 0 Then
                            sMsg = GetLangString(116) & " " & sConfigPath & " " & GetLangString(117)
                            MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                            bLocked = False
                        Else
                            bLocked = True
                        End If
                    Else
                        bLocked = False
                    End If

                    If bLocked Then
                        'get option to remember password
                        sRemPassword = ""
                        ' bSuccess is then replaced by the string test, so a missing key or a
                        ' stored "False" skips all prefilling.
                        ReadFromConfig(msKeyRememberPassword, sRemPassword, bSuccess)
                        If sRemPassword = "True" Then
                            bSuccess = True
                        Else
                            bSuccess = False
                        End If

                        If bSuccess Then
                            ofrmLogin.chkRemPassword.Checked = True

                            sRemPassword = ""
                            ' Server and authentication values are only stored for SQL Server, so
                            ' only then are they read back.
                            If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                ReadFromConfig(msKeyServerName, sRemPassword)
                                If sRemPassword <> "" Then
                                    ofrmLogin.txtServerName.Text = sRemPassword
                                End If
                                sRemPassword = ""
                                ' Reset first so a missing WinAuth key falls through to the SQL
                                ' authentication branch.
                                bSuccess = False
                                ReadFromConfig(msKeyWindowsAuth, sRemPassword, bSuccess)
                                If bSuccess AndAlso sRemPassword = "True" Then
                                    ofrmLogin.optWindowsAuth.Checked = True
                                Else
                                    ' For SQL authentication, the stored SQL user and the decoded
                                    ' SQL password are filled in.
                                    ofrmLogin.optSqlAuth.Checked = True
                                    sRemPassword = ""
                                    ReadFromConfig(msKeySQLUserId, sRemPassword)
                                    ofrmLogin.txtSqlUser.Text = sRemPassword
                                    sRemPassword = ""
                                    ReadFromConfig(msKeySQLPassword, sRemPassword)
                                    sDecryptPassword = sRemPassword
                                    ' Decodes in place, and a blank stored value stays blank.
                                    Call DecryptPassword(sDecryptPassword)
                                    ofrmLogin.txtSqlPassword.Text = sDecryptPassword
                                    sDecryptPassword = ""
                                End If
                            End If

                            sRemPassword = ""
                            ReadFromConfig(msKeyAppUserId, sRemPassword)
                            ofrmLogin.txtUserId.Text = sRemPassword
                            ' The form property is set as well as the text box, because after the
                            ' dialog the loop reads the UserId and Password properties, not the
                            ' text boxes.
                            ofrmLogin.UserId = sRemPassword


                            sRemPassword = ""
                            ReadFromConfig(msKeyAppPassword, sRemPassword)
                            sDecryptPassword = sRemPassword
                            Call DecryptPassword(sDecryptPassword)
                            ofrmLogin.txtPassword.Text = sDecryptPassword
                            ofrmLogin.Password = sDecryptPassword


                            sRemPassword = ""
                            sDecryptPassword = ""
                        End If
                    End If
                End If

                ' When the form reports no remember state, every field is cleared and the stored
                ' application user id and password are blanked, on each pass of the loop.
                If ofrmLogin.RememberPassword Then
                    'nothing to do
                Else
                    ofrmLogin.txtServerName.Text = ""

                    ofrmLogin.optSqlAuth.Checked = False
                    ofrmLogin.optWindowsAuth.Checked = False

                    ofrmLogin.txtSqlUser.Text = ""
                    ofrmLogin.txtSqlPassword.Text = ""

                    ofrmLogin.txtUserId.Text = ""
                    ofrmLogin.txtPassword.Text = ""

                    ofrmLogin.chkRemPassword.Checked = False
                    ofrmLogin.RememberPassword = False

                    'store user info
                    WriteSettingToConfig(msKeyAppPassword, "")
                    WriteSettingToConfig(msKeyAppUserId, "")
                    ' The Boolean is written as the text "True" or "False", which is the form the
                    ' read side compares against.
                    WriteSettingToConfig(msKeyRememberPassword, mbRememberpassword)
                End If

                ' Blocks until the form closes. Everything below reads what the user left in the
                ' form.
                ofrmLogin.ShowDialog()
                ' SQL Server connection settings are copied into moDatabase before the cancel
                ' check, so they are applied even when the user cancels.
                If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                    moDatabase.DatabaseServer = ofrmLogin.txtServerName.Text
                    If ofrmLogin.optWindowsAuth.Checked Then
                        moDatabase.TrustedConnection = True
                    Else
                        moDatabase.TrustedConnection = False
                        ' A blank SQL user leaves the previous SQLLoginId in place, but the SQL
                        ' password is always overwritten.
                        If Not (ofrmLogin.txtSqlUser.Text = "") Then
                            moDatabase.SQLLoginId = ofrmLogin.txtSqlUser.Text
                        End If
                        sPassword = ofrmLogin.txtSqlPassword.Text
                        moDatabase.SQLPassword = sPassword
                        msSqlUserId = ofrmLogin.txtSqlUser.Text
                        msSqlPassword = sPassword
                    End If
                End If

                If ofrmLogin.CancelSelected = False Then
                    ' With an empty user id nothing is attempted and bConnSuccess stays True, so
                    ' the dialog is shown again without a message.
                    If Not ofrmLogin.UserId = "" Then
                        ' Retrieve user id from the login form object
                        msUserId = ofrmLogin.UserId
                        msPassword = ofrmLogin.Password
                        'set userid and password
                        moDatabase.LoginId = msUserId
                        moDatabase.Password = msPassword
                        If ofrmLogin.chkRemPassword.Checked Then
                            mbRememberpassword = True
                        Else
                            mbRememberpassword = False
                        End If
                        ' Validates msUserId/msPassword against the Users table. Entries are
                        ' persisted only when this returns True.
                        bResult = LoginInToSystem()
                        If bResult = True Then
                            If mbRememberpassword = True Then
                                If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                    WriteSettingToConfig(msKeyServerName, ofrmLogin.txtServerName.Text)
                                    If ofrmLogin.optWindowsAuth.Checked Then
                                        WriteSettingToConfig(msKeyWindowsAuth, True)
                                    Else
                                        WriteSettingToConfig(msKeyWindowsAuth, False)
                                        WriteSettingToConfig(msKeySqlServerAuth, True)
                                        WriteSettingToConfig(msKeySQLUserId, msSqlUserId)
                                        ' sUserMsg is reused as a scratch copy, so the field keeps
                                        ' the plain password while the encoded form goes to the
                                        ' config.
                                        sUserMsg = msSqlPassword
                                        Call EncryptPassword(sUserMsg)
                                        WriteSettingToConfig(msKeySQLPassword, sUserMsg)
                                    End If
                                End If
                                WriteSettingToConfig(msKeyAppUserId, msUserId)
                                sUserMsg = msPassword
                                Call EncryptPassword(sUserMsg)
                                WriteSettingToConfig(msKeyAppPassword, sUserMsg)
                                WriteSettingToConfig(msKeyRememberPassword, mbRememberpassword)
                            Else
                                ' Even without remember, the unchecked state is saved, so the next
                                ' run does not prefill.
                                WriteSettingToConfig(msKeyRememberPassword, mbRememberpassword)
                            End If
                            ' A successful login ends the loop.
                            bConnSuccess = False ' cursory login validation
                        Else
                            ' Falls back to GetLangString(64) when ValidateUser left no message of
                            ' its own.
                            If msErrorMsg = "" Then
                                msErrorMsg = GetLangString(64)
                            End If
                            Call DisplayErrMsg(msErrorMsg)
                            bConnSuccess = True
                        End If
                    End If

                Else
                    'if user hits cancel, stop immediately
                    bConnSuccess = False
                    ' Cancel ends the loop with bResult unchanged, which is False unless an
                    ' earlier pass succeeded.
                    ofrmLogin.CancelSelected = True
                End If
            Loop

            ' Dispose form if not needed anymore.
            ofrmLogin = Nothing
            ' The form is closed and disposed once the loop ends. The logo image is disposed
            ' separately afterwards.
            oLogin.Close()
            oLogin.Dispose()
            oLogin = Nothing
            If Not imgPic Is Nothing Then
                imgPic.Dispose()
                imgPic = Nothing
            End If

            'throw the bResult value it has
            ShowLogin = bResult
        Catch ex As Exception
            'msg display
            bConnSuccess = False
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' An empty user id returns False without touching the database.
    ''' </summary>
    Public Function LoginInToSystem() As Boolean
        Dim bResult As Boolean = False 'result to be returned to the calling function
        Try
            'only validate if user id has been set for the system
            If Not (msUserId = "") Then
                bResult = ValidateUser()
            End If
            'throw the bResult value it has
            LoginInToSystem = bResult
        Catch ex As Exception
            'return false if error occured
            bResult = False
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Compares sOldPassword, case-insensitively, with the decoded stored password of sUserId, and
    ''' stores sNewPassword encoded only when they match. A mismatch returns False with no message.
    ''' </summary>
    Public Function ModifyPassword(ByVal sUserId As String, ByVal sOldPassword As String, ByVal sNewPassword As String) As Boolean
        Dim bResult As Boolean 'result to be returned to the calling function
        Dim sExistingPassword As String
        Dim bResultUpd As Boolean
        Try
            'intialize to false
            bResult = False
            'get the password of the user to be modify
            sExistingPassword = GetExistingPassword(sUserId)
            'decrypt it
            DecryptPassword(sExistingPassword)
            'compare the old password
            If StrComp(sExistingPassword, sOldPassword, CompareMethod.Text) = 0 Then
                'update the new password
                bResultUpd = UpdateUserIdWithNewPassword(sUserId, sNewPassword)
                ' The update counts as successful once the statement runs without an exception;
                ' the number of affected rows is not checked.
                If bResultUpd = True Then
                    'if everything checks out then go ahead and modify the password
                    bResult = True
                    msErrorMsg = GetLangString(65)    'successful update
                    'display errors and message
                    Call DisplayErrMsg(msErrorMsg)
                End If
            End If
            'throw the bResult value it has
            ModifyPassword = bResult
        Catch ex As Exception
            'return false if error occured
            bResult = False
            ModifyPassword = bResult
            'feed error into the error object
            moException.ShowMessage = True
            ' On an exception, its message becomes msErrorMsg and is shown before being passed to
            ' moException.
            msErrorMsg = ex.Message
            'display errors and message
            Call DisplayErrMsg(msErrorMsg)
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Checks msUserId/msPassword against Users. With a password, it matches the encoded password
    ''' in SQL. With an empty password, it reads the stored password and requires it to be blank.
    ''' </summary>
    Private Function ValidateUser() As Boolean
        Dim bResult As Boolean 'result to be returned to the calling function
        Dim bConnOpen As Boolean 'set to true if a connection is already open
        Dim moTempDataSet As DataSet = Nothing 'used to hold the returned rows
        Dim iUsersRecords As Integer 'total number of users present in the table
        Dim sSelectStmt As String 'select statement
        Dim sEncPwd As String 'used to encrypt the password
        Dim sUserId As String
        Dim sPassword As String
        Try
            'intialize to false
            bResult = False
            bConnOpen = False

            'if password is ""
            If msPassword <> "" Then
                'sent the pwd for encryption before validation start
                sEncPwd = msPassword
                EncryptPassword(sEncPwd)
                ' Single quotes are doubled in both values. The encoded text is compared with the
                ' stored encoded text, for example "ab" is looked up as "1176#1067".
                sSelectStmt = "SELECT UserId FROM Users WHERE UserId='" & Replace(msUserId, "'", "''") & "' AND Password='" & Replace(sEncPwd, "'", "''") & "'"
            Else
                ' An empty password cannot be encoded (EncryptPassword leaves it blank), so the
                ' stored password is fetched and compared below instead.
                sSelectStmt = "SELECT UserId,Password FROM Users WHERE UserId='" & Replace(msUserId, "'", "''") & "'"
            End If

            'no records by default
            iUsersRecords = 0

            ' If the connection cannot open, moDatabase's own error text is kept, and
            ' iUsersRecords stays 0 so the check fails.
            If SetConnection() = True Then
                bConnOpen = True
                moTempDataSet = New DataSet
                moTempDataSet = moDatabase.GetDataSet(sSelectStmt, msTableName)
                ' A Nothing DataSet sets message 129 and leaves the row count at 0.
                If moTempDataSet Is Nothing Then
                    msErrorMsg = GetLangString(129)
                Else
                    iUsersRecords = moTempDataSet.Tables(msTableName).Rows.Count
                End If
            Else
                'cerate error message
                msErrorMsg = moDatabase.ErrorMsg
            End If

            ' With a password, any returned row means the user id and encoded password both
            ' matched.
            If msPassword <> "" Then
                'if records exists then user and password are present
                If iUsersRecords > 0 Then
                    bResult = True
                    'login successfull
                Else
                    bResult = False
                End If
            Else
                ' The locals start as the current values, are overwritten with column 0 (UserId)
                ' and column 1 (Password) of the first row, and must both equal the fields. For
                ' example, a stored blank password matches, while a stored "1176#1067" does not.
                If msPassword = "" Then
                    'if userid exist but password permission field exists then just retreive sUserPassword since user are trying to modify their password
                    'based on the last screen their permission would nto have changed if they had not successfully logged in so other permissions can be 
                    'retrieve from config or backend
                    sUserId = msUserId
                    sPassword = msPassword
                    Call moGlobalGen.DataSet_GetFieldValue(sUserId, moTempDataSet, 0, 0)
                    Call moGlobalGen.DataSet_GetFieldValue(sPassword, moTempDataSet, 0, 1)

                    If msUserId = sUserId And msPassword = sPassword Then
                        bResult = True
                    Else
                        bResult = False
                    End If
                End If

                ' Closes here for the empty-password path and resets the flag, so the shared close
                ' below does not run a second time.
                If bConnOpen = True Then
                    moDatabase.CloseConnection()
                    bConnOpen = False
                End If
            End If

            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If

            'throw the bResult value it has
            ValidateUser = bResult
        Catch ex As Exception
            'return false if error occured
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            bResult = False
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        Finally
            ' Assigning in Finally makes the exception path return bResult, which the Catch has
            ' set to False.
            ValidateUser = bResult
        End Try
    End Function

    ''' <summary>
    ''' Replaces sPassword with one number per character, taken from last to first and separated by
    ''' '#'. Each number is the character code times (10 + its 1-based position). Example: "ab"
    ''' becomes 98*12 and 97*11, giving "1176#1067".
    ''' </summary>
    Public Sub EncryptPassword(ByRef sPassword As String)
        Dim iPwdLen As Integer
        Dim i As Integer
        Dim sEncPwd As String
        Try

            sEncPwd = ""
            ' Blank or whitespace-only input is left unchanged, and errors leave the argument as
            ' it was.
            If Not Trim(sPassword) = "" Then
                iPwdLen = Len(sPassword)
                For i = 1 To Len(sPassword)
                    ' iPwdLen counts down from the last position, so both the character chosen and
                    ' its multiplier move from the end of the string to the start.
                    sEncPwd = sEncPwd & Asc(Mid$(sPassword, iPwdLen, 1)) * (10 + iPwdLen)
                    If i < Len(sPassword) Then
                        sEncPwd = sEncPwd & "#"
                    End If
                    iPwdLen = iPwdLen - 1
                Next i
                sPassword = sEncPwd
            End If
        Catch ex As Exception
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses EncryptPassword in place. It takes '#' segments from the right, dividing the first
    ''' by 11, the next by 12 and so on. Example: "1176#1067" gives 1067/11=97 "a" then 1176/12=98
    ''' "b", so "ab".
    ''' </summary>
    Public Sub DecryptPassword(ByRef sPassword As String)
        Dim iEndOfPassword As Integer
        Dim iBeginPos As Integer
        Dim iDeclen As Integer
        Dim iCtr As Integer
        Dim sTempPwd As String
        Dim sDecPwd As String
        Dim iDec As Integer
        Try
            'decrypt it to get password sent to user
            If Not Trim(sPassword) = "" Then
                iEndOfPassword = Len(sPassword)
                iBeginPos = 1
                sTempPwd = sPassword
                sDecPwd = ""
                For iDeclen = 1 To Len(sTempPwd)
                    iEndOfPassword = Len(sTempPwd)
                    If iEndOfPassword > 0 Then
                        ' Finds the last '#' within the remaining prefix. The text after it is the
                        ' next segment to divide.
                        iDec = InStrRev(sTempPwd, "#", iEndOfPassword, CompareMethod.Text)
                        If iDec > 0 Then
                            sDecPwd = sDecPwd & Chr((Mid$(sTempPwd, iDec + 1)) / (10 + iBeginPos))
                            iBeginPos = iBeginPos + 1
                            ' Cutting from sPassword is equivalent to cutting from sTempPwd,
                            ' because sTempPwd is always a leading part of sPassword.
                            sTempPwd = Left$(sPassword, iDec - 1)
                        Else
                            ' With no '#' left, the whole remainder is the final segment, and the
                            ' loop ends on the next pass when the length is 0.
                            sDecPwd = sDecPwd & Chr((sTempPwd) / (10 + iBeginPos))
                            sTempPwd = ""
                        End If
                    Else
                        Exit For
                    End If
                Next iDeclen
                'update the temp pwd to the temp password variable
                sPassword = sDecPwd
            End If
        Catch ex As Exception
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, re-validates the current msUserId/msPassword, and then deletes that
    ''' user's row. Returns False on "No", on a failed validation or on an error.
    ''' </summary>
    Public Function DeleteUser() As Boolean
        Dim bConnOpen As Boolean 'set to true if a connection is already open
        Dim bSuccess As Boolean
        Dim sSqlStmt As String 'sql delete statement
        Try
            'intialize to false
            DeleteUser = False
            bConnOpen = False
            bSuccess = False
            'should the user be delete
            msErrorMsg = GetLangString(66) & " " & msUserId
            'display message
            If MsgBox(msErrorMsg, MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                ' ValidateUser opens and closes its own connection, so a second connection is
                ' opened here for the delete.
                If ValidateUser() = True Then
                    If SetConnection() = True Then
                        bConnOpen = True
                        sSqlStmt = "DELETE FROM [USERS] WHERE [UserId]='" & Replace(msUserId, "'", "''") & "'"
                        ' Success is reported once ExecuteQuery returns; the number of deleted
                        ' rows is not checked.
                        moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                        bSuccess = True
                        msErrorMsg = GetLangString(67) & " " & msUserId & " " & GetLangString(68)
                        'display errors and message
                        Call DisplayErrMsg(msErrorMsg)
                    End If
                End If
                If bConnOpen = True Then
                    moDatabase.CloseConnection()
                    bConnOpen = False
                End If
            End If
            DeleteUser = bSuccess
        Catch ex As Exception
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            bSuccess = False
            DeleteUser = bSuccess
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens moDatabase's connection, recreating moDatabase first if it was set to Nothing. The
    ''' result is assigned in Finally, so an exception returns False.
    ''' </summary>
    Private Function SetConnection() As Boolean
        Dim bResult As Boolean
        Try
            'initialize to false
            bResult = False
            If moDatabase Is Nothing Then
                moDatabase = New cDatabase
            End If
            If moDatabase.OpenConnection = True Then
                bResult = True
            Else
                bResult = False
            End If
        Catch ex As Exception
            If bResult = True Then
                moDatabase.CloseConnection()
            End If
            bResult = False
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            'throw the return to the function
            SetConnection = bResult
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new Users row from msUserId, the encoded msPassword and msUserPermissions. It
    ''' shows message 69 and returns True once the insert runs, and does nothing when the user id is
    ''' empty.
    ''' </summary>
    Public Function SavaUser() As Boolean
        Dim bConnOpen As Boolean 'set to true if a connection is already open
        Dim bSuccess As Boolean
        Dim sSqlStmt As String 'sql insert statement
        Dim sEncPwd As String 'used to encrypt the password
        Try
            'intialize to false
            SavaUser = False
            bConnOpen = False
            bSuccess = False
            'sent the pwd for encryption before save start
            sEncPwd = msPassword
            Call EncryptPassword(sEncPwd)
            'first validate if the user exists
            If Not msUserId = "" Then
                ' An INSERT with no column list needs Users to have exactly these three columns,
                ' in the order user id, password, permissions.
                sSqlStmt = "INSERT INTO [Users] VALUES(" & "'" & Replace(msUserId, "'", "''") & "'" & "," & "'" & Replace(sEncPwd, "'", "''") & "'" & "," & "'" & Replace(msUserPermissions, "'", "''") & "'" & ")"
                If SetConnection() = True Then
                    bConnOpen = True
                    moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                    bSuccess = True
                    msErrorMsg = GetLangString(69)
                    'display errors and message
                    Call DisplayErrMsg(msErrorMsg)
                End If
            End If
            'if connection open then close it
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            SavaUser = bSuccess
        Catch ex As Exception
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            bSuccess = False
            SavaUser = bSuccess
            'feed error into the error object
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored, still encoded password for sUserId. It returns "" when the connection
    ''' fails or an exception occurs, because the return value is set to "" first.
    ''' </summary>
    Public Function GetExistingPassword(ByVal sUserId As String) As String
        Dim bConnOpen As Boolean
        Dim sSelectStmt As String
        Dim moTempDataSet As DataSet
        Dim sPassword As String 'password read from the table
        Try
            'initialize to nothing
            GetExistingPassword = ""
            bConnOpen = False
            sPassword = ""
            sSelectStmt = "SELECT Password FROM Users WHERE UserId='" & Replace(sUserId, "'", "''") & "'"
            If SetConnection() = True Then
                'set connection to open
                bConnOpen = True
                moTempDataSet = New DataSet
                'retrieve password of the user
                moTempDataSet = moDatabase.GetDataSet(sSelectStmt, msTableName)
                ' Reads row 0, column 0 of the result into sPassword.
                Call moGlobalGen.DataSet_GetFieldValue(sPassword, moTempDataSet, 0, 0)
            End If
            'if connection open then close it
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            'throw it to UI
            GetExistingPassword = sPassword
        Catch ex As Exception
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            sPassword = ""
            moException.ShowMessage = True
            'send the exception to be logged
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Encodes sNewPassword and writes it over the Password of sUserId. Returns True once the
    ''' update statement runs.
    ''' </summary>
    Private Function UpdateUserIdWithNewPassword(ByVal sUserId As String, ByVal sNewPassword As String) As Boolean
        Dim bResult As Boolean 'result to be returned to the calling function
        Dim bConnOpen As Boolean 'set to true if a connection is already open
        Dim sSqlStmt As String 'sql update statement
        Try
            'intialize to false
            bResult = False
            bConnOpen = False
            'sent the pwd for encryption before save start
            EncryptPassword(sNewPassword)
            sSqlStmt = "UPDATE [Users] SET [Password]='" & Replace(sNewPassword, "'", "''") & "' WHERE [UserId]='" & Replace(sUserId, "'", "''") & "'"
            If SetConnection() = True Then
                bConnOpen = True
                moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                bResult = True
            End If
            'if connection open then close it
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            'throw the function
            UpdateUserIdWithNewPassword = bResult
        Catch ex As Exception
            If bConnOpen = True Then
                moDatabase.CloseConnection()
                bConnOpen = False
            End If
            bResult = False
            UpdateUserIdWithNewPassword = bResult
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces one appSettings key in the exe config and saves it. The return value reflects only
    ''' the read-only check, or False if saving throws.
    ''' </summary>
    Private Function WriteSettingToConfig(ByVal sKey As String, ByVal sValue As String) As Boolean
        Dim oConfig As System.Configuration.Configuration
        Dim bConfigWritable As Boolean = False
        Dim sMsg As String = ""
        Dim sConfig As String = ""
        Dim oError As New cException
        Try
            oConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            If Not oConfig Is Nothing Then
                sConfig = oConfig.FilePath
                bConfigWritable = False
                If System.IO.File.Exists(sConfig) Then
                    ' A read-only file triggers the message. The Remove/Add/Save below still run,
                    ' and a failed save lands in the Catch.
                    If Not (System.IO.File.GetAttributes(sConfig) And System.IO.FileAttributes.ReadOnly) = 0 Then
                        sMsg = GetLangString(116) & " " & sConfig & " " & GetLangString(117)
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                        bConfigWritable = False
                    Else
                        bConfigWritable = True
                    End If
                End If
                ' Removing first leaves the key with only sValue after the Add.
                oConfig.AppSettings.Settings.Remove(sKey)
                oConfig.AppSettings.Settings.Add(sKey, sValue)
                oConfig.Save()
            Else
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If

        Catch ex As Exception
            bConfigWritable = False
            oError.WriteToLog = True
            oError.ShowMessage = True
            oError.HandleException(ex)
        Finally
            oConfig = Nothing
            oError = Nothing
            WriteSettingToConfig = bConfigWritable
        End Try
    End Function

    ''' <summary>
    ''' Reads one appSettings value into sValue ("" when absent) and sets bValue to whether the key
    ''' was found.
    ''' </summary>
    Private Sub ReadFromConfig(ByVal sKey As String, ByRef sValue As String, Optional ByRef bValue As Boolean = False)
        Dim oConfig As System.Configuration.Configuration
        Dim skeys() As String
        Dim sMsg As String = ""
        Dim oError As New cException
        Try
            oError.WriteToLog = True
            oError.ShowMessage = True
            ' Cleared first, so callers see "" for a missing key or a failed read.
            sValue = ""
            oConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
            If Not oConfig Is Nothing Then
                skeys = oConfig.AppSettings.Settings.AllKeys
                ' With no keys at all, bValue keeps whatever the caller passed in.
                If skeys.Length > 0 Then
                    Array.Sort(skeys)
                    ' The copied key array is sorted so BinarySearch can find the key. Both calls
                    ' use the same default string comparer.
                    If Array.BinarySearch(skeys, sKey) >= 0 Then
                        ' Appending "" turns a Nothing value into an empty string.
                        sValue = oConfig.AppSettings.Settings(sKey).Value & ""
                        bValue = True
                    Else
                        bValue = False
                    End If
                End If
            Else
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If
        Catch ex As Exception
            oError.HandleException(ex)
        Finally
            oConfig = Nothing
            oError = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shared message display for the result and error texts of the public methods.
    ''' </summary>
    Private Sub DisplayErrMsg(ByVal sMsg As String)
        'display messages on the screen
        MsgBox(sMsg)
    End Sub

End Class
