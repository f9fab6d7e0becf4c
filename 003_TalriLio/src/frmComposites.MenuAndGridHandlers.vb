#Region "Imports"

Imports System.Data.SqlClient
Imports System.Globalization
Imports PriroZo.cExceptionHandler
Imports PriroZo.cGeneralUtils

Imports LanriVex
Imports LanriVex.clscomposites
Imports LanriVex.clsFeed_Ing
Imports LanriVex.clsEXCEL
#End Region


Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the CheckedChanged event of the optVitamines control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub optVitamines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optVitamines.CheckedChanged

        ' CheckedChanged also fires for the button losing its check. Columns change only when this
        ' option becomes checked outside data loading.
        If mbDataloading = False And optVitamines.Checked = True Then

            grdOutput.Columns(msOutPut_Col1).Visible = False
            grdOutput.Columns(msOutPut_Col2).Visible = False
            grdOutput.Columns(msOutPut_Col3).Visible = False
            grdOutput.Columns(msOutPut_Col4).Visible = True
            grdOutput.Columns(msOutPut_Col5).Visible = True

            ' Width is zeroed as well as hiding the column. Widths are in pixels.
            grdOutput.Columns(msOutPut_Col1).Width = 0
            grdOutput.Columns(msOutPut_Col2).Width = 0
            grdOutput.Columns(msOutPut_Col3).Width = 0
            grdOutput.Columns(msOutPut_Col4).Width = 240
            grdOutput.Columns(msOutPut_Col5).Width = 80

        End If

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the tabFeed control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub tabFeed_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabFeed.SelectedIndexChanged


        If grdFeedDetails.RowCount() > 2 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Handles the Click event of the ToolStripButton2 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim ofrmCompositeAnalysisRpt As New frmCompositeAnalysisRpt

            Call ShowFormWithProperties(ofrmCompositeAnalysisRpt, True)
        Catch ex As Exception
            moException.HandleException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Handles the Click event of the mnuNewComposite control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub mnuNewComposite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewComposite.Click
        Dim strNewCode As String

        ' The form is reset before asking, so cancelling the dialog leaves it in its default
        ' state.
        SetValuesToDefault()
        SetDefaultStatus()

        frmInputBoxDialog.InputBoxCaption = GetLangString(812)
        frmInputBoxDialog.InputBoxTitle = GetLangString(811)
        frmInputBoxDialog.ShowDialog()

        ' ReturnValue must be read before the reference is cleared.
        strNewCode = frmInputBoxDialog.ReturnValue
        frmInputBoxDialog = Nothing

        ' An empty return means nothing was entered, so the form stays in default status.
        If strNewCode <> "" Then

            mbNewComposite = True

            ' Hyphens in codes become underscores, e.g. "A-12" becomes "A_12". Names get the same
            ' rule on validation.
            strNewCode = strNewCode.Replace("-", "_")
            lblCompositecode.Text = strNewCode
            SetMenuStatus(False, False, False, False, False, True)
            ChangeStatus(True)

            btnSelectComposite.Enabled = False
            pnlCompositeName.Enabled = True
            txtComposite.Enabled = True


            txtComposite.Focus()

            cboProductTypes.SelectedIndex = miDefaultProductType
            cboProductTypes.Enabled = True

            chkDisplayNutrientsSpecs.Enabled = True

            cFeedbankSettings.GetDefaultSettings()
            ' A DBNull setting is treated as False and written back as False.
            If Not IsDBNull(cFeedbankSettings.DisplayNutrientSpec) Then
                chkDisplayNutrientsSpecs.Checked = cFeedbankSettings.DisplayNutrientSpec
            Else
                chkDisplayNutrientsSpecs.Checked = False
                cFeedbankSettings.DisplayNutrientSpec = False
            End If
        Else

            Call SetDefaultStatus()

        End If

    End Sub

    ''' <summary>
    ''' Handles the Click event of the mnuImport control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub mnuImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImport.Click

        Dim orow As DataRow = Nothing
        Dim liIndex As Integer = 0

        Try
            frmImportComposites.SelectedMillID = cboMill.SelectedItem
            frmImportComposites.ShowDialog()

            ' Nothing means no import was made.
            If frmImportComposites.ImportedComposites Is Nothing = False Then

                If frmImportComposites.ImportedComposites.NoOfCompositesInMasterFeedbank > 0 Then

                    moMasterComposites = frmImportComposites.ImportedComposites

                    ' The table is created once from the import and then reused, cleared for each
                    ' later import.
                    If moCompDataToGet Is Nothing = False Then
                        moCompDataToGet.Rows.Clear()
                    Else
                        moCompDataToGet = moMasterComposites.GetCloneTableForComposite
                    End If


                    ' There is one row per imported composite, with columns in the order name,
                    ' mill ID, source ID.
                    For liIndex = 0 To moMasterComposites.NoOfCompositesInMasterFeedbank - 1

                        orow = moCompDataToGet.NewRow

                        orow(0) = moMasterComposites.CompositeName(liIndex)
                        orow(1) = moMasterComposites.CompositeMillID(liIndex)
                        orow(2) = moMasterComposites.CompositeSourceID(liIndex)

                        moCompDataToGet.Rows.Add(orow)
                    Next

                    miCompIndex = 0
                    ' cboMill_SelectedIndexChanged consumes this flag once. While it is True, that
                    ' handler skips mnuCancel_Click instead of resetting the form, then sets the
                    ' flag back to False.
                    mbImportingComposite = True

                    Call AssignCompositeDetailsOnNevigation()
                End If

            End If
            frmImportComposites = Nothing

        Catch ex As Exception

            Call moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the Click event of the mnuExport control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub mnuExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExport.Click

        Try

            With My.Forms
                Call ShowFormWithProperties(.frmExportComposite, True)
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnSearch control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' When there is no data, the grid is cleared so earlier results do not remain.
            If GetMasterFeedsData() = True Then
                Call LoadMasterFeeds()
            Else
                grdMasterFeedbank.Rows.Clear()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnAccept control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAccept.Click

        Try
            Call SaveComposite()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnAddFeedToComposite control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnAddFeedToComposite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddFeedToComposite.Click

        Dim liCount As Integer = 0
        Dim lirowindex As Integer = 0
        Dim lisourceFeedIndex As Integer = 0

        Try


            ' Keeps CellValueChanged from recalculating for each cell written while the rows are
            ' filled.
            mbDataloading = True
            ' Assign Feed(s) selected in feedbank to the composite
            For liCount = 0 To grdMasterFeedbank.RowCount - 1

                With grdMasterFeedbank.Rows(liCount)
                    ' The index is read for every row, ticked or not. "" & turns a Nothing cell
                    ' into an empty string before conversion.
                    lisourceFeedIndex = CInt(moGlobalGen.CInt1("" & .Cells(msGridCol_FeedIndex).Value))
                    ' EditedFormattedValue includes a tick still in edit that is not yet committed
                    ' to Value.
                    If .Cells(msGridCol_Select).EditedFormattedValue = True Then

                        ' A feed already in the composite is not added twice.
                        If IsFeedAddedToComposite(liCount) = False Then
                            ' Once the total row exists, the grid ends in a blank spacer row and
                            ' the total row, so new feeds go in at RowCount - 2, above both.
                            ' Example: 3 feeds + spacer + total = 5 rows, so the insert is at
                            ' index 3.
                            If mbTotalRowAdded = True Then
                                miLastRowAdded = grdFeedDetails.RowCount - 2
                                grdFeedDetails.Rows.Insert(miLastRowAdded, 1)
                                lirowindex = miLastRowAdded
                            Else
                                lirowindex = grdFeedDetails.Rows.Add()
                            End If
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_FeedName).Value = moMasterFeeds.FeedName(lisourceFeedIndex)
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_FeedPrice).Value = moMasterFeeds.FeedPrice(lisourceFeedIndex)
                            ' New feeds start with zero amount and zero percentage.
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_DMFeedAmount).Value = 0
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_DMPercentValue).Value = 0
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_MillID).Value = moMasterFeeds.FeedMillID(lisourceFeedIndex)
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_SourceID).Value = moMasterFeeds.FeedSourceID(lisourceFeedIndex)
                            grdFeedDetails.Rows(lirowindex).Cells(msGridCol_FeedType).Value = moMasterFeeds.FeedType(lisourceFeedIndex)
                        End If
                    Else

                    End If

                End With

            Next

            'add the row for total price
            If mbTotalRowAdded = False Then
                ' The first Add is the blank spacer row and the second is the total row. The
                ' RowCount - 2 insert offset above relies on this pair.
                grdFeedDetails.Rows.Add()
                lirowindex = grdFeedDetails.Rows.Add()
                grdFeedDetails.Rows(lirowindex).Cells(msGridCol_FeedName).Value = GetLangString(418)
                grdFeedDetails.Rows(lirowindex).Cells(msGridCol_DMFeedAmount).Value = 0
                grdFeedDetails.Rows(lirowindex).Cells(msGridCol_FeedPrice).Value = 0
                mbTotalRowAdded = True
            End If

            Call ChangeStatus(True)
            Call ApplyColorSettings(grdFeedDetails)

            ' Once feeds are added, the DM/as-fed view can no longer be switched.
            optAsDM.Enabled = False
            optDisplayAsFed.Enabled = False

            mbDataloading = False


        Catch ex As Exception
            mbDataloading = False
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the optAsDM control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub optAsDM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAsDM.CheckedChanged

        ' This runs on both the checked and the unchecked event, so column names follow the new
        ' selection.
        SetColumnsName()
        If optAsDM.Checked = True Then
            ' No composite may be loaded yet. The price is refreshed either way.
            If moMasterComposites Is Nothing = False Then
                moMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsDM
                Call AssignFeedDataToScreen(miCompIndex)
            End If
            Call DisplayPrice()

        End If

    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the optDisplayAsFed control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub optDisplayAsFed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDisplayAsFed.CheckedChanged

        If mbDataloading = False Then

            SetColumnsName()
            If optDisplayAsFed.Checked = True AndAlso moMasterComposites Is Nothing = False Then
                moMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsFed
                AssignFeedDataToScreen(miCompIndex)

                DisplayPrice()
                ' The price shown after the refresh is written back. CSng parses with the current
                ' culture and throws on text that is not a number.
                moMasterComposites.CompositePrice(miCompIndex) = CSng(txtPrice.Text)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the cboMill control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub cboMill_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboMill.SelectedIndexChanged

        Try

            ' An empty mill selection changes nothing.
            If Convert.ToString(cboMill.Text) <> "" Then

                SetMenuStatus(True, False, False, True, True, False)

                pnlCompositeName.Enabled = True

                If mbNewComposite = True Then
                    btnSelectComposite.Enabled = False
                    txtComposite.Enabled = True
                Else
                    btnSelectComposite.Enabled = True
                    txtComposite.Enabled = False

                    ' A mill change on an existing composite normally runs the cancel path, which
                    ' prompts to save pending changes. The exception is once right after an
                    ' import.
                    If mbImportingComposite = False Then
                        mnuCancel_Click(sender, e)
                    Else
                        mbImportingComposite = False
                    End If
                End If
                ' Remembered for the mill comparison in mnuCancel_Click.
                miCurrentMillID = cboMill.Text
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Handles the KeyDown event of the txtComposite control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="KeyEventArgs"/> instance containing the event data.</param>
    Private Sub txtComposite_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtComposite.KeyDown

        ' Ctrl and Shift combinations set mbAllowKey, which is shared with the grid's numeric
        ' filter. Shift plus the quote key, both minus keys (main and keypad), comma and quote are
        ' dropped from names.
        If e.Control = True Then
            mbAllowKey = True
        ElseIf e.Shift = True Then
            If e.KeyCode = Keys.OemQuotes Then
                e.SuppressKeyPress = True
            Else
                mbAllowKey = True
            End If

        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
            mbAllowKey = False
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Oemcomma Then
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.OemQuotes Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the TextChanged event of the txtComposite control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub txtComposite_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtComposite.TextChanged
        ' This fires on programmatic changes too, such as clearing a duplicate name.
        Call ChangeStatus(True)
    End Sub

    ''' <summary>
    ''' Handles the Validating event of the txtComposite control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="CancelEventArgs"/> instance containing the event data.</param>
    Private Sub txtComposite_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtComposite.Validating

        ' Blank or whitespace-only names are not checked.
        If Convert.ToString(txtComposite.Text).Trim <> "" Then
            If mbNewComposite = True Then
                txtComposite.Text = txtComposite.Text.Replace("-", "_")

                ' Duplicates are checked against mill and code as well as name. A duplicate is
                ' reported and the name emptied, but focus is not held.
                If moMasterComposites.IsCompositeExits(txtComposite.Text, cboMill.Text, lblCompositecode.Text) = True Then
                    MessageBox.Show(GetLangString(419), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtComposite.Text = ""
                Else
                    Call EnableDisableControls(True)
                    Call SetMenuStatus(Not mbNewComposite, False, False, Not mbChangesMade, Not mbChangesMade, True)
                End If

            Else
                Call EnableDisableControls(True)
                Call SetMenuStatus(Not mbNewComposite, True, True, Not mbChangesMade, Not mbChangesMade, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the chkSetAmount control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub chkSetAmount_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSetAmount.CheckedChanged

        Try

            ' Amount-edit mode disables total weight, makes both amount columns editable, locks
            ' the name panel and allows single-cell selection. Unchecking reverses all four.
            If chkSetAmount.Checked = True Then

                numTotaWeight.Enabled = False
                grdFeedDetails.Columns(msGridCol_DMFeedAmount).ReadOnly = False
                grdFeedDetails.Columns(msGridCol_FEDFeedAmount).ReadOnly = False
                pnlCompositeName.Enabled = False
                grdFeedDetails.SelectionMode = DataGridViewSelectionMode.CellSelect

            Else
                grdFeedDetails.ClearSelection()

                numTotaWeight.Enabled = True
                grdFeedDetails.Columns(msGridCol_DMFeedAmount).ReadOnly = True
                grdFeedDetails.Columns(msGridCol_FEDFeedAmount).ReadOnly = True
                pnlCompositeName.Enabled = True
                grdFeedDetails.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            End If

            ' Puts the current cell on the first row's amount column for the active view. In
            ' set-amount mode this goes through the CellEnter skip logic.
            If grdFeedDetails.RowCount > 0 Then
                If optAsDM.Checked Then
                    grdFeedDetails.CurrentCell = grdFeedDetails.Rows(0).Cells(msGridCol_DMFeedAmount)
                Else
                    grdFeedDetails.CurrentCell = grdFeedDetails.Rows(0).Cells(msGridCol_FEDFeedAmount)
                End If
            End If

            SetColorSettings()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the Click event of the mnuCancel control.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub mnuCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCancel.Click



        Try
            Dim oResult As DialogResult

            Try
                If mbChangesMade = True Then
                    ' Yes saves and resets only if the save succeeds. No discards and resets.
                    ' Cancel keeps everything as it is.
                    oResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                    If oResult = Windows.Forms.DialogResult.Yes Then
                        If SaveComposite() = True Then
                            SetValuesToDefault()
                            SetDefaultStatus()
                            mnuCancel.Enabled = False
                            ' The mill box is reset only while it still shows the mill remembered
                            ' when it was last chosen.
                            If cboMill.Text = miCurrentMillID Then cboMill.SelectedIndex = miDefaultMillIndex
                        Else

                        End If
                    ElseIf oResult = Windows.Forms.DialogResult.No Then
                        SetValuesToDefault()
                        SetDefaultStatus()
                        mnuCancel.Enabled = False
                        If cboMill.Text = miCurrentMillID Then cboMill.SelectedIndex = miDefaultMillIndex
                    Else

                    End If

                Else

                    ' With no pending changes, the form is reset without a prompt.
                    SetValuesToDefault()
                    SetDefaultStatus()

                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the ValueChanged event of the numTotaWeight control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub numTotaWeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTotaWeight.ValueChanged

        Try

            If mbDataloading = False Then
                ' Total-weight changes are applied only when there are no unsaved edits.
                If mbChangesMade = False Then
                    If grdFeedDetails.RowCount() > 0 Then
                        ' Amounts are recalculated on both bases from the new as-fed total: as-fed
                        ' first, then dry matter, and the chemical components only after both. The
                        ' object ends in DryMatter mode whichever view option is selected.
                        moMasterComposites.TotalCompositeAmount_FED = Convert.ToSingle(numTotaWeight.Value)
                        moMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsFed
                        moMasterComposites.DoConversion(cComposite_Master.CalculationAsPer.AsFed)
                        moMasterComposites.CalculateFeedAmount(miCompIndex)
                        moMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsDM
                        moMasterComposites.DoConversion(cComposite_Master.CalculationAsPer.AsDM)
                        moMasterComposites.CalculateFeedAmount(miCompIndex)
                        moMasterComposites.CalculateChemicalComponents()
                        AssignDataToScreen(miCompIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnFirst control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFirst.Click

        Try
            If moMasterComposites.NoOfCompositesInMasterFeedbank > 0 Then
                miCompIndex = 0
                Call AssignCompositeDetailsOnNevigation()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnNext control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click

        Try
            If moMasterComposites.NoOfCompositesInMasterFeedbank > 0 Then
                miCompIndex = miCompIndex + 1
                Call AssignCompositeDetailsOnNevigation()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnPrevious control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrevious.Click

        Try
            If moMasterComposites.NoOfCompositesInMasterFeedbank > 0 Then
                ' The index stays at 0 on the first composite, and the view is still refreshed.
                If miCompIndex <> 0 Then miCompIndex = miCompIndex - 1
                Call AssignCompositeDetailsOnNevigation()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnLast control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub btnLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLast.Click


        Try
            If moMasterComposites.NoOfCompositesInMasterFeedbank > 0 Then

                miCompIndex = moMasterComposites.NoOfCompositesInMasterFeedbank - 1
                Call AssignCompositeDetailsOnNevigation()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the chkIsLocked control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub chkIsLocked_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIsLocked.CheckedChanged

        If mbDataloading = False Then

            If chkIsLocked.Checked = True Then
                ' A password is selectable only while locked. Unlocking clears the selection.
                cboPassword.Enabled = True
            Else
                cboPassword.Enabled = False
                cboPassword.SelectedIndex = -1
            End If
            Call ChangeStatus(True)

        End If
    End Sub

    ''' <summary>
    ''' Handles the CellContentClick event of the grdFeedDetails control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewCellEventArgs"/> instance containing the event data.</param>
    Private Sub grdFeedDetails_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdFeedDetails.CellContentClick

        Dim lbisSelecetd As Boolean = False
        Dim liIndex As Integer

        Try

            If e.ColumnIndex = grdFeedDetails.Columns(msGridCol_Select).Index Then

                ' Every row is scanned, including the spacer and total rows. Delete is enabled
                ' only when at least one tick is found, counting the tick just clicked, which is
                ' not committed yet.
                For liIndex = 0 To grdFeedDetails.Rows.Count - 1
                    If grdFeedDetails.Rows(liIndex).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        lbisSelecetd = True
                        Exit For
                    End If
                Next

                If lbisSelecetd = True Then
                    btnDeleteSelectedFeed.Enabled = True
                Else
                    btnDeleteSelectedFeed.Enabled = False
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the CellEnter event of the grdFeedDetails control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewCellEventArgs"/> instance containing the event data.</param>
    Private Sub grdFeedDetails_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdFeedDetails.CellEnter
        If chkSetAmount.Checked = True Then


            If mbDataloading = False Then
                ' In set-amount mode, entering a read-only or hidden cell sends Tab to move on.
                ' This repeats until an editable, visible cell is entered. After Escape, the grid
                ' stays on the cell once and the flag is cleared.
                If grdFeedDetails.CurrentCell.ReadOnly = True Or grdFeedDetails.Columns(e.ColumnIndex).Visible = False Then
                    If mbESCPressedOnGrid = False Then
                        SendKeys.Send("{Tab}")
                    Else
                        grdFeedDetails.CurrentCell = grdFeedDetails.Rows(e.RowIndex).Cells(e.ColumnIndex)
                        mbESCPressedOnGrid = False
                    End If
                End If
            End If
        Else
        End If

    End Sub

    ''' <summary>
    ''' Handles the CellValueChanged event of the grdFeedDetails control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewCellEventArgs"/> instance containing the event data.</param>
    Private Sub grdFeedDetails_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdFeedDetails.CellValueChanged

        Dim lsFormatedNo As Single = 0
        Dim liCol As Integer = 0
        Dim liRow As Integer = 0

        Try

            If mbDataloading = False Then
                ' The header row (index -1), the select column and the feed name column are not
                ' numeric and are left alone.
                If e.RowIndex >= 0 And e.ColumnIndex <> grdFeedDetails.Columns(msGridCol_Select).Index Then
                    If e.ColumnIndex <> grdFeedDetails.Columns(msGridCol_FeedName).Index Then
                        liRow = e.RowIndex
                        liCol = e.ColumnIndex

                        ' "" & turns a Nothing cell into an empty string before conversion.
                        lsFormatedNo = moGlobalGen.CSng1("" & grdFeedDetails.Rows(liRow).Cells(liCol).Value)
                        ' This is set before the formatted value is written back, so that write
                        ' does not re-enter this handler. It is cleared again before the redraw.
                        mbDataloading = True

                        grdFeedDetails.Rows(liRow).Cells(liCol).Value = Format(lsFormatedNo, msNumber_Fromat)

                        If e.ColumnIndex = grdFeedDetails.Columns(msGridCol_FeedPrice).Index Then
                            ' An edit in the price column marks the composite's working price as
                            ' set.
                            moMasterComposites.IsWorkingPriceSet(miCompIndex) = True
                        End If
                        ' Only existing composites are flagged as edited.
                        If mbNewComposite = False Then moMasterComposites.IsCompositeEdited(miCompIndex) = True

                        mbDataloading = False

                        ' Order matters. The batch total is recalculated first, then the grid is
                        ' pushed into the composite object in the current DM or as-fed view, and
                        ' only then is the grid redrawn from the object. The grid raises this
                        ' event within the cell move that ends the edit, so the redraw waits until
                        ' that move is over: Mono's grid would move onto a row the redraw removed.
                        Me.BeginInvoke(New MethodInvoker(Sub()
                                                             Dim oCell As Point = grdFeedDetails.CurrentCellAddress
                                                             mbDataloading = True
                                                             Call CalculateTotalBatchWeight()
                                                             Call AssignDataToObject(optAsDM.Checked, True)
                                                             Call AssignFeedDataToScreen(miCompIndex)
                                                             ' The redraw moves the current cell and clears mbDataloading, so
                                                             ' the cell is put back where the user is with the flag held again:
                                                             ' Mono's grid raises this event also for an edit left unchanged.
                                                             mbDataloading = True
                                                             grdFeedDetails.CurrentCell = grdFeedDetails.Rows(oCell.Y).Cells(oCell.X)
                                                             mbDataloading = False
                                                         End Sub))

                    End If

                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the EditingControlShowing event of the grdFeedDetails control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DataGridViewEditingControlShowingEventArgs"/> instance containing the event data.</param>
    Private Sub grdFeedDetails_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdFeedDetails.EditingControlShowing

        Dim txb As TextBox = Nothing
        Try
            If TypeOf e.Control Is TextBox Then

                txb = DirectCast(e.Control, TextBox)
                RemoveHandler txb.KeyPress, AddressOf ChangesDone
                RemoveHandler txb.KeyPress, AddressOf CheckNumericInput
                RemoveHandler txb.KeyDown, AddressOf CheckKeyISAllowd
                'set the key press handeler
                AddHandler txb.KeyPress, AddressOf ChangesDone
                'set the numeric check
                AddHandler txb.KeyPress, AddressOf CheckNumericInput
                ' KeyDown fires before KeyPress, so CheckKeyISAllowd sets mbAllowKey for a
                ' keystroke before CheckNumericInput reads it. Only TextBox editors get these
                ' handlers; checkbox cells are not filtered.
                AddHandler txb.KeyDown, AddressOf CheckKeyISAllowd
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the key ISAllowd.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="KeyEventArgs"/> instance containing the event data.</param>
    Private Sub CheckKeyISAllowd(ByVal sender As Object, ByVal e As KeyEventArgs)

        ' Ctrl or Shift switches CheckNumericInput to its clipboard check. Tab leaves the flag as
        ' it was, and any other key resets it to False.
        If e.Control Or e.Shift Then
            mbAllowKey = True
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete raises no KeyPress, so the change is recorded here instead.
            Call ChangesDone(sender, e)
        ElseIf e.KeyCode = Keys.Tab Then
        Else
            mbAllowKey = False
        End If
    End Sub


    ''' <summary>
    ''' Checks the numeric input.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="KeyPressEventArgs"/> instance containing the event data.</param>
    Private Sub CheckNumericInput(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim lsText As String
        Dim lbret As Boolean
        'Check Numeric Handlers

        If mbAllowKey = False Then

            ' Digits pass straight through. The culture's decimal separator and "." pass only when
            ' CheckSecondDecimalPoint allows them, and backspace passes. Everything else is
            ' replaced with ChrW(0) so nothing is typed.
            If IsNumeric(e.KeyChar) = True Then
                'All ready to add
            ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = e.KeyChar Then
                lbret = CheckSecondDecimalPoint(sender.TEXT, e)
                If lbret = True Then

                Else
                    e.KeyChar = ChrW(0)
                End If

                ' Allow Decimal point
            ElseIf Asc(e.KeyChar) = 8 Then
                'Allow Back space as well
            ElseIf Asc(e.KeyChar) = 46 Then
                ' allow decimal Point
                lbret = CheckSecondDecimalPoint(sender.TEXT, e)
                ' ASCII 46, ".", is accepted as a decimal point even where the culture's separator
                ' is a comma. It goes through the same single-separator check.
                If lbret = True Then
                Else
                    e.KeyChar = ChrW(0)
                End If
            ElseIf mbAllowKey = True Then
            Else
                e.KeyChar = ChrW(0)
            End If

        Else
            ' With Ctrl or Shift held, the keystroke passes only when the whole clipboard text is
            ' numeric, whatever key was pressed. For example, a clipboard holding "125" lets it
            ' through and "abc" drops it.
            lsText = Clipboard.GetText()
            If IsNumeric(lsText) = True Then

            Else
                e.KeyChar = ChrW(0)
            End If
        End If
    End Sub


End Class
