Option Explicit On

Imports PriroZo
Imports LanriVex
Imports System.Windows.Forms.Keys
Imports TalriLio.mGlobal

Public Class frmInputbox

#Region "Class Level Declarations"
    ''' <summary>
    ''' The three helper objects are created in Load and released in FormClosing. Between those two
    ''' events they stay alive while the form is only hidden.
    ''' </summary>
    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private mocUser As cUser = Nothing
    Private msErrorMsg As String
    ''' <summary>
    ''' Holds the typed password. OK and Enter fill it, and Cancel empties it.
    ''' </summary>
    Private msPassword As String
    Private lblPromptString As String
    Private msTitle As String
    ''' <summary>
    ''' Set only for Escape in ProcessDialogKey. The Finally block there then closes the form, and
    ''' FormClosing resets the flag.
    ''' </summary>
    Private mbESCPressedOnGrid As Boolean = False
    ''' <summary>
    ''' Ok only after a password matched an account of type "A". Otherwise Cancel, or the default
    ''' value if no button has set it yet.
    ''' </summary>
    Private moDialogResult As Microsoft.VisualBasic.MsgBoxResult
#End Region

#Region "Class Level Properties"
    Public ReadOnly Property Password() As String
        Get
            Return msPassword
        End Get
    End Property

    Public ReadOnly Property MsgDialogResult() As Microsoft.VisualBasic.MsgBoxResult
        Get
            Return moDialogResult
        End Get
    End Property

    Public WriteOnly Property PromptString() As String
        Set(ByVal Value As String)
            lblPromptString = Value
        End Set
    End Property

    Public WriteOnly Property Title() As String
        Set(ByVal Value As String)
            msTitle = Value
        End Set
    End Property
#End Region

    Private Sub InitializeCommonObjects()
        moexception = New cException

        moGlobalGen = New cGlobalGen

        mocUser = New cUser
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' Both branches let the base class handle the key first. Finally runs after the return
            ' value is computed, so the Escape close happens after that default processing. If an
            ' exception is caught, the function returns False.
            If keyData = Keys.Escape Then
                mbESCPressedOnGrid = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnGrid = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            If mbESCPressedOnGrid = True Then
                If keyData = Keys.Escape Then
                    ' Close raises FormClosing, which releases the helper objects. Hide, used
                    ' elsewhere, does not.
                    Me.Close()
                End If
            End If
        End Try
    End Function

    Private Sub frmInputbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            LoadLanguageSettings()
            ' OK stays disabled until the password box gets text.
            btnOk.Enabled = False
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Function GetValidPassword() As Boolean
        Dim bValidPass As Boolean = False
        Dim i As Integer
        Dim iNoOfUsers As Integer
        Dim bOk As Boolean = False
        Dim sPass As String = ""
        Dim oLocaltxtBox As TextBox = Nothing
        Dim sDBPassword As String = ""
        Try

            oLocaltxtBox = New TextBox
            msPassword = txtPassword.Text
            ' Passing True to GetUsers loads the user list. If that call reports failure, the
            ' method returns False without comparing anything.
            bOk = mocUser.GetUsers(True)
            If bOk = True Then
                iNoOfUsers = mocUser.NoOfUsers

                For i = 0 To iNoOfUsers - 1
                    ' Only users whose trimmed type is "A" are compared. For types U, A, A,
                    ' indexes 1 and 2 are checked.
                    If mocUser.UserType(i).Trim = "A" Then
                        sPass = Me.mocUser.UserPassword(i)
                        ' Each stored password is placed in a throwaway TextBox with PasswordChar
                        ' 0 and read back from Text before comparing.
                        oLocaltxtBox.Text = sPass
                        oLocaltxtBox.PasswordChar = Convert.ToChar(0)
                        sDBPassword = oLocaltxtBox.Text
                        ' The loop stops at the first match. Without a match, sDBPassword keeps
                        ' the last "A" user's password, so the check below fails.
                        If msPassword = sDBPassword Then Exit For
                    End If
                Next i
                If msPassword = sDBPassword Then
                    bValidPass = True
                Else
                    bValidPass = False
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)

        Finally
            oLocaltxtBox = Nothing
            ' Assigned in Finally, so a caught exception still returns the default False.
            GetValidPassword = bValidPass
        End Try
    End Function


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click


        Try
            If GetValidPassword() Then
                moDialogResult = Microsoft.VisualBasic.MsgBoxResult.Ok
                ' Hide keeps the form alive, so the caller can read Password and MsgDialogResult
                ' afterward.
                Me.Hide()
            Else
                ' The message shows language string 154 with the global title. The form then hides
                ' with Cancel.
                MsgBox(GetLangString(154), Microsoft.VisualBasic.MsgBoxStyle.Critical, gsMessageBox_Title)
                moDialogResult = Microsoft.VisualBasic.MsgBoxResult.Cancel
                Me.Hide()
            End If
        Catch ex As Exception
            moexception.HandleException(ex)

        Finally

        End Try
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Copies the text, then runs the same validation as the OK button.
            msPassword = txtPassword.Text
            Call Me.btnOk_Click(sender, e)
        End If
    End Sub

    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocUser = Nothing
    End Sub

    Private Sub frmInputbox_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            mbESCPressedOnGrid = False
            DestroyCommonObjects()
        Catch ex As Exception
            moexception.HandleException(ex)

        Finally
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            msPassword = ""
            ' Clears the password and records Cancel for callers reading MsgDialogResult.
            moDialogResult = Microsoft.VisualBasic.MsgBoxResult.Cancel

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        Try
            ' Unlike the other input dialog, a whitespace-only password enables OK.
            If txtPassword.Text = "" Then
                btnOk.Enabled = False
            Else
                btnOk.Enabled = True
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadLanguageSettings()
        Try
            ' The window title and the password label share language string 40.
            Me.Text = GetLangString(40)
            lblPassword.Text = GetLangString(40)
            btnOk.Text = GetLangString(913)
            btnCancel.Text = GetLangString(914)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
