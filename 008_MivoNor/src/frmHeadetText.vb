' Lets the user edit the shared header text gsHeaderText: the box loads from it, only Accept
' writes the trimmed entry back, and Cancel leaves it unchanged.
Imports C1.C1Preview
Imports System.Drawing.Printing

Public Class frmHeadetText

    Private Sub frmHeadetText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.CancelButton = btnCancel
        Me.Text = GetLangString(98)
        Me.MaximizeBox = False
        txtHeaderText.Text = gsHeaderText
        ' This runs after the text is loaded, so a TextChanged fired by that assignment cannot
        ' leave Accept on; it stays off until the user edits.
        btnAccept.Enabled = False
        txtHeaderText.MaxLength = 50
        'set form icon
        If Not cReport.ReportIcon Is Nothing Then
            Me.Icon = cReport.ReportIcon
        End If

    End Sub


    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        gsHeaderText = Trim(txtHeaderText.Text)
        Me.Close()

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub txtHeaderText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaderText.TextChanged
        ' Only an exactly empty box disables Accept; spaces alone still enable it.
        If txtHeaderText.Text = "" Then
            btnAccept.Enabled = False
        Else
            btnAccept.Enabled = True
        End If
    End Sub


End Class
