' Copies one amino acid, mineral or vitamin value for a feed from the user's feedbank object into
' a single cell of the report grid. Three functions follow the same path: the grid row index also
' picks the entry in moUserFeedbank.FeedChemicalComponent, a Select Case on the component code
' string picks which property of that entry to read, and the caller's column index names the
' target cell. Because one index serves both the grid and the feedbank, grid row N must describe
' the same feed as component N. Each function returns True when it finishes and False after
' handing any exception to moException.
Imports PriroZo
Imports LanriVex.AminoAcidsConstants
Imports System.Windows.Forms


Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form


#Region "FillChemicalComponent_GrdFB related methodes"
    ''' <summary>
    ''' Writes the amino acid value named by sChemicalComp into cell iColumnIndex of grid row
    ''' iGrdRowIndex. For example, row 3, column 5 and the AA_LYS code put
    ''' FeedChemicalComponent(3).AA_LYS into cell 5 of row 3. A code that matches no case leaves the
    ''' cell as it was, and the function still returns True, so True does not prove that a value was
    ''' written.
    ''' </summary>
    Private Function FillChemicalComponent_AA(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' A row or column index outside the grid throws inside this block, so the error goes to
        ' the Catch below and is not raised to the caller.
        Try
            ' The same iGrdRowIndex addresses both the grid row and the feedbank component.
            ' Adding, removing or sorting grid rows without doing the same to the feedbank would
            ' put another feed's values in this row.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' The incoming code is compared as a string against the shared component
                ' constants. A code from another group, such as a mineral code, simply falls
                ' through with no write.
                Select Case sChemicalComp
                    Case LanriVex.cConstantsChemcalComponents.AA_ARG
                        ' The property value goes into the cell unchanged. Any rounding or unit
                        ' display is left to the grid's own cell formatting.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_ARG
                    Case LanriVex.cConstantsChemcalComponents.AA_HIS
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_HIS
                    Case LanriVex.cConstantsChemcalComponents.AA_ILE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_ILE
                    Case LanriVex.cConstantsChemcalComponents.AA_LEU
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_LEU
                    Case LanriVex.cConstantsChemcalComponents.AA_LYS
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_LYS
                    Case LanriVex.cConstantsChemcalComponents.AA_MET
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_MET
                    Case LanriVex.cConstantsChemcalComponents.AA_PHE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_PHE
                    Case LanriVex.cConstantsChemcalComponents.AA_THR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_THR
                    Case LanriVex.cConstantsChemcalComponents.AA_TRP
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_TRP
                    Case LanriVex.cConstantsChemcalComponents.AA_VAL
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).AA_VAL
                End Select
            End With

            ' This line is reached whether or not a case matched, so callers that must know a cell
            ' was filled have to check the code themselves.
            Return True
        Catch ex As Exception
            ' Assigning to the function name sets the return value without leaving the function.
            ' Execution falls through to the end after the exception is handled, so the caller
            ' gets False.
            FillChemicalComponent_AA = False
            ' The exception is passed to the form's shared handler instead of being rethrown.
            ' Callers must test the Boolean result if a failed fill should stop further work.
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Mineral counterpart of the amino acid fill, with the same index pairing and the same
    ''' True-on-no-match behaviour. The Cobolt code is spelled as the constant spells it, and it
    ''' must match the caller's string exactly to reach its case.
    ''' </summary>
    Private Function FillChemicalComponent_Mineral(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' Failures from the grid indexer or the feedbank lookup end in the Catch, which reports
        ' them and returns False.
        Try
            ' Row iGrdRowIndex of the grid and entry iGrdRowIndex of the feedbank components are
            ' taken to be the same feed.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Mineral_Organic_Fe and Mineral_P_avail are handled here with the other minerals.
                ' The other organic trace elements are not; their codes belong to the vitamin fill
                ' below.
                Select Case sChemicalComp
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Calcium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Calcium
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Chlorine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Chlorine
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Cobolt
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Cobolt
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Copper
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Copper
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Iodine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Iodine
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Iron
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Iron
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Magnesium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Magnesium
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Manganese
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Manganese
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Phosphorus
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Phosphorus
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Potassium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Potassium
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Selenium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Selenium
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Sodium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Sodium
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Sulfur
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Sulfur
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Zinc
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Zinc
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Molybdenum
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Molybdenum
                    Case LanriVex.cConstantsChemcalComponents.Mineral_Organic_Fe
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_Organic_Fe
                    Case LanriVex.cConstantsChemcalComponents.Mineral_P_avail
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mineral_P_avail
                End Select
            End With

            ' Returned even when sChemicalComp matched none of the mineral codes.
            Return True
        Catch ex As Exception
            ' Sets the False result before the handler runs. The function then ends normally and
            ' does not rethrow.
            FillChemicalComponent_Mineral = False
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Vitamin counterpart of the two fills above. Its cases also include organic chromium, zinc,
    ''' copper, manganese, selenium and cobalt, and plain chromium, so a caller must send those
    ''' codes here and not to the mineral fill, or the cell stays empty.
    ''' </summary>
    Private Function FillChemicalComponent_Vitamines(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' As in the other fills, an index outside the grid throws here and is turned into a False
        ' return.
        Try
            ' The grid row and the feedbank component share iGrdRowIndex, so the two lists must be
            ' kept in the same order.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Vitamin A, D and E have their own codes, separate from Vit_Natural_Vit_E,
                ' Vit_Beta_Carotene and Vit_Carotene. Each code fills its cell only from its own
                ' property.
                Select Case sChemicalComp
                    Case LanriVex.cConstantsChemcalComponents.Vit_Vitamin_A
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Vitamin_A
                    Case LanriVex.cConstantsChemcalComponents.Vit_Vitamin_D
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Vitamin_D
                    Case LanriVex.cConstantsChemcalComponents.Vit_Vitamin_E
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Vitamin_E
                    Case LanriVex.cConstantsChemcalComponents.Vit_Niacin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Niacin
                    Case LanriVex.cConstantsChemcalComponents.Vit_Biotin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Biotin
                    Case LanriVex.cConstantsChemcalComponents.Vit_Choline
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Choline
                    Case LanriVex.cConstantsChemcalComponents.Vit_Chromium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Chromium
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Chromium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Chromium
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Zinc
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Zinc
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Copper
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Copper
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Manganese
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Manganese
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Selenium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Selenium
                    Case LanriVex.cConstantsChemcalComponents.Vit_Organic_Cobalt
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Organic_Cobalt
                    Case LanriVex.cConstantsChemcalComponents.Vit_Beta_Carotene
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Beta_Carotene
                    Case LanriVex.cConstantsChemcalComponents.Vit_Carotene
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Carotene
                    Case LanriVex.cConstantsChemcalComponents.Vit_Natural_Vit_E
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Natural_Vit_E
                    Case LanriVex.cConstantsChemcalComponents.Vit_Thiamine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Thiamine
                    Case LanriVex.cConstantsChemcalComponents.Vit_Vit_C
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Vit_C
                    Case LanriVex.cConstantsChemcalComponents.Vit_Vit_B12
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Vit_B12
                    Case LanriVex.cConstantsChemcalComponents.Vit_Menadione
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Menadione
                    Case LanriVex.cConstantsChemcalComponents.Vit_FolicAcid
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_FolicAcid
                    Case LanriVex.cConstantsChemcalComponents.Vit_PantothenicAcid
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_PantothenicAcid
                    Case LanriVex.cConstantsChemcalComponents.Vit_Pyridoxine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Pyridoxine
                    Case LanriVex.cConstantsChemcalComponents.Vit_Riboflavin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Vit_Riboflavin
                End Select
            End With

            ' True here means only that no exception happened, not that a vitamin code matched.
            Return True
        Catch ex As Exception
            ' The False result is set before reporting, and the function returns it after the
            ' handler finishes.
            FillChemicalComponent_Vitamines = False
            moException.HandleException(ex)
        End Try
    End Function

#End Region

End Class
