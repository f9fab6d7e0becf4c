' Validates, formats and tracks user edits in the master feed grid. CellValidating checks the
' edited value against the dry-matter rule, each nutrient component's maximum limit and the dNDF
' ranges, then recalculates the row's dependent cells. It sets mbRecalculatingRow during that
' recalculation so that CellValueChanged formats each recalculated cell rather than the current
' one. CellValueChanged also advances the row's change marker, records which starch-related field
' was edited last, and flags price edits apart from other edits per row, all skipped while
' mbDataLoading or mbDataGetting is set. EditingControlShowing attaches key and selection handlers
' once per reused editing control, and header clicks re-sort the feed view and reapply colours.
Imports LanriVex
Imports PriroZo

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The "#0" part keeps at least one digit before the point, so values below 1 still show a
    ''' leading zero.
    ''' </summary>
    Private Const msNumber_Fromat As String = "#0.000000"

    ''' <summary>
    ''' Column name and sort field at once: clicking this header sorts the feed view by it instead
    ''' of LastUpdateDate.
    ''' </summary>
    Private Const msPriceLastUpdateDate As String = "Price_LastUpdateDate"

    'Used to identify the edited fields by user

    Private Const msField_uNDF_For_CHO_C As String = "uNDF-For-CHO-C"
    ''' <summary>
    ''' Together with the uNDF-For-CHO-C column, this column is never reformatted to six decimals in
    ''' CellValueChanged.
    ''' </summary>
    Private Const msField_Use_UN_Ross As String = "Use-UN-Ross"

    'Indicates weather text box value has changed for starch   
    Private mbStarchValueChanged As Boolean


    'Indicates weather text box value has changed for dStarch2 if dStarch7 value changed or starch changed user want to update rates
    Private mbdStarch2ValueChanged As Boolean

    'Indicates weather text box value has changed for  dStarch7  if dStarch2 value changed or starch changed user want to update rates
    Private mbdStarch7ValueChanged As Boolean

    'Indicates weather text box value has changed for dHCHO_B1_kd if dStarch2 or dStarch7 or starch changed user want to update rates
    Private mbCHO_B1_kdValueChanged As Boolean

    'Editing controls that already have the edit handlers attached
    Private moWiredEditControls As New System.Collections.Generic.List(Of System.Windows.Forms.Control)

    'True while the edited row's dependent cells are recalculated, so that CellValueChanged formats them
    Private mbRecalculatingRow As Boolean


    ''' <summary>
    ''' Runs before the grid commits an edit; setting e.Cancel keeps the user in the cell with the
    ''' rejected text.
    ''' </summary>
    Private Sub grdMasterFeeds_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdMasterFeeds.CellValidating

        ' Declared Single, so the converted value is narrowed before the zero test.
        Dim lnDM As Single = 0
        Dim lnValue As Single = 0

        Try

            ' Dry matter may not convert to 0, since dependent values are taken relative to it.
            If grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_DM Then

                ' The "" & prefix turns a Nothing value into an empty string before conversion.
                lnDM = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)

                If lnDM = 0 Then
                    MessageBox.Show(GetLangString(699), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                End If

            End If

            ' Each component group below is scanned the same way: a matching column name is
            ' checked against that component's MaxLimit; a pass continues the scan and a failure
            ' leaves only that group's loop, so later groups are still scanned.
            If cChemicalComponent.General_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.General_ChemicalComponents(lnIndex).ComponentName Then
                        ' Density and vegetable fat share the General group but get no limit
                        ' check.
                        If grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_Density Then
                            Continue For
                        ElseIf grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_Vegetable_Fat Then
                            Continue For
                        ElseIf Validate_NutrientValue(e, cChemicalComponent.General_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.PROTINE_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.PROTINE_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.PROTINE_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.PROTINE_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.CHO_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.CHO_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.CHO_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.CHO_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    ElseIf grdMasterFeeds.Columns(e.ColumnIndex).Name = GetLangString(712) And cChemicalComponent.CHO_ChemicalComponents(lnIndex).ComponentName = cConstantsChemcalComponents.CHO_peNDF Then
                        If Validate_NutrientValue(e, cChemicalComponent.CHO_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.FAT_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.FAT_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.FAT_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.MINERAL_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.MINERAL_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.MINERAL_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.VITAMINES_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.VITAMINES_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.VITAMINES_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If


            If cChemicalComponent.AA_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.AA_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.AA_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.Rates_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.Rates_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.Rates_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.Rates_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.BioAvails_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.BioAvails_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.BioAvails_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.Additives_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.Additives_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.Additives_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.Additives_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.IDs_FAs_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.IDs_FAs_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            If cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0 Then
                For lnIndex = 0 To cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(lnIndex).ComponentName Then
                        If Validate_NutrientValue(e, cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(lnIndex).MaxLimit) Then
                            Continue For
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

            ' Recalculation runs after the limit checks, with mbRecalculatingRow set only around
            ' it so CellValueChanged formats each recalculated cell at its own row and column.
            If Me.mbChangesMade Then
                mbRecalculatingRow = True
                CalculateFeedComponentValues(e.RowIndex, e.ColumnIndex)
                ' Cleared straight after, so later grid writes format the current cell again; an
                ' exception inside the call skips this reset and leaves it set.
                mbRecalculatingRow = False
            End If

            ' The dNDF range checks apply only to rows marked "1" or "12"; for example a row
            ' marked "0" whose feed name is edited becomes "12" in CellValueChanged and is checked
            ' from then on.
            If grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "1" Or grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "12" Then

                If grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_DNDF_X _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_dNDF_12HR _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_dNDF_30HR _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_dNDF_72HR _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_dNDF_120HR _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_dNDF_240HR Then
                    lnValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)
                    ' The upper bound is inclusive: 100 passes, 100.5 is rejected.
                    If lnValue > 100 Then
                        MessageBox.Show(grdMasterFeeds.Columns(e.ColumnIndex).Name & " " & GetLangString(720), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If
                End If

                ' Bounds are inclusive: 1 and 240 pass, 0.5 or 241 are rejected.
                If grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours Then
                    lnValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)
                    '721=Value must be greater than 1 and less than 240.
                    If lnValue < 1 Or lnValue > 240 Then
                        MessageBox.Show(grdMasterFeeds.Columns(e.ColumnIndex).Name & " " & GetLangString(721), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If
                End If

            End If


        Catch ex As Exception
            ' An exception only reaches the handler; e.Cancel keeps whatever was set before it, so
            ' the edit may still commit.
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Raised for programmatic writes as well as user edits, including the writes made inside this
    ''' handler.
    ''' </summary>
    Private Sub grdMasterFeeds_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeeds.CellValueChanged

        Dim lnValue As Single = 0
        Dim lnColIndex As Integer = 0
        Dim lnRowIndex As Integer = 0

        Try

            ' Formatting is skipped while data loads, so filled values keep their stored text.
            If Not mbDataLoading Then
                If Not grdMasterFeeds.CurrentCell Is Nothing Then

                    ' Outside recalculation the current cell is formatted, not necessarily the
                    ' cell that raised the event.
                    lnRowIndex = grdMasterFeeds.CurrentCell.RowIndex
                    lnColIndex = grdMasterFeeds.CurrentCell.ColumnIndex
                    ' A cell recalculated from the edited one is formatted itself; grid fills and
                    ' other writes leave the changed cell as it is.
                    If mbRecalculatingRow Then
                        lnRowIndex = e.RowIndex
                        lnColIndex = e.ColumnIndex
                    End If


                    ' Checks the column that raised the event; the inner test at the next
                    ' condition checks the column actually being formatted, which may differ.
                    If grdMasterFeeds.Columns(e.ColumnIndex).Name <> msField_uNDF_For_CHO_C And grdMasterFeeds.Columns(e.ColumnIndex).Name <> msField_Use_UN_Ross Then
                        ' Only columns that IsApplyFormatForColumn accepts are converted and
                        ' reformatted.
                        If IsApplyFormatForColumn(lnColIndex) Then
                            ' The cell is read back and converted, so text such as "12.5" becomes
                            ' a number before formatting.
                            lnValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(lnRowIndex).Cells(lnColIndex).Value)
                            If grdMasterFeeds.Columns(lnColIndex).Name <> msField_uNDF_For_CHO_C And grdMasterFeeds.Columns(lnColIndex).Name <> msField_Use_UN_Ross Then
                                ' Formats the stored value to six decimals, for example 12.5
                                ' becomes "12.500000" and 0.25 becomes "0.250000". Only a changed
                                ' text is set: Mono's grid raises this event also for an equal value.
                                If Not Format(lnValue, msNumber_Fromat).Equals(grdMasterFeeds.Rows(lnRowIndex).Cells(lnColIndex).Value) Then grdMasterFeeds.Rows(lnRowIndex).Cells(lnColIndex).Value = Format(lnValue, msNumber_Fromat)
                            End If
                        End If

                    End If

                End If
            End If

            ' Rows marked "-1" keep their marker unchanged whatever column is edited.
            If grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "-1" Then
            ElseIf grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "1" Or grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "0" Then
                ' Editing name, source or mill on a row marked "1" or "0" moves it to "12"; a row
                ' already at "12" stays there.
                If grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedName _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = msSourceID _
                Or grdMasterFeeds.Columns(e.ColumnIndex).Name = msMill_ID Then
                    ' This write raises CellValueChanged again for the marker column, which the
                    ' edit flags below ignore.
                    grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "12"
                End If
            End If


            ' The four starch-related flags are exclusive: editing one of these columns sets its
            ' flag and clears the other three, and edits to any other column leave all four
            ' unchanged.
            If Not mbDataLoading Then
                If grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_dStarch2 Then
                    mbdStarch2ValueChanged = True
                    mbdStarch7ValueChanged = False
                    mbCHO_B1_kdValueChanged = False
                    mbStarchValueChanged = False
                ElseIf grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.General_dStarch7 Then
                    mbdStarch2ValueChanged = False
                    mbdStarch7ValueChanged = True
                    mbCHO_B1_kdValueChanged = False
                    mbStarchValueChanged = False
                ElseIf grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.CHO_Starch Then
                    mbdStarch2ValueChanged = False
                    mbdStarch7ValueChanged = False
                    mbCHO_B1_kdValueChanged = False
                    mbStarchValueChanged = True
                ElseIf grdMasterFeeds.Columns(e.ColumnIndex).Name = cConstantsChemcalComponents.Rates_CHO_B1_kd Then
                    mbdStarch2ValueChanged = False
                    mbdStarch7ValueChanged = False
                    mbCHO_B1_kdValueChanged = True
                    mbStarchValueChanged = False
                End If
            End If
            'if dStarch2 or dStarch7 or starch value changed then flag will be true.
            '******************************************************************************************

            If Not mbDataGetting Then
                ' Edit flags are recorded only for rows marked "1", "0" or "12" and only outside
                ' data loading and getting.
                If Not mbDataLoading Then
                    If grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "1" Or grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "0" Or grdMasterFeeds.Rows(e.RowIndex).Cells(msChangedRow).Value = "12" Then
                        ' Price edits and all other edits are tracked in separate per-row arrays
                        ' indexed by grid row, so a row can be flagged for either or both.
                        If grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedPrice Then
                            ' Either array may be Nothing, in which case that kind of edit is
                            ' simply not recorded.
                            If Not msIsPriceEdited Is Nothing Then
                                msIsPriceEdited(e.RowIndex) = "T"
                            End If
                        Else
                            If Not msIsDetailsExceptPriceEdited Is Nothing Then
                                ' The select checkbox and the change marker column do not count as
                                ' detail edits, so ticking a row or updating its marker never
                                ' flags it.
                                If grdMasterFeeds.Columns(e.ColumnIndex).Name <> msSelect And grdMasterFeeds.Columns(e.ColumnIndex).Name <> msChangedRow Then
                                    msIsDetailsExceptPriceEdited(e.RowIndex) = "T"
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Sorts the feed table's DefaultView ascending by price update date when that header is
    ''' clicked, otherwise by LastUpdateDate, then reapplies the colour settings for the clicked
    ''' column.
    ''' </summary>
    Private Sub grdMasterFeeds_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdMasterFeeds.ColumnHeaderMouseClick

        Dim lColorSetting As New cColorSetting
        Dim lTempDataView As DataView
        Dim lTempDataTable As DataTable = Nothing

        Try
            lTempDataView = moMasterFeeds.FeedsDataTable.DefaultView


            'Sorting issue while edit price of the feed
            If grdMasterFeeds.Columns(e.ColumnIndex).Name = msPriceLastUpdateDate Then
                lTempDataView.Sort = msPriceLastUpdateDate & " ASC"
            Else
                lTempDataView.Sort = "LastUpdateDate ASC"
            End If
            ' ToTable copies the view's rows in the new sort order.
            lTempDataTable = lTempDataView.ToTable

            ' Runs after the view is sorted, so colours match the reordered rows.
            lColorSetting.ApplyColorSettings_AfterSortingColumn(grdMasterFeeds, e.ColumnIndex)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            lColorSetting = Nothing
        End Try


    End Sub
    ''' <summary>
    ''' Handling the event, even with an empty body, stops the grid from showing its default error
    ''' dialog; the bad value is not committed and no message appears.
    ''' </summary>
    Private Sub grdMasterFeeds_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdMasterFeeds.DataError
        'DataError occured when user enter the string value in Double column.
    End Sub


    ''' <summary>
    ''' The grid reuses its editing controls between cells, so each control is recorded in
    ''' moWiredEditControls after its handlers are attached; without that check every new edit would
    ''' add another copy and each key press would run the handlers repeatedly.
    ''' </summary>
    Private Sub grdMasterFeeds_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdMasterFeeds.EditingControlShowing

        Dim txtControl As TextBox = Nothing

        'Add Combobox events
        Dim cbControl As ComboBox = Nothing

        Try

            ' Text cells and combo cells get different handlers; other editing control types get
            ' none.
            If TypeOf (e.Control) Is TextBox Then

                txtControl = CType(e.Control, TextBox)

                If Not moWiredEditControls.Contains(txtControl) Then
                    ' KeyPress handlers run in the order added: ChangesDone and ChangeStatus run
                    ' before CheckNumericInput.
                    AddHandler txtControl.KeyPress, AddressOf ChangesDone
                    AddHandler txtControl.KeyPress, AddressOf ChangeStatus
                    AddHandler txtControl.KeyPress, AddressOf CheckNumericInput
                    ' KeyDown fires before KeyPress, so CheckKeyISAllowd sees each key before the
                    ' KeyPress handlers.
                    AddHandler txtControl.KeyDown, AddressOf CheckKeyISAllowd
                    moWiredEditControls.Add(txtControl)
                End If

            ElseIf TypeOf (e.Control) Is ComboBox Then

                cbControl = CType(e.Control, ComboBox)

                If Not moWiredEditControls.Contains(cbControl) Then
                    ' Added first, so Check_uNDF_For_CHO_C_TRUE runs before the change tracking on
                    ' each selection change.
                    AddHandler cbControl.SelectedIndexChanged, AddressOf Check_uNDF_For_CHO_C_TRUE
                    AddHandler cbControl.SelectedIndexChanged, AddressOf ChangesDone
                    AddHandler cbControl.SelectedIndexChanged, AddressOf ChangeStatus
                    moWiredEditControls.Add(cbControl)
                End If

            End If

        Catch ex As Exception
            ' A failure here is only passed to the handler; a control whose handlers were partly
            ' attached is not yet in the list and gets them all again on its next edit.
            moException.HandleException(ex)
        End Try

    End Sub


End Class
