' Dialog for editing the shared header text gsHeaderText, which is written back, trimmed, only
' when Accept is clicked; Cancel or Escape closes without changing it.
Imports System.Windows.Forms
Public Class frmHeadetText

    Private Sub frmHeadetText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CancelButton = btnCancel
        Me.Text = GetLangString(CStr(98))
        MaximizeBox = False
        Me.txtHeaderText.Text = gsHeaderText
        ' Runs after the text is loaded, so Accept stays disabled until the user edits the box.
        btnAccept.Enabled = False
        txtHeaderText.MaxLength = 50
        If Not cReport.ReportIcon Is Nothing Then Me.Icon = cReport.ReportIcon
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' Whitespace-only input still enables Accept, so it can store an empty string here.
        gsHeaderText = Trim(txtHeaderText.Text)
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtHeaderText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaderText.TextChanged
        If txtHeaderText.Text <> "" Then
            btnAccept.Enabled = True
        Else
            btnAccept.Enabled = False
        End If
    End Sub
End Class
