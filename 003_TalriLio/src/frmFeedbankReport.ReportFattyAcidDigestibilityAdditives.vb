' Writes one feed's chemical component value into a single cell of the report's current section,
' for two groups of components: the IDFA values and the ADDITIVES values. Each function compares a
' component key string against the constants in cConstantsChemcalComponents, reads the matching
' property of the feed at iFeedIndex in moUserFeedbank.FeedChemicalComponent, and formats it with
' msNumberFormat. That text goes into moReport.CurrentSection at the given column and row. Both
' functions rely on form-level state they share with the rest of the partial class (moReport,
' moUserFeedbank, msNumberFormat, moException), so the section must be current and the feedbank
' loaded before either is called. A key with no matching Case writes nothing but still returns
' True, and any exception is passed to moException.HandleException and yields False.
Imports System.Math

Imports ZenroMex
Imports PriroZo
Imports ElsaNix
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Dim"
#End Region

#Region "Useful Functions"

    ''' <summary>
    ''' Fills one report cell with the IDFA value named by sChemicalComp for the feed at iFeedIndex.
    ''' The caller chooses both the cell (iRptColumnIndex, iReportRowIndex) and the feed; this
    ''' function only maps the key to a property and formats it. It returns True once the Select
    ''' finishes, whether or not a cell was written, and False only when an exception was raised and
    ''' handled.
    ''' </summary>
    Private Function FillChemicalComponent_IDFAS_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure : FillChemicalComponent_IDFAS_InReport
        ' DateTime  : March 30, 2016
        ' Purpose   : This function will fill the Chemical Component Information in the report
        '
        ' Changes:
        ' Date      Reason
        ' 03-30-2016 New Procedure
        '---------------------------------------------------------------------------------------
        Try

            ' All writes go to whichever section is current when the call is made, so the caller
            ' must make the intended section current before calling; otherwise the value lands in
            ' another section at the same coordinates.
            With moReport.CurrentSection

                ' The key is matched by string equality against each constant in turn, and only
                ' the first matching Case runs. A key that matches none of these constants, for
                ' example an ADDITIVES key passed here by mistake, falls through with no write, so
                ' the cell keeps whatever it already held.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.IDFA_Adj_Factor
                        ' Format turns the numeric property into text using the shared
                        ' msNumberFormat pattern, so every IDFA cell uses the same rounding and
                        ' layout. With a pattern such as "0.00", a stored 0.8765 would appear as
                        ' 0.88. Changing msNumberFormat elsewhere changes every cell this function
                        ' writes.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_Adj_Factor, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C12_0
                        ' Each remaining Case follows the same pattern: the constant and the
                        ' property share a name, and the property is read from the same feed
                        ' index. Adding a component means adding a constant, a property and a
                        ' Case, or the key silently writes nothing.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C12_0, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C14_0
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C14_0, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C16_0
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C16_0, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C16_1
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C16_1, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_0
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_0, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_1_Cis
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Cis, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_1_Trans
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Trans, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_2, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_3
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_3, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_FAT
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_FAT, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_Lipolysis_Rate
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_Lipolysis_Rate, msNumberFormat)

                    ' Members ending in _ID are read and formatted the same way as the others, so
                    ' they must hold values that Format can treat as numbers under msNumberFormat.
                    Case cConstantsChemcalComponents.IDFA_OtherLipid_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_OtherLipid_ID, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_Ash
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_Ash, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_C18_4_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_C18_4_ID, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_DHA_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_DHA_ID, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_DPA_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_DPA_ID, msNumberFormat)

                    Case cConstantsChemcalComponents.IDFA_EPA_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDFA_EPA_ID, msNumberFormat)
                End Select

            End With

            ' True only means no exception occurred. It does not confirm that sChemicalComp
            ' matched a Case, so a caller cannot use it to detect an unknown key.
            Return True
        Catch ex As Exception
            ' Failures from indexing FeedChemicalComponent with iFeedIndex, from reading the
            ' property, or from setting CellValue all end up here. They are reported through the
            ' shared handler instead of being rethrown, so the caller sees only the False return
            ' and the report build can continue.
            Call moException.HandleException(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills one report cell with the ADDITIVES value named by sChemicalComp for the feed at
    ''' iFeedIndex, mirroring the IDFA function but over the additive constants and properties. The
    ''' two functions cover separate key sets, so the caller must send each key to the function
    ''' whose Select lists it. The return follows the same rule: True when no exception occurred,
    ''' matched or not, and False after the handler runs.
    ''' </summary>
    Private Function FillChemicalComponent_Additives_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure : FillChemicalComponent_ADDITIVES_InReport
        ' DateTime  : March 30, 2016
        ' Purpose   : This function will fill the Chemical Component Information in the report
        '
        ' Changes:
        ' Date      Reason
        ' 03-30-2016 New Procedure
        '---------------------------------------------------------------------------------------
        Try

            ' As in the IDFA function, the target is the section that is current at call time, so
            ' the caller controls where the value lands through the report's section state.
            With moReport.CurrentSection

                ' Keys are compared in the order listed, and the first equal constant wins. The
                ' order does not matter while every constant has a distinct value; an unlisted key
                ' writes nothing and leaves the cell as it was.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.ADDITIVES_Aureomycin
                        ' The value is formatted with the same msNumberFormat used for IDFA cells,
                        ' so additive and IDFA columns display with one shared pattern.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Aureomycin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Beta_Agonist, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Chlortetracycline, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Decoquinate
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Decoquinate, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Enzymes
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Enzymes, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Flavor
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Flavor, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Lasalocid
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Lasalocid, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Monensin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Monensin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Oxytetracycline, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Pigment
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Pigment, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Salinomycin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Salinomycin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Toxin_Binders, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Virginiamycin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Yeast
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Yeast, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Zinc_Bacitracin, msNumberFormat)

                    ' These later Cases behave exactly like the earlier ones. Their place in the
                    ' list changes nothing about the result, because each constant selects exactly
                    ' one property.
                    Case cConstantsChemcalComponents.ADDITIVES_Altosid
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Altosid, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Amprolium
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Amprolium, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Bambermycin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Bambermycin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Clarifly
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Clarifly, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_EDDI
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_EDDI, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Fenbendazole
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Fenbendazole, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_MGA
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_MGA, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Neomycin_Base
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Neomycin_Base, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Rabon
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Rabon, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Rumatel
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Rumatel, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Tilmicosin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Tilmicosin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Tylosin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Tylosin, msNumberFormat)

                    ' Each property read here uses iFeedIndex unchanged. An index outside what
                    ' FeedChemicalComponent accepts raises an exception that the Catch block turns
                    ' into a False return.
                    Case cConstantsChemcalComponents.ADDITIVES_Zilpaterol
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Zilpaterol, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_BMD
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_BMD, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Sulfamethazine
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Sulfamethazine, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Laidlomycin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Laidlomycin, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Poloxalene
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Poloxalene, msNumberFormat)

                    Case cConstantsChemcalComponents.ADDITIVES_Ractopamine
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).ADDITIVES_Ractopamine, msNumberFormat)

                End Select

            End With

            ' Reaching this line means the Select and any write completed without an exception. It
            ' does not show that a Case matched.
            Return True
        Catch ex As Exception
            ' The exception goes to the form's shared handler and is not rethrown, so the cell may
            ' be left unwritten while the caller carries on based only on the False return.
            Call moException.HandleException(ex)
            Return False
        End Try
    End Function
#End Region

End Class
