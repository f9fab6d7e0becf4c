''' <summary>
''' Main window of the utility: the user feedbanks registered in the master database, with save and
''' clear, and the repair of feed names that start with spaces.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Each handler below passes unexpected exceptions here instead of letting them escape the
    ''' form.
    ''' </summary>
    Private moException As New PriroZo.cException
    Private mocUserFeedbankDetails As New cJALNENEXUserFeedbankDetails

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Text = gsTitle
            ' The database is assigned before the first load, and every later call on this object
            ' reuses it.
            mocUserFeedbankDetails.Database = mGlobal.Database
            LoadUserFeedbanks()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ' Reads the list again and shows it in the grid.
    Private Sub LoadUserFeedbanks()
        ' If the read fails with an empty ErrorMessage, nothing is shown and the grid keeps
        ' whatever it already held.
        If mocUserFeedbankDetails.GetJALNENEXUserFeedbanks() Then
            grdFeedbanks.DataSource = mocUserFeedbankDetails.UserFeedbankData
        ElseIf mocUserFeedbankDetails.ErrorMessage <> "" Then
            MsgBox(mocUserFeedbankDetails.ErrorMessage, MsgBoxStyle.Exclamation, gsTitle)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Commits a cell still being edited, so that value is part of what the save writes.
            grdFeedbanks.EndEdit()
            If mocUserFeedbankDetails.SaveJALNENEXUserFeedbanks() Then
                ' The list is re-read only after a successful save. After a failure, the user's
                ' unsaved rows stay in the grid.
                LoadUserFeedbanks()
            Else
                MsgBox(GetLangString("Error occured while saving User Feedbank Details") & vbCrLf & mocUserFeedbankDetails.ErrorMessage, MsgBoxStyle.Exclamation, gsTitle)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            If MsgBox(GetLangString("Delete all User Feedbank Details?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gsTitle) = MsgBoxResult.Yes Then
                If Not mocUserFeedbankDetails.DeleteExistingJALNENEXUserFeedbankDetails() Then
                    MsgBox(GetLangString("Error occured while deleting User Feedbank Details") & vbCrLf & mocUserFeedbankDetails.ErrorMessage, MsgBoxStyle.Exclamation, gsTitle)
                End If
                ' The list is re-read whether or not the delete succeeded, so the grid shows what
                ' actually remains.
                LoadUserFeedbanks()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnRemoveLeadingSpace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveLeadingSpace.Click
        Try
            If mocUserFeedbankDetails.UpdateFeedNamesWithLeadingSpace() Then
                MsgBox(GetLangString("Feed names updated"), MsgBoxStyle.Information, gsTitle)
            Else
                ' On failure, ErrorMessage is shown even when it is empty.
                MsgBox(mocUserFeedbankDetails.ErrorMessage, MsgBoxStyle.Information, gsTitle)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
