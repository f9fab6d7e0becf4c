''' <summary>
''' Shows the about box with translated version and rights labels and a button that opens the
''' licence dialog. The licence button is disabled when the global exit flag is set. Escape closes
''' the box, except that the first key release after the licence dialog is opened is only used to
''' reset a flag.
''' </summary>
Public Class frmAbout

    Private mbAnotherFormOpen As Boolean = False

    Public Sub New()
        InitializeComponent()
        AddHandler btnViewLicense.Click, AddressOf btnViewLicense_Click
    End Sub
 
    Private Sub frmAbout_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub frmAbout_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' While the flag is set, one KeyUp only clears it, so a key released right after the
        ' licence dialog closes does not also close this form.
        If mbAnotherFormOpen = False Then
            'Esc menu 0201 and 0301 windows 
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Close()
                Case Else
            End Select
        Else
            e.Handled = False
            mbAnotherFormOpen = False
        End If

    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The version text is the translated label, one space and the product version.
        lblVersion.Text = GetLangString(248) + Space(1) + System.Windows.Forms.Application.ProductVersion
        lblRights.Text = GetLangString(565)
        lblRightsReserved.Text = GetLangString(566)
        Me.Text = GetLangString(567)


        If gbExitApplication Then
            btnViewLicense.Enabled = False
        Else
            btnViewLicense.Enabled = True
        End If

        btnViewLicense.Text = GetLangString(626)

    End Sub

    ''' <summary>
    ''' The licence is asked for again before it is shown, so the dialog shows the server's days.
    ''' </summary>
    Private Sub btnViewLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ofrmLicenseInfo As New frmLicenseInfo
        mbAnotherFormOpen = True
        ofrmLicenseInfo.Check_License_on_Server(True)
        ofrmLicenseInfo.SetUp()
        ofrmLicenseInfo.ShowDialog()
    End Sub

End Class
