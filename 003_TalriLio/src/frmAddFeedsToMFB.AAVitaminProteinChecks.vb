' Checks a feed's chemical composition, one group at a time, against upper limits held in shared
' tables on LanriVex.cChemicalComponent. The five groups are amino acids, additives, vitamins,
' rates and protein. Each function reads one property of the passed cFeedChemicalComponent per
' component, finds the matching table entry by its cChemicalCompEnum value, and requires the
' property to be at most that entry's MaxLimit. The comparisons run in a fixed order and stop at
' the first component over its limit, so a function returns True only when every listed component
' passes. The functions share no state apart from the form's moException handler, which receives
' any exception. None of them calls another, so a caller that needs the whole feed checked must
' call each group function and combine the results itself.
Option Strict Off
Option Explicit On

Partial Public Class frmAddFeedsToMFB
	Inherits System.Windows.Forms.Form

#Region " Private Method(s)"


    ''' <summary>
    ''' Returns True only when each of the ten amino-acid values is no greater than its MaxLimit in
    ''' AA_ChemicalComponents. A value exactly equal to its limit passes. Only the upper bound is
    ''' compared, so zero or negative values are accepted here. The feed object is passed ByRef but
    ''' is only read, never reassigned.
    ''' </summary>
    Private Function CheckAAComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        ' blnReturn starts True and every comparison after the first runs only while it is still
        ' True, so an exception can only arise while blnReturn is True. The Catch block then
        ' sets it False, and a feed whose check threw is reported as not within limits.
        Dim blnReturn As Boolean = True
        Try
            '---------------AA------------------------
            blnReturn = oFeedChemicalComponent.AA_ARG <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_ARG).MaxLimit
            ' Example: if AA_ARG is 5.2 and its MaxLimit is 4.0, blnReturn is already False at
            ' this point. This If and every later one is then skipped without reading HIS through
            ' VAL, and the function returns False.
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_HIS <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_HIS).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_ILE <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_ILE).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_LEU <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_LEU).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_LYS <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_LYS).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_MET <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_MET).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_PHE <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_PHE).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_THR <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_THR).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_TRP <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_TRP).MaxLimit
            ' VAL is the last amino acid compared. Reaching the end with blnReturn still True
            ' means all ten values were at or under their limits.
            If blnReturn Then blnReturn = oFeedChemicalComponent.AA_VAL <= LanriVex.cChemicalComponent.AA_ChemicalComponents(LanriVex.cChemicalCompEnum.AA_VAL).MaxLimit
        Catch ex As Exception
            blnReturn = False
            ' The exception goes to the form's moException handler and is not rethrown, so the
            ' caller sees only the False result.
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name inside Finally sets the returned value on both paths:
            ' after the Try runs to its end, or after the Catch has reset blnReturn.
            CheckAAComponentValue = blnReturn
        End Try
    End Function

    ''' <summary>
    ''' Applies the same short-circuit pattern to seventeen additive values, checked against
    ''' Additives_ChemicalComponents. It returns True only if all seventeen are at or under their
    ''' limits.
    ''' </summary>
    Private Function CheckAdditiveComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        Dim blnReturn As Boolean = True
        Try
            '--------------ADDITIVE----------------------
            blnReturn = oFeedChemicalComponent.ADDITIVES_Chlortetracycline <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Chlortetracycline).MaxLimit
            ' The order of these lines changes only which properties are read before a failure.
            ' The result is the same AND of all comparisons in any order, unless a property or
            ' table read that is skipped in one order would throw in another.
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Monensin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Monensin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Yeast <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Yeast).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Beta_Agonist <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Beta_Agonist).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Lasalocid <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Lasalocid).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Decoquinate <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Decoquinate).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Virginiamycin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Virginiamycin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Aureomycin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Aureomycin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Oxytetracycline <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Oxytetracycline).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Salinomycin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Salinomycin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Enzymes <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Enzymes).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_BMD <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_BMD).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Sulfamethazine <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Sulfamethazine).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Laidlomycin <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Laidlomycin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Poloxalene <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Poloxalene).MaxLimit
            ' Ractopamine is the last additive compared. Adding an additive means adding both a
            ' property comparison here and a matching entry in the Additives table.
            If blnReturn Then blnReturn = oFeedChemicalComponent.ADDITIVES_Ractopamine <= LanriVex.cChemicalComponent.Additives_ChemicalComponents(LanriVex.cChemicalCompEnum.ADDITIVES_Ractopamine).MaxLimit
        Catch ex As Exception
            ' A Nothing feed object fails at the first property read and ends up here. The caller
            ' therefore cannot tell it apart from an additive that is over its limit.
            blnReturn = False
            moException.HandleException(ex)
        Finally
            CheckAdditiveComponentValue = blnReturn
        End Try

    End Function

    ''' <summary>
    ''' Compares twenty-four values against VITAMINES_ChemicalComponents. Besides vitamins, this
    ''' table also holds the chromium and organic mineral entries, so those minerals are limited
    ''' here and not in a separate group.
    ''' </summary>
    Private Function CheckVitaminComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        Dim blnReturn As Boolean = True
        Try
            '--------------Vitamines----------------------
            blnReturn = oFeedChemicalComponent.Vit_Beta_Carotene <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Beta_Carotene).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Biotin <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Biotin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Carotene <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Carotene).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Choline <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Choline).MaxLimit
            ' Vit_Chromium here and Vit_Organic_Chromium below are separate properties with
            ' separate table entries. A feed can pass one and fail the other.
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Chromium <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Chromium).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Natural_Vit_E <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Natural_Vit_E).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Niacin <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Niacin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Chromium <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Chromium).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Cobalt <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Cobalt).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Copper <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Copper).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Manganese <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Manganese).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Selenium <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Selenium).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Organic_Zinc <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Organic_Zinc).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Thiamine <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Thiamine).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Vitamin_A <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Vitamin_A).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Vitamin_D <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Vitamin_D).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Vitamin_E <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Vitamin_E).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Vit_C <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Vit_C).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Vit_B12 <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Vit_B12).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_PantothenicAcid <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_PantothenicAcid).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Pyridoxine <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Pyridoxine).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Riboflavin <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Riboflavin).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_FolicAcid <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_FolicAcid).MaxLimit
            ' Menadione is the last of the twenty-four comparisons. When it is reached with
            ' blnReturn True, every earlier vitamin value has passed.
            If blnReturn Then blnReturn = oFeedChemicalComponent.Vit_Menadione <= LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(LanriVex.cChemicalCompEnum.Vit_Menadione).MaxLimit
        Catch ex As Exception
            blnReturn = False
            ' Errors from the vitamin table or properties are reported through the same handler as
            ' the other groups, so the message alone does not show which group's check failed.
            moException.HandleException(ex)
        Finally
            ' The caller gets a single Boolean and no indication of which vitamin, if any, was
            ' over its limit.
            CheckVitaminComponentValue = blnReturn
        End Try
    End Function

    ''' <summary>
    ''' Checks thirteen rate values against Rates_ChemicalComponents: eight carbohydrate entries (A1
    ''' to A4, B1 to B3, C) followed by five protein entries (A, B1 to B3, C).
    ''' </summary>
    Private Function CheckRatesComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        Dim blnReturn As Boolean = True
        Try
            '--------------Rates----------------------
            blnReturn = oFeedChemicalComponent.Rates_CHO_A1_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_A1_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_A2_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_A2_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_A3_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_A3_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_A4_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_A4_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_B1_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_B1_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_B2_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_B2_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_B3_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_B3_kd).MaxLimit
            ' The carbohydrate rates above and the protein rates below share one Rates table and
            ' one flag. A single over-limit value in either half makes the whole group False and
            ' skips the rest.
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_CHO_C_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_CHO_C_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_PRT_A_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_PRT_A_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_PRT_B1_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_PRT_B1_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_PRT_B2_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_PRT_B2_kd).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_PRT_B3_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_PRT_B3_kd).MaxLimit
            ' Rates_PRT_C_kd is the last comparison. Only a run that reaches this line with
            ' blnReturn True can return True.
            If blnReturn Then blnReturn = oFeedChemicalComponent.Rates_PRT_C_kd <= LanriVex.cChemicalComponent.Rates_ChemicalComponents(LanriVex.cChemicalCompEnum.Rates_PRT_C_kd).MaxLimit
        Catch ex As Exception
            blnReturn = False
            ' The exception is handled here and not passed on, so the code calling this check
            ' carries on with a False result instead of stopping.
            moException.HandleException(ex)
        Finally
            CheckRatesComponentValue = blnReturn
        End Try

    End Function

    ''' <summary>
    ''' Checks the five protein values, CP, NDIPCP, NH3, SP and ADIP, against
    ''' PROTINE_ChemicalComponents in that order, and returns False at the first one above its
    ''' MaxLimit.
    ''' </summary>
    Private Function CheckProteinComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        Dim blnReturn As Boolean = True
        Try
            '--------------Protine----------------------
            blnReturn = oFeedChemicalComponent.Protine_CP <= LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(LanriVex.cChemicalCompEnum.Protine_CP).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Protine_NDIPCP <= LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(LanriVex.cChemicalCompEnum.Protine_NDIPCP).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Protine_NH3 <= LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(LanriVex.cChemicalCompEnum.Protine_NH3).MaxLimit
            If blnReturn Then blnReturn = oFeedChemicalComponent.Protine_SP <= LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(LanriVex.cChemicalCompEnum.Protine_SP).MaxLimit
            ' ADIP is the last protein value compared.
            If blnReturn Then blnReturn = oFeedChemicalComponent.Protine_ADIP <= LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(LanriVex.cChemicalCompEnum.Protine_ADIP).MaxLimit
        Catch ex As Exception
            blnReturn = False
            ' As in each group check, the handler is called only when an exception occurs. A value
            ' over its limit returns False without any report.
            moException.HandleException(ex)
        Finally
            ' Whichever path was taken, the caller receives one Boolean. Neither which of the five
            ' protein values failed nor whether an exception occurred is reported back.
            CheckProteinComponentValue = blnReturn
        End Try
    End Function

#End Region

End Class
