''' <summary>
''' A modal login dialog that collects a user id and password and reports, through its properties,
''' whether the user accepted or cancelled. Accept stores the typed values and sets DialogResult OK.
''' Cancel, Escape and a user-initiated close all set the shared CancelSelected flag, which the
''' caller reads together with UserId, Password and RememberPassword. RememberPassword follows the
''' checkbox, and the authentication option buttons enable or disable the user-info frame.
''' </summary>
Public Class frmLogin
    Private msCaption As String
    Private msImagePath As String
    Private msUserId As String
    Private msPassword As String
    Private mbCancelSelected As Boolean
    Private moGlobalGen As New PriroZo.cGlobalGen
    Private mbRememberPassword As Boolean

    Friend Property Caption() As String
        Get
            Return msCaption
        End Get
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property

    Friend Property ImagePath() As String
        Get
            Return msImagePath
        End Get
        Set(ByVal Value As String)
            msImagePath = Value
        End Set
    End Property

    Friend Property UserId() As String
        Get
            Return msUserId
        End Get
        Set(ByVal Value As String)
            msUserId = Value
        End Set
    End Property

    Friend Property Password() As String
        Get
            Return msPassword
        End Get
        Set(ByVal Value As String)
            msPassword = Value
        End Set
    End Property

    Friend Property CancelSelected() As Boolean
        Get
            Return mbCancelSelected
        End Get
        Set(ByVal Value As Boolean)
            mbCancelSelected = Value
        End Set
    End Property

    Public Property RememberPassword() As Boolean
        Get
            Return mbRememberPassword
        End Get
        Set(ByVal Value As Boolean)
            mbRememberPassword = Value
        End Set
    End Property

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' Trim only governs the check, so an id of just spaces is rejected with a message, and the
        ' dialog stays open.
        If Trim(txtUserId.Text) = "" Then
            MsgBox(GetLangString(70))
        Else
            ' The result fields are set before DialogResult ends the modal dialog. The cancel flag
            ' is cleared after it: under Mono FormClosing runs within it, as a user's close.
            msuserId = txtUserId.Text
            ' Both values are stored as typed: the user id keeps surrounding spaces, and the
            ' password may be empty.
            msPassword = txtPassword.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            mbCancelSelected = False
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The flag is set before hiding, so the caller sees a cancel however the dialog then ends.
        mbCancelSelected = True
        Me.Hide()
    End Sub

    Private Sub LoadFormLang()
        ' Captions and tooltips come from language string indexes, and a new ToolTip object is
        ' made on each call.
        Dim ctlToolTip As New ToolTip

        lblUserName.Text = GetLangString(127)
        lblPassword.Text = GetLangString(63)
        ctlToolTip.SetToolTip(cmdAccept, GetLangString(25))
        ctlToolTip.SetToolTip(cmdCancel, GetLangString(26))
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user-initiated close, such as the title-bar button, counts as a cancel. Other
        ' close reasons leave the flag as the buttons set it.
        If e.CloseReason = CloseReason.UserClosing Then
            mbCancelSelected = True
        End If
        moGlobalGen = Nothing
    End Sub

    Private Sub frmLogin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' The flag is set before DialogResult ends the dialog, so the FormClosing handler that
            ' then runs cannot leave it unset.
            mbCancelSelected = True
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFormLang()


        ' A separate cGlobalGen instance, not the field, applies the language font to every
        ' control after the captions are set.
        With New PriroZo.cGlobalGen
            .SetFontForAllControls(Me, cLangInitialize.FontName, cLangInitialize.FontCharSet, cLangInitialize.FontSize)
        End With
    End Sub

    Private Sub optSqlAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSqlAuth.Click


        ' User credentials are editable only under SQL authentication. This handler uses Click,
        ' while Windows authentication disables the frame through CheckedChanged.
        If optSqlAuth.Checked Then
            fraUserInfo.Enabled = True
        Else
            fraUserInfo.Enabled = False
        End If

    End Sub

    Private Sub optWindowsAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWindowsAuth.CheckedChanged
        fraUserInfo.Enabled = False
    End Sub

    Private Sub txtPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Enter
        ' RememberPassword is refreshed from the checkbox when either password box gains focus or
        ' the box changes, so a value the caller set before showing the form can be overwritten.
        If chkRemPassword.Checked Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub

    Private Sub txtSqlPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSqlPassword.Enter
        If chkRemPassword.Checked Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub
    Private Sub chkRemPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemPassword.CheckedChanged
        If chkRemPassword.Checked Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub
End Class
