' Sets up the feedbank list window, fills a checked list with feedbank names and keeps the action
' buttons in step with what is checked. InitializeCommonObjects must run before the other methods,
' because each of their error handlers calls moException. FillFeedbank loads the list, and
' SetFeedBankSelectionStatus then enables or disables buttons from the checked count.
Imports System.Windows.Forms
Imports LanriVex
Imports TORTANO
Imports PriroZo

Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

#Region "Variables"
#End Region

#Region "Form Level Methods"

#Region "SetFormProperties"
    Private Sub SetFormProperties()
        Try
            Me.MinimumSize = New Size(miForm_MinWidth, miForm_MinHeight)

            '------------------------------
            'Set window position to centre of the screen.
            '------------------------------
            Me.StartPosition = FormStartPosition.CenterScreen
            ' Maximized overrides the centred start position on first show, while MinimumSize
            ' still limits any later restore.
            Me.WindowState = FormWindowState.Maximized
            ' My.Forms supplies the default frmMainScreen instance, whose icon is reused.
            Me.Icon = My.Forms.frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "InitializeCommonObjects"
    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
    End Sub
#End Region

#End Region

#Region "Form Procedures"
#Region "FillFeedbank"
    Private Sub FillFeedbank()
        Dim oFeedbank As cFeedbank = Nothing
        Dim iCount As Integer = 0

        Try
            chkFeedbanks.Items.Clear()
            ' Only one row can be highlighted at a time, but several boxes can still be checked.
            chkFeedbanks.SelectionMode = SelectionMode.One

            oFeedbank = New cFeedbank
            ' If loading fails, nothing is added and the buttons keep their current state.
            If oFeedbank.GetFeedBanksDetails(True) = True Then
                If oFeedbank.NoOfFeedbanks >= 1 Then
                    For iCount = 0 To oFeedbank.NoOfFeedbanks - 1
                        ' Items start unchecked and follow the loader's index order, so list
                        ' position i holds feedbank i.
                        chkFeedbanks.Items.Add(oFeedbank.FeedbankName(iCount), False)
                    Next
                Else
                    btnOpenFeedbankSettings.Enabled = False
                    btnSelectAllFeedbanks.Enabled = False
                    btnUnSelectAllFeedbanks.Enabled = False
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oFeedbank = Nothing
        End Try
    End Sub
#End Region


#Region "SetFeedBankSelectionStatus"
    Private Sub SetFeedBankSelectionStatus()
        Try

            If chkFeedbanks.CheckedItems.Count > 0 Then
                btnUnSelectAllFeedbanks.Enabled = True
                btnDeleteFeedbank.Enabled = True
                btnOpenFeedbankSettings.Enabled = True

            Else

                btnUnSelectAllFeedbanks.Enabled = False
                btnDeleteFeedbank.Enabled = False
                btnOpenFeedbankSettings.Enabled = False
                ' Save is only disabled here and never re-enabled, so a nonzero checked count
                ' leaves it as it was.
                btnSave.Enabled = False


            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


#End Region

#End Region


End Class
