' Checks the chemical-component cells of one grid row against the MaxLimit of the matching
' component and returns True when no check fails. The row is scanned column by column from a fixed
' start index. Each column's header name is looked up in the General list, then the PROTINE, CHO,
' FAT, MINERAL, VITAMINES, AA, Rates, BioAvails and Additives lists, and finally the two IDs
' lists. One Boolean flag carries the outcome from list to list and from column to column, and
' each stage after General runs only while that flag is True. When a check fails, the column name
' is written back through the ByRef argument for the caller.
Option Explicit On


Imports PriroZo.cRegistry
Imports PriroZo.General
Imports PriroZo.MSExcel

Imports LanriVex.cDBConnection
Imports LanriVex.cFeedbankDB
Imports LanriVex.CERRequests
Imports LanriVex.cUser
Imports LanriVex.cConstantsChemcalComponents
Imports LanriVex.cChemicalComponent


Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Index of the first grid column the scan examines. Cells to its left are never checked, so
    ''' changing it shifts which columns are treated as component values.
    ''' </summary>
    Const miStartComponent_Column As Integer = 24


    ''' <summary>
    ''' Returns a boxed Boolean. The flag starts False and is reassigned only when a column name
    ''' matches a component. A row with 24 or fewer cells, or one whose scanned columns match no
    ''' component, therefore returns False. sNutrient is written only on a failed check, so its
    ''' incoming value survives when every check passes.
    ''' </summary>
    Private Function Validated_NutValuesBeforePaste(ByRef grdRow As DataGridViewRow, ByRef sNutrient As String) As Object
        '----------------------------------------
        'Get limits for chemical components 
        'and validate the nutrient values
        'that will be pasted
        '----------------------------------------
        Dim blnNutdataOkay As Boolean = False
        ' Any exception inside the scan lands in the Catch and makes the result False. One example
        ' is ToString on a cell whose Value is Nothing in the Rates stage.
        Try

            ' The inner component loops below use Exit For to leave only their own list. The Exit
            ' For statements placed directly in this loop's Else branches end the whole column
            ' scan.
            For iCol As Integer = miStartComponent_Column To grdRow.Cells.Count - 1
                ' An empty list skips its stage and leaves the flag as the previous column or
                ' stage set it.
                If General_ChemicalComponents.Count > 0 Then
                    For iI As Integer = 0 To General_ChemicalComponents.Count - 1
                        'Get Nutrient
                        Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                        ' Only a name match lets a General component reassign the flag. A column
                        ' that matches nothing here keeps the result of the last check made.
                        If sNutName = General_ChemicalComponents(iI).ComponentName Then
                            If grdRow.Cells(iCol).OwningColumn.Name = LanriVex.cConstantsChemcalComponents.General_Density Then
                                ' Continue For applies to the inner component loop, not the column
                                ' loop. Density and Vegetable_Fat columns are therefore exempt
                                ' only from the General limits, and a later list holding the same
                                ' name would still check them.
                                Continue For
                            ElseIf grdRow.Cells(iCol).OwningColumn.Name = LanriVex.cConstantsChemcalComponents.General_Vegetable_Fat Then
                                Continue For
                            Else
                                ' EditedFormattedValue is passed so that the cell's current
                                ' edited, formatted value is compared with MaxLimit rather than a
                                ' committed Value.
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, General_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    ' Records the failing column and leaves the General list. The
                                    ' test after this stage then ends the column scan.
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                End If

                'Continue Loop
                If blnNutdataOkay Then

                    ' Reached only when the flag is True after the General stage. Its Else branch
                    ' ends the scan when the flag is False.
                    If PROTINE_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To PROTINE_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = PROTINE_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, PROTINE_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                Else
                    ' Stops scanning further columns, so a General failure is returned as False
                    ' together with the column name already stored in sNutrient.
                    Exit For
                End If

                ' The flag entering the CHO stage carries the PROTINE result. The Else of this
                ' test is therefore what ends the scan after a PROTINE failure.
                If blnNutdataOkay Then
                    If CHO_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To CHO_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = CHO_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, CHO_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            ElseIf grdRow.Cells(iCol).OwningColumn.Name = GetLangString(712) And CHO_ChemicalComponents(iI).ComponentName = LanriVex.cConstantsChemcalComponents.CHO_peNDF Then ' could also be OSE in column
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, CHO_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                Else
                    ' Ends the scan after a PROTINE failure. From the CHO stage on there is no
                    ' Else branch, so a failure there only skips the remaining stages of the
                    ' current column, and the loop moves on to the next column.
                    Exit For
                End If

                If blnNutdataOkay Then
                    ' Each remaining stage repeats the same pattern: look up the column name in
                    ' its list and check the cell against that entry's MaxLimit, but only while
                    ' the flag is still True.
                    If FAT_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To FAT_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = FAT_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, FAT_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                If blnNutdataOkay Then
                    If MINERAL_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To MINERAL_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = MINERAL_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, MINERAL_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                If blnNutdataOkay Then
                    If VITAMINES_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To VITAMINES_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = VITAMINES_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, VITAMINES_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                If blnNutdataOkay Then
                    If AA_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To AA_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = AA_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, AA_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                ' The Rates stage is the only one that inspects the raw Value before deciding
                ' whether to run the limit check.
                If blnNutdataOkay Then
                    If Rates_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To Rates_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = Rates_ChemicalComponents(iI).ComponentName Then
                                ' Cells whose Value text is NA are not checked. For example, NA is
                                ' skipped, and the text True is skipped by the Boolean test below.
                                ' The text 12.5 fails Boolean.TryParse and is checked against the
                                ' component's MaxLimit.
                                If Not grdRow.Cells(iCol).Value.ToString().Equals("NA") Then
                                    ' Cells holding True or False are not range-checked. A
                                    ' Boolean value or the text True or False counts as such.
                                    If Not (TypeOf grdRow.Cells(iCol).Value Is Boolean OrElse Boolean.TryParse(grdRow.Cells(iCol).Value.ToString(), Nothing)) Then
                                        ' The check is still made on EditedFormattedValue, even
                                        ' though the skip decisions above look at Value.
                                        blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, Rates_ChemicalComponents(iI).MaxLimit)
                                        If Not blnNutdataOkay Then
                                            sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If

                If blnNutdataOkay Then
                    ' Like the other stages, a failure here stores the column name and ends only
                    ' this list's loop, not the column scan.
                    If BioAvails_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To BioAvails_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = BioAvails_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, BioAvails_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                If blnNutdataOkay Then
                    If Additives_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To Additives_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = Additives_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, Additives_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                ' A column whose name appears in several lists is checked once per list, each time
                ' against that list's own MaxLimit. Passing every list leaves the flag True for
                ' the next column.
                If blnNutdataOkay Then
                    If IDs_FAs_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To IDs_FAs_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = IDs_FAs_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, IDs_FAs_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If

                ' This is the last stage for a column. Its result becomes the flag carried into
                ' the next column's General lookup.
                If blnNutdataOkay Then
                    If IDs_CHO_PRT_ChemicalComponents.Count > 0 Then
                        For iI As Integer = 0 To IDs_CHO_PRT_ChemicalComponents.Count - 1
                            'Get Nutrient
                            Dim sNutName As String = grdRow.Cells(iCol).OwningColumn.Name
                            If sNutName = IDs_CHO_PRT_ChemicalComponents(iI).ComponentName Then
                                blnNutdataOkay = Validate_NutrientValueBeforePaste(grdRow.Cells(iCol).EditedFormattedValue, IDs_CHO_PRT_ChemicalComponents(iI).MaxLimit)
                                If Not blnNutdataOkay Then
                                    sNutrient = grdRow.Cells(iCol).OwningColumn.Name
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If
            Next
        Catch ex As Exception
            ' HandleException receives the error before the flag is forced to False. sNutrient is
            ' not changed on this path.
            moException.HandleException(ex)
            blnNutdataOkay = False
        Finally
            ' Assigning the function name in Finally sets the return value on both the normal path
            ' and the exception path. After an exception, False is returned.
            Validated_NutValuesBeforePaste = blnNutdataOkay
        End Try

    End Function
End Class
