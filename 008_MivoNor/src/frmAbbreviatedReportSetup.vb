' Lets the user edit the customer details printed on reports: user name, header, comments, logo
' file path and logo alignment. On load it sets localized captions and tooltips, resets every
' field, and then fills the fields from the shared cReport values when ReadCustomerSettings
' returns True. Accept copies the trimmed inputs back into those shared cReport members and calls
' SaveCustSettings before closing. Close leaves without saving. Each handler passes its exceptions
' to the one cException instance that the constructor creates.
Imports MivoNor.cReport

Public Class frmAbbreviatedReportSetup
    ''' <summary>
    ''' Created in the constructor so that every handler below, including Load, can pass its
    ''' exceptions to it.
    ''' </summary>
    Private moException As PriroZo.cException
    Public Sub New()
        moException = New PriroZo.cException
        InitializeComponent()
    End Sub

    Private Sub frmAbbreviatedReportSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oGetReportSetting As New cReport
        Try
            ' Pressing Esc triggers btnClose, so it closes the form without saving.
            Me.CancelButton = btnClose

            'Caption of Page      'Report Setup
            Me.Text = GetLangString(51)
            SetCaption()


            SetToolTip()
            ' Resetting before the read means that when ReadCustomerSettings returns False, the
            ' form shows empty fields with Left selected.
            ClearAll()

            If oGetReportSetting.ReadCustomerSettings = True Then
                txtUserName.Text = cReport.CustUserName
                txtReportHeader.Text = cReport.CustHeader
                txtComments.Text = cReport.CustComments
                lblCustLogoFileNameDisplay.Text = cReport.CustLogofilePath
                ' Only the exact, case-sensitive strings "Left", "Right" and "Center" match. Any
                ' other value, including "", keeps the Left default set by ClearAll.
                If cReport.CustLogoAlign = "Left" Then
                    optLeft.Checked = True
                ElseIf cReport.CustLogoAlign = "Right" Then
                    optRight.Checked = True
                ElseIf cReport.CustLogoAlign = "Center" Then
                    optCenter.Checked = True
                End If
            End If


            ' The form keeps its own icon unless cReport supplies one.
            If Not cReport.ReportIcon Is Nothing Then
                Me.Icon = cReport.ReportIcon
            End If

        Catch myException As Exception
            moException.HandleException(myException)
        End Try
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click

        ' Only the controls are reset. The stored settings change only when Accept saves.
        ClearAll()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub SetToolTip()
        Dim ToolTip1 As ToolTip = New ToolTip
        Try
            ToolTip1.SetToolTip(btnClearAll, GetLangString(268))
            ToolTip1.SetToolTip(btnAccept, GetLangString(10)) 'save
            ToolTip1.SetToolTip(btnClose, GetLangString(289))
            ToolTip1.SetToolTip(btnCustSelectLogo, GetLangString(290))
        Catch myException As Exception
            moException.HandleException(myException)
        End Try

    End Sub
    ''' <summary>
    ''' The three option buttons are all set explicitly, so Left is the alignment selected after a
    ''' reset.
    ''' </summary>
    Private Sub ClearAll()
        Try
            txtUserName.Text = ""
            txtReportHeader.Text = ""
            txtComments.Text = ""
            lblCustLogoFileNameDisplay.Text = ""
            optLeft.Checked = True
            optRight.Checked = False
            optCenter.Checked = False
        Catch myException As Exception
            moException.HandleException(myException)
        End Try
    End Sub

    Private Sub SetCaption()
        Try
            lblUserName.Text = GetLangString(82)
            lblReportHeader.Text = GetLangString(48)
            lblComments.Text = GetLangString(83)
            lblCustLogoFileName.Text = GetLangString(84)
            lblCustLogoAlignment.Text = GetLangString(85)
            optLeft.Text = GetLangString(32)
            optRight.Text = GetLangString(33)
            optCenter.Text = GetLangString(86)

        Catch myException As Exception
            moException.HandleException(myException)
        End Try
    End Sub

    Private Sub btnCustSelectLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustSelectLogo.Click
        Try
            'Select and open logo file for customization 'Customizing your report
            ' An empty string comes back on cancel or on error, which keeps the displayed path.
            Dim sSelected As String = OpenFileDialogResult()
            If sSelected <> "" Then
                lblCustLogoFileNameDisplay.Text = sSelected
            End If
        Catch myException As Exception
            moException.HandleException(myException)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is not confirmed with OK or when an exception
    ''' is handled.
    ''' </summary>
    Private Function OpenFileDialogResult() As String
        Dim oOpenFileDialog As OpenFileDialog = New OpenFileDialog
        Dim sRet As String = ""
        Try
            Dim sFileName As String = ""
            With oOpenFileDialog
                ' The text before the bar is the localized description, and the pattern after it
                ' limits the listing to .bmp and .jpg files.
                .Filter = GetLangString(347) & "(*.bmp; *.jpg)|*.bmp; *.jpg"
                .Title = GetLangString(346)
                If .ShowDialog() <> DialogResult.OK Then
                    Return ""
                End If
                ' This tests the dialog's option flags, not the file itself. Both flags default to
                ' True on an OpenFileDialog, so the FileName branch normally runs.
                If .CheckPathExists Or .CheckFileExists Then
                    If .FileName <> "" Then
                        sFileName = .FileName
                    Else
                        sFileName = ""
                    End If
                End If
            End With
            oOpenFileDialog = Nothing
            sRet = sFileName
        Catch myException As Exception
            moException.HandleException(myException)
        End Try
        Return sRet
    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Dim oReports As New cReport
        Dim sUserName As String
        Dim sComments As String
        Dim sHeader As String
        Dim sCustomerLogoPath As String
        Dim sLogoAlign As String

        Try
            sUserName = Trim(txtUserName.Text)
            sHeader = Trim(txtReportHeader.Text)
            sComments = Trim(txtComments.Text)
            sCustomerLogoPath = Trim(lblCustLogoFileNameDisplay.Text)
            'Alignment 'Logo Alignment
            sLogoAlign = ""

            ' Left is checked first. If no button is checked, an empty alignment is saved, and
            ' Load later shows it as Left.
            If optLeft.Checked Then
                sLogoAlign = "Left"
            ElseIf optCenter.Checked Then
                sLogoAlign = "Center"
            ElseIf optRight.Checked Then
                sLogoAlign = "Right"
            End If

            ' These shared members are set before SaveCustSettings runs on the new instance, so
            ' they hold the new values even if saving returns False.
            cReport.CustUserName = sUserName
            cReport.CustHeader = sHeader
            cReport.CustComments = sComments
            cReport.CustLogofilePath = sCustomerLogoPath
            cReport.CustLogoAlign = sLogoAlign

            If oReports.SaveCustSettings = True Then


            End If
            ' The form closes whatever SaveCustSettings returns. Only an exception raised earlier
            ' in the block keeps it open.
            Me.Close()
        Catch myException As Exception
            moException.HandleException(myException)
        End Try
    End Sub

  
End Class
