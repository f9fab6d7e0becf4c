' Lets the user edit the customer details shown on an abbreviated report: a user name, a header,
' comments, a logo file path and the logo's alignment. On load, a cReport instance reads the saved
' customer settings, and the controls are filled from cReport's shared fields. Accept copies the
' trimmed control values back into those shared fields, asks a new instance to save them, and then
' closes the form. Captions and tooltips are looked up by number as language strings. Every
' handler passes any exception to one cException instance instead of letting it escape the form.
Imports System.Data.SqlClient
Imports PriroZo
Imports System.Drawing.Text
Imports System.Net.Mail
Public Class frmAbbreviatedReportSetup

    ''' <summary>
    ''' One handler is shared by all methods of the form, so every caught failure is reported the
    ''' same way.
    ''' </summary>
    Private moException As New PriroZo.cException

    Private Sub frmAbbreviatedReportSetup_Load(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles MyBase.Load
        Dim oReport As cReport

        oReport = New cReport

        Try
            ' Assigning CancelButton makes the Escape key act like a click on Close.
            Me.CancelButton = Me.btnClose

            Me.Text = mGlobal.GetLangString(51)

            SetToolTip()
            SetCaption()
            ' ClearAll runs before the settings are read, so if no settings are read the form
            ' shows empty text and Left alignment.
            ClearAll()

            If oReport.ReadCustomerSettings() = True Then
                txtUserName.Text = cReport.CustUserName
                txtReportHeader.Text = cReport.CustHeader
                txtComments.Text = cReport.CustComments
                lblCustLogoFileNameDisplay.Text = cReport.CustLogofilePath

                ' Matching is exact and case-sensitive, so any stored value other than these three
                ' leaves Left selected from ClearAll.
                If cReport.CustLogoAlign = "Left" Then
                    optLeft.Checked = True
                ElseIf cReport.CustLogoAlign = "Right" Then
                    optRight.Checked = True
                ElseIf cReport.CustLogoAlign = "Center" Then
                    optCenter.Checked = True
                End If
            End If

            ' The form icon is replaced only when cReport holds one; otherwise the designer's icon
            ' stays.
            If cReport.ReportIcon Is Nothing = False Then
                Me.Icon = cReport.ReportIcon
            End If

        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub
    Private Sub btnClearAll_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnClearAll.Click
        ClearAll()
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub SetToolTip()
        ' A new ToolTip component is created on each call, and the form calls this only once, from
        ' Load.
        Dim toolTip As New ToolTip

        Try

            toolTip.SetToolTip(Me.btnClearAll, mGlobal.GetLangString(268))
            toolTip.SetToolTip(Me.btnAccept, mGlobal.GetLangString(10))
            toolTip.SetToolTip(Me.btnClose, mGlobal.GetLangString(289))
            toolTip.SetToolTip(Me.btnCustSelectLogo, mGlobal.GetLangString(290))

        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub
    Private Sub ClearAll()

        Try
            txtUserName.Text = ""
            txtReportHeader.Text = ""
            txtComments.Text = ""
            lblCustLogoFileNameDisplay.Text = ""

            ' Left is the default alignment, and it is also the first branch tested in
            ' btnAccept_Click.
            optLeft.Checked = True
            optRight.Checked = False
            optCenter.Checked = False
        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub
    Private Sub SetCaption()
        Try

            Me.lblUserName.Text = mGlobal.GetLangString(82)
            Me.lblReportHeader.Text = mGlobal.GetLangString(48)
            Me.lblComments.Text = mGlobal.GetLangString(83)
            Me.lblCustLogoFileName.Text = mGlobal.GetLangString(84)
            Me.lblCustLogoAlignment.Text = mGlobal.GetLangString(85)

            Me.optLeft.Text = mGlobal.GetLangString(32)
            Me.optRight.Text = mGlobal.GetLangString(33)
            Me.optCenter.Text = mGlobal.GetLangString(86)

        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub
    Private Sub btnCustSelectLogo_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles btnCustSelectLogo.Click

        Try
            ' An empty string comes back on cancel or on error, which keeps the displayed path.
            Dim sSelected As String = OpenFileDialogResult()
            If sSelected <> "" Then
                Me.lblCustLogoFileNameDisplay.Text = sSelected
            End If

        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub
    Private Function OpenFileDialogResult() As String
        Dim objOpenFileDialog As New OpenFileDialog
        Dim sPath As String = ""


        Try
            Dim strFileName As String = ""

            With objOpenFileDialog
                ' The localized description is joined to a pattern that limits the choice to .bmp
                ' and .jpg files.
                .Filter = mGlobal.GetLangString(347) & "(*.bmp; *.jpg)|*.bmp; *.jpg"
                .Title = mGlobal.GetLangString(346)
                ' If the dialog is cancelled or closed, an empty string is returned, so the caller
                ' keeps its current path.
                If .ShowDialog() <> DialogResult.OK Then
                    Return ""
                End If
            End With

            ' Both properties default to True on OpenFileDialog, so this test normally passes; if
            ' both were False, an empty string would be returned.
            If objOpenFileDialog.CheckPathExists Or _
               objOpenFileDialog.CheckFileExists Then

                If objOpenFileDialog.FileName <> "" Then
                    strFileName = objOpenFileDialog.FileName
                Else
                    strFileName = ""
                End If
            End If

            objOpenFileDialog = Nothing

            Return strFileName

        Catch exp As Exception
            moException.HandleException(exp)
        End Try

        ' This line is reached only after an exception has been handled, and it returns the empty
        ' string.
        Return sPath
    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim oReport As cReport

        oReport = New cReport

        Try
            ' Trim removes leading and trailing spaces, so " Main Office " is stored as "Main
            ' Office". The logo path comes from the label, which stays empty unless a file was
            ' chosen or loaded.
            Dim sCustUserName As String = Trim(txtUserName.Text)
            Dim sCustHeader As String = Trim(txtReportHeader.Text)
            Dim sCustComments As String = Trim(txtComments.Text)
            Dim sCustLogofilePath As String = Trim(lblCustLogoFileNameDisplay.Text)
            Dim sCustLogoAlign As String = ""

            ' The options are tested in Left, Center, Right order; if none is checked, the saved
            ' alignment is an empty string.
            If optLeft.Checked = True Then
                sCustLogoAlign = "Left"
            ElseIf optCenter.Checked Then
                sCustLogoAlign = "Center"
            ElseIf optRight.Checked Then
                sCustLogoAlign = "Right"
            End If

            ' All five shared values are set before SaveCustSettings is called on the instance.
            cReport.CustUserName = sCustUserName
            cReport.CustHeader = sCustHeader
            cReport.CustComments = sCustComments
            cReport.CustLogofilePath = sCustLogofilePath
            cReport.CustLogoAlign = sCustLogoAlign

            oReport.SaveCustSettings()

            ' The form closes only if saving did not throw; after an exception it stays open with
            ' the user's input intact.
            Me.Close()

        Catch exp As Exception
            moException.HandleException(exp)
        End Try
    End Sub

End Class
