' A dialog that either adds a new user or changes the password of an existing one. The mode
' depends on whether UserName was set before the form loads. On Load, edit mode fills in and locks
' the name box, and the TextChanged handlers then enable the password boxes and Accept in turn and
' raise a pending-changes flag. Accept, and a Yes answer in FormClosing, both run
' ValidateControls, which checks that the passwords match, reloads the user list through the cUser
' given in UserDetails, adds or updates the entry and saves it. On success SaveDetails sets
' DialogResult OK and copies the name and password back for the caller.
Imports System.ComponentModel
Imports LanriVex
Imports PriroZo


Public Class frmAddUser

#Region "Variable Declarations"
    ''' <summary>
    ''' Created on Load by InitializeCommonObjects and cleared by DestroyCommonObjects once a close
    ''' is allowed to go ahead.
    ''' </summary>
    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private mofrmUsers As frmUsers = Nothing
    Private msErrorMsg As String
    ''' <summary>
    ''' Raised by edits in any of the three text boxes. Cleared after a successful save or a No
    ''' answer. FormClosing offers to save only while it is True.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    Private mbESCPressedOnGrid As Boolean = False

    ''' <summary>
    ''' Also acts as the mode switch: a non-empty value before Load puts the form in edit mode.
    ''' After a successful save it holds the entered name, and a failed Accept clears it.
    ''' </summary>
    Private msUserName As String = ""
    Private msPassword As String = ""

    ''' <summary>
    ''' User list object supplied by the caller through UserDetails. ValidateControls reloads,
    ''' changes and saves it.
    ''' </summary>
    Private moUser As cUser

    ''' <summary>
    ''' True when a UserName was given before Load. The name box is then locked, and validation
    ''' updates the password of the matching entry instead of adding a new one.
    ''' </summary>
    Private mbEditMode As Boolean = False
    Private mbNewUser As Boolean = False 'flag to indicate whether a new user is to be added or an existing user scanned from databases is to be edited

    Private mbCtrlKeyPressed As Boolean = True

    ''' <summary>
    ''' Applied as MaxLength to the text boxes on Load, so typed input stops at 20 characters.
    ''' </summary>
    Private Const msConst_UserNameMaxLen As Integer = 20
    Private Const msConst_PasswordMaxLen As Integer = 20

#End Region


#Region "Initialise & Destroy Routine"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load calls this before its Try block, so that moexception exists before any handler passes
    ''' an exception to it.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moexception = New cException
        moGlobalGen = New cGlobalGen
    End Sub
#End Region
    Public Property UserDetails() As cUser
        Get
            Return moUser
        End Get
        Set(value As cUser)
            moUser = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return msUserName
        End Get
        Set(ByVal value As String)
            msUserName = value
        End Set
    End Property


    Public Property Password() As String
        Get
            Return msPassword
        End Get
        Set(ByVal value As String)
            msPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The password boxes stay disabled until a name exists. The raw text is tested here, so a name
    ''' of spaces still enables them, unlike the trimmed test in txtUserName_TextChanged.
    ''' </summary>
    Private Sub CheckForUserName()
        Try
            If txtUserName.Text = "" Then
                txtPassword.Enabled = False
                txtReEnterPwd.Enabled = False
            Else
                txtPassword.Enabled = True
                txtReEnterPwd.Enabled = True
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub frmAddUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitializeCommonObjects()

        Try
            LoadLanguageSettings()

            txtUserName.MaxLength = msConst_UserNameMaxLen
            txtPassword.MaxLength = msConst_PasswordMaxLen
            txtReEnterPwd.MaxLength = msConst_PasswordMaxLen

            ' An empty name means add mode, with the password boxes disabled. Otherwise the
            ' supplied name and password are shown, the name is locked, and the re-entry box is
            ' prefilled so that the two boxes match.
            If msUserName = "" Then
                mbEditMode = False

                CheckForUserName()

            Else
                mbEditMode = True

                txtUserName.Text = msUserName
                txtUserName.Enabled = False

                txtPassword.Text = msPassword
                txtReEnterPwd.Text = msPassword

            End If

            ' Setting the texts above fires the TextChanged handlers, which enable Accept and
            ' raise mbHasChanges. Both are reset here so that an unedited form does not count as
            ' changed.
            btnAccept.Enabled = False
            mbHasChanges = False
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the OemQuotes key with or without Shift, and the minus (main and keypad) and comma
    ''' keys without Shift. Pasted text is still checked by TextChanged, but only for apostrophes
    ''' and hyphens.
    ''' </summary>
    Private Sub txtUserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUserName.KeyDown
        If e.Shift Then
            If e.KeyCode = Keys.OemQuotes Then e.SuppressKeyPress = True : Exit Sub
        Else
            If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then e.SuppressKeyPress = True : Exit Sub
            If e.KeyCode = Keys.Oemcomma Then e.SuppressKeyPress = True : Exit Sub
            If e.KeyCode = Keys.OemQuotes Then e.SuppressKeyPress = True : Exit Sub
        End If
    End Sub
    Private Sub txtUserName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged
        Dim lbAllowedUserName As Boolean
        lbAllowedUserName = True

        Try
            ' A blank or all-space name disables everything downstream, Accept included.
            If txtUserName.Text.Trim = "" Then
                txtPassword.Enabled = False
                txtReEnterPwd.Enabled = False
                btnAccept.Enabled = False
            Else
                ' Only apostrophes and hyphens are rejected here. The comma is stopped solely at
                ' the keyboard.
                If txtUserName.Text.Contains("'") = True Then
                    lbAllowedUserName = False
                End If

                If lbAllowedUserName = True Then
                    If txtUserName.Text.Contains("-") = True Then
                        lbAllowedUserName = False
                    End If
                End If

                If lbAllowedUserName = True Then
                    mbHasChanges = True

                    txtPassword.Enabled = True
                    txtReEnterPwd.Enabled = True

                    ' Accept needs both password boxes filled. Whether they match is left to
                    ' ValidateControls.
                    If txtPassword.Text <> "" AndAlso txtReEnterPwd.Text <> "" Then
                        btnAccept.Enabled = True
                    Else
                        btnAccept.Enabled = False
                    End If

                Else
                    ' Clearing the text re-enters this handler with an empty name, which also
                    ' disables Accept.
                    MessageBox.Show(GetLangString(853), gsMessageBox_Title)
                    txtUserName.Text = ""
                    txtPassword.Enabled = False
                    txtReEnterPwd.Enabled = False
                End If
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        Try
            mbHasChanges = True

            ' Emptying the password disables the re-entry box but leaves its text and the Accept
            ' state unchanged.
            If txtPassword.Text = "" Then
                txtReEnterPwd.Enabled = False
            Else
                txtReEnterPwd.Enabled = True
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the reason for a False result in msErrorMsg for the caller to show. The result is
    ''' assigned in Finally, so after an exception handled in Catch it returns whatever the flag
    ''' held at that moment.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim lbValidationFlag As Boolean = False
        Dim lnRecsFound As Integer
        Dim lsPassword As String = ""
        Dim lsRePassword As String = ""
        Dim lbPasswordsMatch As Boolean = False

        Try
            lsPassword = txtPassword.Text
            lsRePassword = txtReEnterPwd.Text

            ' Example: "abc" against "abd" fails with message 135 and clears the re-entry box. An
            ' empty password fails with message 136 whatever the re-entry box holds.
            If lsPassword <> "" Then
                If lsPassword = lsRePassword Then
                    lbPasswordsMatch = True
                    lbValidationFlag = True
                Else
                    lbPasswordsMatch = False
                    lbValidationFlag = False
                    msErrorMsg = GetLangString(135)
                    txtReEnterPwd.Text = ""
                    txtReEnterPwd.Focus()
                End If
            Else
                lbPasswordsMatch = False
                lbValidationFlag = False
                msErrorMsg = GetLangString(136)

                txtPassword.Focus()
            End If

            If lbPasswordsMatch Then
                If mbEditMode = False Then
                    If moUser IsNot Nothing Then
                        If txtUserName.Text.Trim <> "" Then
                            ' The list is reloaded before adding, so the new entry goes at index
                            ' NoOfUsers, just past the last loaded user; with 3 users it is
                            ' written at index 3. If AddUser returns False, message 137 is
                            ' reported and focus returns to the name box.
                            If moUser.GetUsers(True) = True Then
                                lnRecsFound = moUser.NoOfUsers
                                If moUser.AddUser(lnRecsFound, txtUserName.Text) = True Then
                                    moUser.UserPassword(lnRecsFound) = txtPassword.Text
                                    ' New users get type "U". Security permissions are written
                                    ' only after the list has saved successfully.
                                    moUser.UserType(lnRecsFound) = "U"
                                    lbValidationFlag = moUser.SaveUsers()

                                    If lbValidationFlag = True Then
                                        SetUserSecurity()
                                    Else
                                        msErrorMsg = GetLangString("Unable to save the user list")
                                    End If

                                Else
                                    lbValidationFlag = False
                                    msErrorMsg = GetLangString(137)
                                    txtUserName.Focus()
                                End If
                            Else
                                lbValidationFlag = False
                                msErrorMsg = GetLangString("Unable to load the user list")
                            End If
                        Else
                            lbValidationFlag = False
                            msErrorMsg = GetLangString("Please Enter UserName")
                            txtUserName.Focus()
                        End If
                    End If
                Else
                    If moUser IsNot Nothing Then
                        If moUser.GetUsers(True) = True Then
                            ' Every entry whose name equals the text exactly, case included, gets
                            ' the new password. If none match, the list is still saved, unchanged.
                            For lnRecsFound = 0 To moUser.NoOfUsers - 1
                                If moUser.UserName(lnRecsFound) = txtUserName.Text Then
                                    moUser.UserPassword(lnRecsFound) = txtPassword.Text
                                End If
                            Next
                            lbValidationFlag = moUser.SaveUsers()
                        Else
                            lbValidationFlag = False
                            msErrorMsg = GetLangString("Unable to load the user list")
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        Finally
            ValidateControls = lbValidationFlag
        End Try
    End Function
    ''' <summary>
    ''' Builds a cUserSecurity sized 100, keyed by the trimmed name, sets each of indices 0 to 99 to
    ''' "4" and saves it. Any exception returns False rather than being reported, and
    ''' ValidateControls does not check the result, so a failure here does not undo the saved user.
    ''' </summary>
    Private Function SetUserSecurity() As Boolean

        Dim UserSec As cUserSecurity = New cUserSecurity(100)
        Dim k As Integer

        Try
            UserSec.UserId = txtUserName.Text.Trim
            'Update form and report permission of the user
            For k = 0 To 99
                UserSec.UserPermissions(k) = "4" 'Always set to 4 for giving access to all forms
            Next
            Return UserSec.SaveUserSecurity()
        Catch ex As Exception
            Return False
        Finally
            UserSec = Nothing
        End Try

    End Function


    Private Sub SaveDetails()
        Try
            ' DialogResult ends the modal dialog without disposing it, so the caller can still read
            ' UserName and Password (under Mono a dialog that only hides leaves its owner disabled).
            Me.DialogResult = Windows.Forms.DialogResult.OK

            txtPassword.PasswordChar = "0"
            ' These copies are what the caller reads back through UserName and Password after the
            ' dialog returns.
            msUserName = txtUserName.Text
            msPassword = txtPassword.Text
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim sTempUserName As String = ""

        Try
            If ValidateControls() = True Then
                ' Cleared first: under Mono FormClosing runs as SaveDetails sets DialogResult.
                mbHasChanges = False
                SaveDetails()
            Else
                ' A failed Accept clears the stored name and password, so even an edit-mode form
                ' holds empty values until a later save succeeds.
                msUserName = ""
                msPassword = ""
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
    End Sub

    ''' <summary>
    ''' With unsaved changes the user is asked whether to save. Yes validates and saves, keeping the
    ''' form open if validation fails; No discards the changes; Cancel keeps the form open.
    ''' </summary>
    Private Sub frmAddUser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim loResult As DialogResult

        Try
            If mbHasChanges = True Then
                loResult = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title)

                If loResult = Windows.Forms.DialogResult.Yes Then
                    If ValidateControls() = True Then
                        SaveDetails()
                        mbHasChanges = False
                        e.Cancel = False
                    Else
                        'Err message here
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf loResult = Windows.Forms.DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If

            ' Runs also when there were no pending changes, so the common objects are released on
            ' every close that is not cancelled.
            If e.Cancel = False Then
                DestroyCommonObjects()
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Sub txtReEnterPwd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReEnterPwd.TextChanged
        Try
            mbHasChanges = True

            ' Accept tracks only whether this box has text. It can be enabled while the password
            ' box is empty, in which case ValidateControls rejects the entry with message 136.
            If txtReEnterPwd.Text = "" Then
                btnAccept.Enabled = False
            Else
                btnAccept.Enabled = True
            End If
        Catch ex As System.Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub txtUserName_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtUserName.Validating

    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadLanguageSettings()
        ' Captions come from numbered language entries through GetLangString. The name group box
        ' and its label share entry 926.
        Try
            Me.Text = GetLangString(1002)
            grpUserName.Text = GetLangString(926)
            lblUserName.Text = GetLangString(926)
            grpSetPassword.Text = GetLangString(1003)
            lblPassword.Text = GetLangString(40)
            lblReEnterPwd.Text = GetLangString(931)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
