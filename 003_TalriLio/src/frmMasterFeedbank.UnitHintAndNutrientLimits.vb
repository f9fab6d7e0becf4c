' Shows the measurement unit of whichever grid column the mouse is over, and checks nutrient
' values against a maximum before they may be saved. The mouse-move handler compares the hovered
' column's name first with a fixed set of non-nutrient columns, which clear the unit label, and
' then with each chemical component list. A matching component writes its metric or English unit,
' depending on the current unit setting. Both validators share mbDontSaveNutrientValue and
' btnSave.Enabled: each sets them from its own range check and returns the negation of that flag.
Imports LanriVex

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Enabled state is switched by both validators below, so Save is blocked while the last
    ''' checked nutrient value is over its maximum.
    ''' </summary>
    Friend WithEvents btnSave As System.Windows.Forms.Button

    '
    '-- KEY string value for MasterFeedBank or ID_FeedSamples TABLE
    '
    ''' <summary>
    ''' A price column with no unit shown on hover.
    ''' </summary>
    Private Const msFeedPrice As String = "Price"
    ''' <summary>
    ''' Like the other text columns named here, hovering over this column clears the unit label
    ''' rather than showing a unit.
    ''' </summary>
    Private Const msFeedIWP As String = "IWP"


    ''' <summary>
    ''' Lab and sample columns are matched by name in the mouse-move handler, so these strings must
    ''' equal the grid column names exactly.
    ''' </summary>
    Private Const msFeedLab As String = "Lab"
    Private Const msFeedLabSampleID As String = "LabSampleID"

    ''' <summary>
    ''' Tag and alternate ID columns also count as non-nutrient columns, with no unit shown on
    ''' hover.
    ''' </summary>
    Private Const msTAG_ID As String = "TAG_ID"
    Private Const msALT_ID_1 As String = "ALT_ID_1"
    Private Const msALT_ID_2 As String = "ALT_ID_2"
    Private Const msALT_ID_3 As String = "ALT_ID_3"
    Private Const msALT_ID_4 As String = "ALT_ID_4"

    ''' <summary>
    ''' True after the last checked value exceeded its maximum, False after an accepted value; both
    ''' validators return Not of this flag, so it outlives a single call.
    ''' </summary>
    Private mbDontSaveNutrientValue As Boolean

    ''' <summary>
    ''' The checks run in a fixed order: first the plain columns, then each component list in turn.
    ''' Only the plain-column match sets bFoundThat. A component match leaves only its own list, so
    ''' later lists are still searched, and a name found in several lists ends up showing the unit
    ''' from the last of them. A column matching nothing leaves the label as it was.
    ''' </summary>
    Private Sub grdMasterFeeds_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdMasterFeeds.CellMouseMove

        ' Set only when the hovered column is one of the non-nutrient columns, and then every
        ' component list search is skipped.
        Dim bFoundThat As Boolean = False
        ' The Catch is empty, so any exception while reading columns or components is swallowed
        ' and the label keeps its previous text.
        Try

            'Mod 20220601
            If (e.ColumnIndex > -1) Then
                ' The surrounding index check skips the row header, where DataGridView reports
                ' column index -1, before any Columns lookup. The long Or chain compares the
                ' hovered column name with every fixed text column.
                If (grdMasterFeeds.Columns(e.ColumnIndex).Name = msChangedRow Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedName Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedIWP Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedNote Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedNoteDesc Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedPrice Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedType Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msMill_ID Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedLab Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msFeedLabSampleID Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msSampleSubmissionDate Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msSampleSubmissionDates Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msTAG_ID Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msALT_ID_1 Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msALT_ID_2 Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msALT_ID_3 Or _
                    grdMasterFeeds.Columns(e.ColumnIndex).Name = msALT_ID_4) Then

                    ' The counter status is refreshed first, and then the unit text is blanked
                    ' because these columns have no unit.
                    SetCounterStatus()
                    lblStatusUnit.Text = ""
                    bFoundThat = True

                End If

                'Dry Matter
                If ((cChemicalComponent.General_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Walks the general component list looking for a component whose ComponentName
                    ' equals the column name.
                    For iAux As Integer = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.General_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            ' When the current unit setting is the metric label, the metric unit
                            ' is shown; any other setting falls through to the English unit.
                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                ' Leading spaces indent the unit inside the status label; this
                                ' list and most others use five.
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.General_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.General_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            ' Stops searching this list once a match is found, but the later lists
                            ' below are still checked.
                            Exit For
                        End If
                    Next iAux
                End If

                'Composition
                'AA
                If ((cChemicalComponent.AA_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Amino acid components are searched the same way as the general list.
                    For iAux As Integer = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.AA_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                ' Amino acid units are padded with ten spaces instead of the five
                                ' used for the other lists.
                                lblStatusUnit.Text = "          " & _
                                                     cChemicalComponent.AA_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "          " & _
                                                      cChemicalComponent.AA_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'Additive
                If ((cChemicalComponent.Additives_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Additive components are searched next, using the same name match and unit
                    ' choice.
                    For iAux As Integer = 0 To cChemicalComponent.Additives_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.Additives_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.Additives_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.Additives_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'BioAvails
                If ((cChemicalComponent.BioAvails_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Bioavailability components use the same name match and unit choice.
                    For iAux As Integer = 0 To cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.BioAvails_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.BioAvails_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.BioAvails_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'CHO
                If ((cChemicalComponent.CHO_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Carbohydrate components follow, with the same five-space padding.
                    For iAux As Integer = 0 To cChemicalComponent.CHO_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.CHO_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.CHO_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.CHO_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'FAT_ChemicalComponents
                If ((cChemicalComponent.FAT_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Fat components use the same lookup.
                    For iAux As Integer = 0 To cChemicalComponent.FAT_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.FAT_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.FAT_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.FAT_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'IDs_CHO_PRT
                If ((cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' The IDs_CHO_PRT list is searched the same way.
                    For iAux As Integer = 0 To cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'IDs_FAs
                If ((cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' The IDs_FAs list is searched the same way.
                    For iAux As Integer = 0 To cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'Mineral
                If ((cChemicalComponent.MINERAL_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Mineral components use the same lookup.
                    For iAux As Integer = 0 To cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.MINERAL_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.MINERAL_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.MINERAL_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'Mycotoxin
                If ((cChemicalComponent.Mycotoxin_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Mycotoxin components use the same lookup.
                    For iAux As Integer = 0 To cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'PROTINE
                If ((cChemicalComponent.PROTINE_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Protein components use the same lookup.
                    For iAux As Integer = 0 To cChemicalComponent.PROTINE_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.PROTINE_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.PROTINE_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.PROTINE_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If

                'Vitaminesg
                If ((cChemicalComponent.VITAMINES_ChemicalComponents.Count > 0) And (bFoundThat = False)) Then
                    ' Vitamin components are searched last, so a name also present in an earlier
                    ' list shows this list's unit.
                    For iAux As Integer = 0 To cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                        If (grdMasterFeeds.Columns(e.ColumnIndex).Name = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iAux).ComponentName) Then

                            SetCounterStatus()

                            If (cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label) Then
                                lblStatusUnit.Text = "     " & _
                                                     cChemicalComponent.VITAMINES_ChemicalComponents.Item(iAux).ComponentMetricUnit

                            Else
                                lblStatusUnit.Text = "     " & _
                                                      cChemicalComponent.VITAMINES_ChemicalComponents.Item(iAux).ComponentEnglishUnit
                            End If

                            Exit For
                        End If
                    Next iAux
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Checks the value being edited in a grid cell against dMaxValue. For example, with dMaxValue
    ''' 100, an entry of 120 shows a warning, cancels the edit, disables Save, sets the flag and
    ''' returns False. An entry of 80 enables Save, clears the flag and returns True. An entry of 0
    ''' is accepted without any range check.
    ''' </summary>
    Private Function Validate_NutrientValue(ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs, ByVal dMaxValue As Double) As Boolean

        ' Single, so the converted value is narrowed before it is compared with the Double
        ' maximum.
        Dim nValue As Single = 0
        ' Default result, which the Finally block replaces in every case.
        Validate_NutrientValue = True

        ' EditedFormattedValue is the text still being typed, not the committed cell value.
        ' Prefixing "" turns Nothing into an empty string before conversion.
        Try
            'Read value
            nValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)

            ' Zero skips the range check and, like any accepted value, enables Save again.
            If (nValue = 0) Then
                'Allow to save zero
                btnSave.Enabled = True

                mbDontSaveNutrientValue = False
            Else

                ' Only values strictly above the maximum are rejected, so a value equal to
                ' dMaxValue passes.
                If (nValue > dMaxValue) Then
                    ' Five parts (indexes 0 to 4) are concatenated into one message: column name,
                    ' space, localized text, space, maximum.
                    Dim sMessA(4) As String

                    sMessA(0) = grdMasterFeeds.Columns(e.ColumnIndex).Name
                    sMessA(1) = " "
                    sMessA(2) = mGlobal.GetLangString(755)
                    sMessA(3) = " "
                    ' The Double maximum is converted implicitly to text when it is stored in the
                    ' string array.
                    sMessA(4) = dMaxValue

                    'Value out of range
                    MessageBox.Show(String.Concat(sMessA), _
                                          mGlobal.gsMessageBox_Title, _
                                          MessageBoxButtons.OK, _
                                          MessageBoxIcon.Warning)

                    ' Cancelling the validation keeps the user in the cell until the value is
                    ' changed.
                    e.Cancel = True
                    btnSave.Enabled = False

                    ' Marks the form as holding an out-of-range value, and this turns the
                    ' function's result False through the Finally block.
                    mbDontSaveNutrientValue = True

                Else
                    ' An in-range value clears a block left by an earlier rejected value.
                    btnSave.Enabled = True

                    mbDontSaveNutrientValue = False

                End If

            End If

        Catch ex As Exception
            ' This result is overwritten by the Finally block. If the exception happens before the
            ' flag is touched, the flag keeps whatever value an earlier call left.
            Validate_NutrientValue = False

        Finally
            ' Ties the return value to the shared flag, so the result reflects the flag and not
            ' merely whether an exception happened.
            Validate_NutrientValue = (Not mbDontSaveNutrientValue)

        End Try

    End Function


    'Mod 20200915
    Private Function Validate_NutrientValueBeforePaste(ByVal nValue As Single, ByVal dMaxValue As Double) As Boolean

        ' The paste variant receives a value that is already converted. It shows no message and
        ' cancels nothing; it only updates Save and the flag.
        Validate_NutrientValueBeforePaste = True

        Try

            ' Unlike the edit validator, zero leaves the flag and the Save button as they were.
            ' Pasting 0 after a rejected value therefore still returns False.
            If (nValue = 0) Then
                'Allow to save zero
            Else

                If (nValue > dMaxValue) Then
                    ' With dMaxValue 50, a pasted 60 disables Save and sets the flag, so the
                    ' function returns False.
                    btnSave.Enabled = False

                    mbDontSaveNutrientValue = True

                Else
                    ' A pasted value from 0 up to dMaxValue (for example 40 when the maximum is
                    ' 50) re-enables Save and clears the flag.
                    btnSave.Enabled = True

                    mbDontSaveNutrientValue = False

                End If

            End If

        Catch ex As Exception
            ' As in the edit validator, the Finally block replaces this result with the negated
            ' flag.
            Validate_NutrientValueBeforePaste = False

        Finally
            ' The return value always mirrors the shared flag, including any value left by earlier
            ' calls when zero was passed.
            Validate_NutrientValueBeforePaste = (Not mbDontSaveNutrientValue)

        End Try

    End Function
    
End Class
