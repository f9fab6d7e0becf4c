Option Strict Off
Option Explicit On

''' <summary>
''' The choice dialog of a feed import. The button pressed is stored in
''' cImportExportFeeds.OptionSelected and OptionSelectedForNutrientMaxValueMsg:
''' 0 = Yes, 1 = No to all (ask no more), 2 = No, 3 = Cancel (stop the import).
''' </summary>
Friend Class frmMessageBox
    Inherits Form

    Private ReadOnly mlblMessage As New Label
    Private ReadOnly mpnlButtons As New FlowLayoutPanel

    Public WriteOnly Property Message() As String
        Set(ByVal value As String)
            mlblMessage.Text = value
        End Set
    End Property

    Public Sub New()
        Dim iOption As Integer
        Me.Text = GetLangString(340)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ControlBox = False
        Me.AutoSize = True
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        mlblMessage.AutoSize = True
        mlblMessage.MaximumSize = New Size(520, 0)
        mlblMessage.Dock = DockStyle.Top
        mlblMessage.Padding = New Padding(12)
        mpnlButtons.AutoSize = True
        mpnlButtons.Dock = DockStyle.Bottom
        'Captions: Yes, No to all, No, Cancel
        For iOption = 0 To 3
            Dim btnOption As New Button
            btnOption.Text = GetLangString(341 + iOption)
            btnOption.Tag = iOption
            btnOption.AutoSize = True
            AddHandler btnOption.Click, AddressOf btnOption_Click
            mpnlButtons.Controls.Add(btnOption)
        Next
        Me.Controls.Add(mpnlButtons)
        Me.Controls.Add(mlblMessage)
    End Sub

    Private Sub btnOption_Click(ByVal sender As Object, ByVal e As EventArgs)
        cImportExportFeeds.OptionSelected = CInt(CType(sender, Button).Tag)
        cImportExportFeeds.OptionSelectedForNutrientMaxValueMsg = cImportExportFeeds.OptionSelected
        Me.Close()
    End Sub

End Class
