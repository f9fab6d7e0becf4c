''' <summary>
''' The login of Sub main. The user id and password are checked against the Users table through
''' LanriVex.cUser; a login sets the logged-in user and its permissions. Closing the form any other
''' way ends the program.
''' </summary>
Public Class frmLogin

    Private moException As PriroZo.cException = Nothing
    Private mbLoginSuccessfull As Boolean = False

    Friend ReadOnly Property IsLoginSuccessfull() As Boolean
        Get
            Return mbLoginSuccessfull
        End Get
    End Property

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sUserId As String = ""
        moException = New PriroZo.cException
        Try
            Me.Icon = frmMainScreen.Icon
            Me.Text = gsMessageBox_Title & " - " & GetLangString(912)
            lblUserId.Text = GetLangString(140)
            lblPassword.Text = GetLangString(40)
            btnAccept.Text = GetLangString(913)
            btnCancel.Text = GetLangString(914)
            GetKeyValueFromConfig(gsKey_LoggedInUser, sUserId)
            txtUserId.Text = sUserId
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim oUser As New LanriVex.cUser
        Dim iIndex As Integer
        Try
            If oUser.GetUsers(True) Then
                For iIndex = 0 To oUser.NoOfUsers - 1
                    If StrComp(oUser.UserName(iIndex), txtUserId.Text.Trim, CompareMethod.Text) = 0 And oUser.UserPassword(iIndex) = txtPassword.Text Then
                        cInit.CurrentLoggedInUser = oUser.UserName(iIndex)
                        Call GetUserPermissions()
                        SaveKeyToConfig(gsKey_LoggedInUser, cInit.CurrentLoggedInUser)
                        mbLoginSuccessfull = True
                        ' DialogResult hides the modal form without disposing it, so main can still
                        ' read IsLoginSuccessfull from the default instance.
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Exit Sub
                    End If
                Next
            End If
            MessageBox.Show(GetLangString(915), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPassword.Focus()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel, Escape and the title-bar button all end the loop in main.
    ''' </summary>
    Private Sub frmLogin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not mbLoginSuccessfull Then
            gbExitApplication = True
        End If
    End Sub

End Class
