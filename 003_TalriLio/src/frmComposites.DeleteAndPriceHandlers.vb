' Handles events for a composite maintenance form: it deletes whole composites or their selected
' feeds, takes price entry on an as-fed or dry-matter basis, reloads the master feed grid when
' filters change, launches the composite analysis report and shows status messages. Most handlers
' act on the composite at miCompIndex inside moMasterComposites, so that index must stay valid for
' that object and for the moCompDataToGet table. Edits flow through ChangesDone and ChangeStatus,
' which mark the composite as edited and switch the form into its changed state.
Imports LanriVex.cComposite_Master
Imports System.Windows.Forms.DataGridViewCell
Imports System.ComponentModel

Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

#Region "Contants & Data members"

#End Region

#Region "Base Events"
    ''' <summary>
    ''' Marks the current composite edited, unchecks feeds in the feed form's grid, disables
    ''' composite deletion and refreshes output; the mbChangesMade guard means only the first call
    ''' does this work while the flag stays True, and nothing happens when gsPermissions(14) equals
    ''' 2.
    ''' </summary>
    Private Sub ChangesDone(ByVal Sendor As Object, ByVal e As EventArgs)
        Try
            If gsPermissions(14) <> 2 Then
                If mbChangesMade = False Then
                    moMasterComposites.IsCompositeEdited(miCompIndex) = True
                    mHandleFeedForm.UnCheckAllFeedsFromGrid(Sendor, e)
                    mbChangesMade = True
                    mnuDelete.Enabled = False
                    ChangeStatus(True)
                    FillOutput()
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Class Level Functions"
    Private Sub moMasterComposites_ShowMessage(ByVal sMessage As String) Handles moMasterComposites.ShowMessage
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub

    ''' <summary>
    ''' The composite name box is editable only while the code label holds non-blank text.
    ''' </summary>
    Private Sub lblCompositecode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If lblCompositecode.Text.Trim <> "" Then
            txtComposite.Enabled = True
        Else
            txtComposite.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only clicks in the select column matter; the add button is enabled when IsAnotherRowSelected
    ''' reports a selection.
    ''' </summary>
    Private Sub grdMasterFeedbank_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeedbank.CellContentClick
        Try
            If e.ColumnIndex = grdMasterFeedbank.Columns(msGridCol_Select).Index Then
                btnAddFeedToComposite.Enabled = IsAnotherRowSelected()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unchecking locks the price box and refreshes the displayed price through DisplayPrice;
    ''' either way the form is flagged as changed and grid colours are reapplied.
    ''' </summary>
    Private Sub chkEditPrice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEditPrice.CheckedChanged
        If chkEditPrice.Checked Then
            txtPrice.Enabled = True
        Else
            txtPrice.Enabled = False
            DisplayPrice()
        End If
        ChangeStatus(True)
        ApplyColorSettings(grdFeedDetails)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes the composite through moMasterComposites, then removes its
    ''' matching row from moCompDataToGet and moves the form to a neighbouring composite or back to
    ''' its empty default state.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        Dim oDeletionResp As System.Windows.Forms.DialogResult
        Dim lOK As Boolean
        Dim lCompCheckCriteria As String
        Dim baCompositeToDelete() As DataRow

        Try
            oDeletionResp = MessageBox.Show(GetLangString(420), gsMessageBox_Title, MessageBoxButtons.YesNo)
            If oDeletionResp = Windows.Forms.DialogResult.Yes Then

                lOK = moMasterComposites.DeleteComposite(txtComposite.Text, cboMill.Text, lblCompositecode.Text)
                If lOK Then
                    ' The row filter matches on Name, Mill_ID and SourceID, taken from the name
                    ' box, mill combo and code label, so all three must still show the deleted
                    ' composite.
                    lCompCheckCriteria = "Name=" & moGlobalGen.QuotedString(txtComposite.Text, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(cboMill.Text, False) & " AND SourceID=" & moGlobalGen.QuotedString(lblCompositecode.Text, False)
                    If Not moCompDataToGet Is Nothing Then
                        If moCompDataToGet.Rows.Count > 0 Then

                            baCompositeToDelete = moCompDataToGet.Select(lCompCheckCriteria)
                            If baCompositeToDelete.Length > 0 Then
                                baCompositeToDelete(0).Delete()
                                ' AcceptChanges removes the deleted row from Rows, so the count
                                ' check below reflects the deletion.
                                moCompDataToGet.AcceptChanges()
                                ' Steps back one position so the index stays in range, e.g.
                                ' deleting the third of three composites (index 2) moves to index
                                ' 1; at index 0 it stays 0.
                                If miCompIndex <> 0 Then
                                    miCompIndex -= 1
                                Else

                                End If
                                ' With no composites left the form is reset and the menus set to
                                ' their initial state; otherwise the composite at the adjusted
                                ' index is shown.
                                If moCompDataToGet.Rows.Count = 0 Then
                                    SetDefaultStatus()
                                    SetValuesToDefault()
                                    SetMenuStatus(True, False, False, True, True, False)
                                Else
                                    AssignCompositeDetailsOnNevigation()
                                End If
                            Else
                                'Every thing is cleared, so buts should be disabled 
                                SetDefaultStatus()
                                SetValuesToDefault()
                                SetMenuStatus(True, False, False, True, True, False)
                            End If
                        Else
                            SetNavigationStatus(False, False, False, False)
                            miCompIndex = 0
                        End If
                    Else
                        'Every thing is cleared, so buts should be disabled 
                        SetDefaultStatus()
                        SetValuesToDefault()
                        SetMenuStatus(True, False, False, True, True, False)
                    End If
                    grdMasterFeedbank.Rows.Clear()
                    btnSelectComposite.Enabled = True
                End If
            ElseIf oDeletionResp = Windows.Forms.DialogResult.No Then
            End If
        Catch ex As Exception
            ' The Finally block clears the master feed grid on every path, including a No answer
            ' or an exception.
            moException.HandleException(ex)
        Finally
            ' Handle emergency case.
            grdMasterFeedbank.Rows.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' DocalculationForReport is set before CalculateChemicalComponents runs, and the Finally block
    ''' resets it even when the calculation or report fails, checking that moMasterComposites still
    ''' exists.
    ''' </summary>
    Private Sub mnuCompositeAnalysisRpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCompositeAnalysisRpt.Click
        Try
            moMasterComposites.DocalculationForReport = True
            moMasterComposites.CalculateChemicalComponents()

            ' The report form receives its origin and the composite object before being shown
            ' modally.
            frmCompositeAnalysisRpt.ReportLocation = ReportLocation.FromCompositeMaintenance
            frmCompositeAnalysisRpt.CompositeToPrintReport = moMasterComposites

            frmCompositeAnalysisRpt.ShowDialog()
            frmCompositeAnalysisRpt = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If moMasterComposites Is Nothing = False Then moMasterComposites.DocalculationForReport = False
        End Try
    End Sub

    Private Sub lblDisplayValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDisplayValue.Click

    End Sub

    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub


    ''' <summary>
    ''' CheckNumericInput screens the key, and every key press flags the form as changed.
    ''' </summary>
    Private Sub txtPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrice.KeyPress
        CheckNumericInput(sender, e)
        ChangeStatus(True)
    End Sub

    ''' <summary>
    ''' Skipped while mbDataloading is set, so populating the mill list does not trigger grid
    ''' reloads; otherwise the grid reloads when GetMasterFeedsData succeeds and is emptied when it
    ''' fails.
    ''' </summary>
    Private Sub cboMillForMaster_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMillForMaster.SelectedIndexChanged
        If mbDataloading = False Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

    Private Sub cboFeedTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFeedTypes.SelectedIndexChanged
        If GetMasterFeedsData() Then
            LoadMasterFeeds()
        Else
            grdMasterFeedbank.Rows.Clear()
        End If
    End Sub

    Private Sub cboPassword_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPassword.SelectedIndexChanged
        ChangeStatus(True)
    End Sub

    ''' <summary>
    ''' Enter reloads the master feed grid using the current search text.
    ''' </summary>
    Private Sub txtSearchFor_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchFor.KeyDown
        If e.KeyCode = Keys.Return Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the search text reloads the grid straight away rather than waiting for Enter or
    ''' leaving the box.
    ''' </summary>
    Private Sub txtSearchFor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchFor.TextChanged
        If txtSearchFor.Text = "" Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Leaving the box with search text also reloads, so a search runs even without pressing Enter.
    ''' </summary>
    Private Sub txtSearchFor_Validating(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles txtSearchFor.Validating
        If txtSearchFor.Text <> "" Then
            If GetMasterFeedsData() Then
                LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If
        End If
    End Sub

    Private Sub frmComposites_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

#End Region
    ''' <summary>
    ''' Turns a dry-matter price into an as-fed price by scaling with the composite's General_DM
    ''' percentage and stores it as the composite price, e.g. 200 at 88% DM gives 200 × 0.88 = 176;
    ''' on an exception it returns 0.
    ''' </summary>
    Private Function ConvertPriceToAsFed(ByVal nPriceAsDM As Single) As Single
        Dim nPriceAsFed As Single = 0

        Try
            nPriceAsFed = (nPriceAsDM * (moMasterComposites.CompositeChemicalComponent_DM(miCompIndex).General_DM / 100))
            moMasterComposites.CompositePrice(miCompIndex) = nPriceAsFed
        Catch ex As Exception
            nPriceAsFed = 0
            moException.HandleException(ex)
        Finally
            ConvertPriceToAsFed = nPriceAsFed
        End Try
    End Function

    ''' <summary>
    ''' Inverse of ConvertPriceToAsFed: divides the stored as-fed price by the DM fraction, e.g. 176
    ''' / 0.88 = 200; on an exception it returns 0.
    ''' </summary>
    Private Function ConvertPriceToAsDM() As Single
        Dim fConvertedPriceInAsDM As Single = 0
        Dim fPrice As Single = 0.0
        Try
            fPrice = moMasterComposites.CompositePrice(miCompIndex)
            fConvertedPriceInAsDM = (fPrice / (moMasterComposites.CompositeChemicalComponent_DM(miCompIndex).General_DM / 100))
        Catch ex As Exception
            fConvertedPriceInAsDM = 0
            moException.HandleException(ex)
        Finally
            ConvertPriceToAsDM = fConvertedPriceInAsDM
        End Try
    End Function

    ''' <summary>
    ''' The stored CompositePrice is always as-fed: with the as-fed option checked the typed value
    ''' is used as is, otherwise it is treated as dry-matter and converted. Empty text leaves the
    ''' price unchanged; prefixing "" turns a Nothing text into an empty string before conversion.
    ''' </summary>
    Private Sub txtPrice_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPrice.Validating
        If Not txtPrice.Text = "" Then
            If optDisplayAsFed.Checked Then
                moMasterComposites.CompositePrice(miCompIndex) = moGlobalGen.CSng1("" & txtPrice.Text)
            Else
                moMasterComposites.CompositePrice(miCompIndex) = ConvertPriceToAsFed(moGlobalGen.CSng1("" & txtPrice.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' On Yes, removes every checked feed from the composite and the grid; on No, only clears the
    ''' check marks; either way the delete button is disabled afterwards.
    ''' </summary>
    Private Sub btnDeleteSelectedFeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSelectedFeed.Click
        Dim lIndex As Integer = 0
        Dim lOK As Boolean
        Try
            If MessageBox.Show(GetLangString(424), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' Walks backwards because RemoveAt shifts later rows up; a forward loop would skip
                ' the row after each removal.
                For lIndex = grdFeedDetails.Rows.Count - 1 To 0 Step -1
                    ' EditedFormattedValue picks up a checkbox still in edit mode, whose Value may
                    ' not be committed yet.
                    If grdFeedDetails.Rows(lIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        lOK = moMasterComposites.DeleteFeedInComposite(miCompIndex, grdFeedDetails.Rows(lIndex).Cells(msGridCol_FeedName).Value, grdFeedDetails.Rows(lIndex).Cells(msGridCol_MillID).Value, grdFeedDetails.Rows(lIndex).Cells(msGridCol_SourceID).Value)
                        If lOK Then
                            ' Only a successful deletion in moMasterComposites marks the composite
                            ' changed, though the grid row is removed either way.
                            ChangesDone(sender, e)
                        End If
                        grdFeedDetails.Rows.RemoveAt(grdFeedDetails.Rows(lIndex).Index)
                    End If
                Next
            Else
                For lIndex = 0 To grdFeedDetails.RowCount - 1
                    If grdFeedDetails.Rows(lIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        grdFeedDetails.Rows(lIndex).Cells(msGridCol_Select).Value = False
                    End If
                Next
            End If
            btnDeleteSelectedFeed.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' A product type change counts as an edit only once a composite name exists; with an empty
    ''' name the form is put back in the unchanged state.
    ''' </summary>
    Private Sub cboProductTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProductTypes.SelectedIndexChanged
        If txtComposite.Text <> "" Then
            ChangeStatus(True)
        Else
            ChangeStatus(False)
        End If

    End Sub

    Private Sub chkDisplayNutrientsSpecs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayNutrientsSpecs.CheckedChanged
        If txtComposite.Text <> "" Then
            ChangeStatus(True)
        Else
            ChangeStatus(False)
        End If
    End Sub

    Private Sub lblProductType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblProductType.Click

    End Sub
End Class
