' Adds one feed's contribution to a composite's running totals for four groups of fields: vitamins
' and organic minerals, rates, IDS values and IDFA values. There is one private routine per group,
' and each takes a composite index and a feed index. Each routine reads the feed's values from
' mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex) and converts
' each one through CalculateEachChemicalComponetValue, or through its _Vitamines variant for
' paired fields. It then adds the result onto the composite's DM or FED record, chosen by the
' shared muDoCalculationFor setting. Because these routines only add, the caller must reset the
' record first and call once per feed; errors go to moException.HandleException.
Option Explicit On 

Imports System.Collections.ObjectModel


Partial Public Class cComposite_Master
    Inherits cComposite

#Region "Declaration"
#End Region


    ''' <summary>
    ''' Adds feed iFeedIndex's vitamin and organic-mineral values into composite iCompIndex's
    ''' totals, 24 fields per branch. Most fields go through CalculateEachChemicalComponetValue
    ''' alone. The six organic mineral fields and Vit_Natural_Vit_E go through
    ''' CalculateEachChemicalComponetValue_Vitamines, which also receives the feed's matching total
    ''' value. Example: if the composite's Vit_Biotin already holds 0.5 from earlier feeds and the
    ''' helper returns 0.2 for this feed, Vit_Biotin becomes 0.7.
    ''' </summary>
    Private Sub CalculateVitamineGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' The whole body is guarded. If a line fails part way, for example because an index is
        ' outside either collection, the fields already updated keep their additions and the
        ' remaining lines are skipped before the error is reported.
        Try
            ' The outer With names the DM record, but it only receives writes when the AsDM branch
            ' runs. The Else branch opens an inner With that takes over every leading-dot
            ' reference.
            With Me.CompositeChemicalComponent_DM(iCompIndex)
                ' Only AsDM sends the additions to the DM record; any other value of
                ' muDoCalculationFor sends them to FED. Each call fills exactly one record, so the
                ' setting must stay the same for every feed of a pass. Otherwise the totals end up
                ' split between DM and FED.
                If muDoCalculationFor = CalculationAsPer.AsDM Then

                    ' Each line reads the composite's current total, adds this feed's converted
                    ' value and writes the sum back; the routine itself does no weighting. The
                    ' helper also receives both indexes, so its result may depend on this feed's
                    ' place in the composite and not only on the value passed. iCompIndex must
                    ' address the same composite in CompositeChemicalComponent_DM and in
                    ' mColMasterComposites.
                    .Vit_Biotin = .Vit_Biotin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Biotin)
                    .Vit_Choline = .Vit_Choline + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Choline)
                    ' Vit_Chromium is accumulated here on its own. The feed's raw Vit_Chromium is
                    ' read again below as the second value for Vit_Organic_Chromium.
                    .Vit_Chromium = .Vit_Chromium + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Chromium)
                    .Vit_Niacin = .Vit_Niacin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Niacin)

                    ' For paired fields, the first value is the feed's organic amount and the
                    ' second is the feed's matching total: Vit_Chromium here, or a Mineral_ field
                    ' for the other minerals. Both are read straight from the feed record, not
                    ' from the composite's running totals. How the two values combine is decided
                    ' inside CalculateEachChemicalComponetValue_Vitamines.
                    .Vit_Organic_Chromium = .Vit_Organic_Chromium + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Chromium, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Chromium)
                    ' Cobalt pairs with the feed field spelled Mineral_Cobolt. Any rename of that
                    ' field has to be mirrored here and in the FED branch.
                    .Vit_Organic_Cobalt = .Vit_Organic_Cobalt + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Cobalt, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Cobolt)
                    .Vit_Organic_Copper = .Vit_Organic_Copper + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Copper, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Copper)
                    .Vit_Organic_Manganese = .Vit_Organic_Manganese + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Manganese, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Manganese)
                    .Vit_Organic_Selenium = .Vit_Organic_Selenium + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Selenium, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Selenium)
                    ' The organic fields are summed per feed, each from its own pair, so the
                    ' composite's organic total is the sum of the helper results for all feeds.
                    .Vit_Organic_Zinc = .Vit_Organic_Zinc + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Zinc, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Zinc)

                    ' Vitamins A, D and E accumulate through the single-value path. The feed's
                    ' Vit_Vitamin_E is read again below as the paired total for Vit_Natural_Vit_E.
                    .Vit_Vitamin_A = .Vit_Vitamin_A + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A)
                    .Vit_Vitamin_D = .Vit_Vitamin_D + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D)
                    .Vit_Vitamin_E = .Vit_Vitamin_E + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E)
                    .Vit_Beta_Carotene = .Vit_Beta_Carotene + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Beta_Carotene)
                    .Vit_Carotene = .Vit_Carotene + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Carotene)
                    ' Vit_Natural_Vit_E is the only vitamin handled as a pair, with the feed's
                    ' Vit_Vitamin_E as the second value, in the same way as the organic minerals.
                    .Vit_Natural_Vit_E = .Vit_Natural_Vit_E + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Natural_Vit_E, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E)
                    .Vit_Thiamine = .Vit_Thiamine + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Thiamine)
                    .Vit_Menadione = .Vit_Menadione + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Menadione)

                    ' The remaining vitamins take the single-value path. A new vitamin field needs
                    ' a line here and a matching line in the FED branch, or the two records will
                    ' carry different fields.
                    .Vit_Vit_C = .Vit_Vit_C + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vit_C)
                    .Vit_Riboflavin = .Vit_Riboflavin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Riboflavin)
                    .Vit_PantothenicAcid = .Vit_PantothenicAcid + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_PantothenicAcid)
                    .Vit_Pyridoxine = .Vit_Pyridoxine + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Pyridoxine)
                    .Vit_FolicAcid = .Vit_FolicAcid + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_FolicAcid)
                    ' Example across a pass: two feeds whose helper results for Vit_Vit_B12 are
                    ' 0.3 and 0.4, added onto a record reset to 0, leave 0.7 after both calls.
                    ' Calling again for either feed would add its share a second time.
                    .Vit_Vit_B12 = .Vit_Vit_B12 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vit_B12)
                Else
                    ' This inner With shadows the outer DM one, so every leading-dot reference
                    ' below reads and writes the FED record. The source values and helpers are the
                    ' same as in the DM branch, field for field.
                    With Me.CompositeChemicalComponent_FED(iCompIndex)
                        .Vit_Biotin = .Vit_Biotin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Biotin)
                        .Vit_Choline = .Vit_Choline + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Choline)
                        .Vit_Chromium = .Vit_Chromium + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Chromium)
                        .Vit_Niacin = .Vit_Niacin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Niacin)
                        ' The pairing matches the DM branch: the organic amount plus the feed's
                        ' matching total, both taken from the feed record.
                        .Vit_Organic_Chromium = .Vit_Organic_Chromium + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Chromium, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Chromium)
                        .Vit_Organic_Cobalt = .Vit_Organic_Cobalt + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Cobalt, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Cobolt)
                        .Vit_Organic_Copper = .Vit_Organic_Copper + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Copper, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Copper)
                        .Vit_Organic_Manganese = .Vit_Organic_Manganese + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Manganese, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Manganese)
                        .Vit_Organic_Selenium = .Vit_Organic_Selenium + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Selenium, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Selenium)
                        .Vit_Organic_Zinc = .Vit_Organic_Zinc + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Organic_Zinc, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Zinc)
                        .Vit_Vitamin_A = .Vit_Vitamin_A + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A)
                        .Vit_Vitamin_D = .Vit_Vitamin_D + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D)
                        .Vit_Vitamin_E = .Vit_Vitamin_E + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E)
                        .Vit_Beta_Carotene = .Vit_Beta_Carotene + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Beta_Carotene)
                        .Vit_Carotene = .Vit_Carotene + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Carotene)
                        ' The natural vitamin E pair again uses the feed's own Vit_Vitamin_E, not
                        ' the FED total accumulated two lines above.
                        .Vit_Natural_Vit_E = .Vit_Natural_Vit_E + CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Natural_Vit_E, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E)
                        .Vit_Thiamine = .Vit_Thiamine + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Thiamine)
                        .Vit_Menadione = .Vit_Menadione + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Menadione)
                        .Vit_Vit_C = .Vit_Vit_C + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vit_C)
                        .Vit_Riboflavin = .Vit_Riboflavin + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Riboflavin)
                        .Vit_PantothenicAcid = .Vit_PantothenicAcid + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_PantothenicAcid)
                        .Vit_Pyridoxine = .Vit_Pyridoxine + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Pyridoxine)
                        .Vit_FolicAcid = .Vit_FolicAcid + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_FolicAcid)
                        ' This is the last FED vitamin field. The list must stay in step with the
                        ' DM branch so that both records hold the same set of totals.
                        .Vit_Vit_B12 = .Vit_Vit_B12 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Vit_Vit_B12)

                    End With
                End If
            End With
        Catch ex As Exception
            ' Errors are reported and swallowed, so the caller continues with the next group or
            ' feed. This composite may then hold only part of this feed's vitamin contribution.
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Adds feed iFeedIndex's rate values into composite iCompIndex's totals, 20 fields per branch,
    ''' each through CalculateEachChemicalComponetValue. Rate-type values get the same conversion as
    ''' amounts, so any scaling that helper applies also applies here. No field in this group is
    ''' paired with another.
    ''' </summary>
    Private Sub CalculateRatesGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' As in the vitamin routine, a failure stops the remaining additions for this feed, while
        ' earlier additions stay.
        Try
            With Me.CompositeChemicalComponent_DM(iCompIndex)
                ' The branch follows the same shared muDoCalculationFor setting as the other
                ' groups, so a pass that runs all four routines fills one record for every group.
                If muDoCalculationFor = CalculationAsPer.AsDM Then
                    ' Each field is independent of the others, so line order does not affect the
                    ' result. That is why Rates_dNDF_72HR can sit at the end of the list.
                    .Rates_CHO_A1_kd = .Rates_CHO_A1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A1_kd)
                    .Rates_CHO_A2_kd = .Rates_CHO_A2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A2_kd)
                    .Rates_CHO_A3_kd = .Rates_CHO_A3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A3_kd)
                    .Rates_CHO_A4_kd = .Rates_CHO_A4_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A4_kd)
                    .Rates_CHO_B1_kd = .Rates_CHO_B1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B1_kd)
                    .Rates_CHO_B2_kd = .Rates_CHO_B2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B2_kd)
                    .Rates_CHO_B3_kd = .Rates_CHO_B3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B3_kd)
                    ' Example: a composite Rates_CHO_C_kd of 0.1 and a helper result of 0.05 for
                    ' this feed give 0.15. Repeating the call for the same feed would give 0.2, so
                    ' the caller must visit each feed once.
                    .Rates_CHO_C_kd = .Rates_CHO_C_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_C_kd)
                    .Rates_PRT_A_kd = .Rates_PRT_A_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_A_kd)
                    .Rates_PRT_B1_kd = .Rates_PRT_B1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B1_kd)
                    .Rates_PRT_B2_kd = .Rates_PRT_B2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B2_kd)
                    .Rates_PRT_B3_kd = .Rates_PRT_B3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B3_kd)
                    .Rates_PRT_C_kd = .Rates_PRT_C_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_C_kd)
                    ' Each dNDF time-point field accumulates separately; none is derived from
                    ' another here.
                    .Rates_dNDF_12HR = .Rates_dNDF_12HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_12HR)
                    .Rates_dNDF_30HR = .Rates_dNDF_30HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_30HR)
                    .Rates_dNDF_120HR = .Rates_dNDF_120HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_120HR)
                    .Rates_dNDF_240HR = .Rates_dNDF_240HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_240HR)
                    ' Rates_RUN_Ross and Rates_IUN_Ross follow the same single-value path as the
                    ' kd fields.
                    .Rates_RUN_Ross = .Rates_RUN_Ross + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_RUN_Ross)
                    .Rates_IUN_Ross = .Rates_IUN_Ross + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_IUN_Ross)
                    .Rates_dNDF_72HR = .Rates_dNDF_72HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_72HR)
                Else
                    ' FED target for the same 20 rate fields; each line must mirror the DM list
                    ' one to one.
                    With Me.CompositeChemicalComponent_FED(iCompIndex)
                        .Rates_CHO_A1_kd = .Rates_CHO_A1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A1_kd)
                        .Rates_CHO_A2_kd = .Rates_CHO_A2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A2_kd)
                        .Rates_CHO_A3_kd = .Rates_CHO_A3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A3_kd)
                        .Rates_CHO_A4_kd = .Rates_CHO_A4_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_A4_kd)
                        .Rates_CHO_B1_kd = .Rates_CHO_B1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B1_kd)
                        .Rates_CHO_B2_kd = .Rates_CHO_B2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B2_kd)
                        .Rates_CHO_B3_kd = .Rates_CHO_B3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_B3_kd)
                        .Rates_CHO_C_kd = .Rates_CHO_C_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_CHO_C_kd)
                        .Rates_PRT_A_kd = .Rates_PRT_A_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_A_kd)
                        .Rates_PRT_B1_kd = .Rates_PRT_B1_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B1_kd)
                        .Rates_PRT_B2_kd = .Rates_PRT_B2_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B2_kd)
                        .Rates_PRT_B3_kd = .Rates_PRT_B3_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_B3_kd)
                        .Rates_PRT_C_kd = .Rates_PRT_C_kd + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_PRT_C_kd)
                        .Rates_dNDF_12HR = .Rates_dNDF_12HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_12HR)
                        .Rates_dNDF_30HR = .Rates_dNDF_30HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_30HR)
                        .Rates_dNDF_120HR = .Rates_dNDF_120HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_120HR)
                        .Rates_dNDF_240HR = .Rates_dNDF_240HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_240HR)
                        .Rates_RUN_Ross = .Rates_RUN_Ross + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_RUN_Ross)
                        .Rates_IUN_Ross = .Rates_IUN_Ross + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_IUN_Ross)
                        ' Rates_dNDF_72HR closes both lists, matching its place in the DM branch.
                        .Rates_dNDF_72HR = .Rates_dNDF_72HR + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Rates_dNDF_72HR)
                    End With
                End If
            End With
        Catch ex As Exception
            ' The error is reported and not rethrown, as in the other group routines, so the rate
            ' totals may be partial for this feed.
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Adds feed iFeedIndex's IDS values into composite iCompIndex's totals, 13 fields per branch
    ''' covering the CHO_ and PRT_ entries. Each field goes through
    ''' CalculateEachChemicalComponetValue and is added onto the chosen record.
    ''' </summary>
    Private Sub CalculateIDSGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        Try
            ' As in the other routines, this outer record only receives writes when the AsDM
            ' branch runs.
            With Me.CompositeChemicalComponent_DM(iCompIndex)
                ' Any value other than AsDM sends the additions to the FED record, not just one
                ' specific alternative.
                If muDoCalculationFor = CalculationAsPer.AsDM Then

                    ' Field names match one to one between the feed record and the composite
                    ' record, so the feed's IDS_CHO_A1_ID only ever adds to the composite's
                    ' IDS_CHO_A1_ID.
                    .IDS_CHO_A1_ID = .IDS_CHO_A1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A1_ID)
                    .IDS_CHO_A2_ID = .IDS_CHO_A2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A2_ID)
                    .IDS_CHO_A3_ID = .IDS_CHO_A3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A3_ID)
                    .IDS_CHO_A4_ID = .IDS_CHO_A4_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A4_ID)
                    .IDS_CHO_B1_ID = .IDS_CHO_B1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B1_ID)
                    .IDS_CHO_B2_ID = .IDS_CHO_B2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B2_ID)
                    .IDS_CHO_B3_ID = .IDS_CHO_B3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B3_ID)
                    .IDS_CHO_C_ID = .IDS_CHO_C_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_C_ID)
                    .IDS_PRT_A_ID = .IDS_PRT_A_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_A_ID)
                    .IDS_PRT_B1_ID = .IDS_PRT_B1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B1_ID)
                    .IDS_PRT_B2_ID = .IDS_PRT_B2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B2_ID)
                    .IDS_PRT_B3_ID = .IDS_PRT_B3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B3_ID)
                    ' Example: starting from a reset record, three feeds whose helper results for
                    ' IDS_PRT_C_ID are 0.2, 0.3 and 0.1 leave 0.6 after three calls.
                    .IDS_PRT_C_ID = .IDS_PRT_C_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_C_ID)
                Else
                    ' FED counterpart of the 13 IDS fields, with the same sources and the same
                    ' helper.
                    With Me.CompositeChemicalComponent_FED(iCompIndex)
                        .IDS_CHO_A1_ID = .IDS_CHO_A1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A1_ID)
                        .IDS_CHO_A2_ID = .IDS_CHO_A2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A2_ID)
                        .IDS_CHO_A3_ID = .IDS_CHO_A3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A3_ID)
                        .IDS_CHO_A4_ID = .IDS_CHO_A4_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_A4_ID)
                        .IDS_CHO_B1_ID = .IDS_CHO_B1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B1_ID)
                        .IDS_CHO_B2_ID = .IDS_CHO_B2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B2_ID)
                        .IDS_CHO_B3_ID = .IDS_CHO_B3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_B3_ID)
                        .IDS_CHO_C_ID = .IDS_CHO_C_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_CHO_C_ID)
                        .IDS_PRT_A_ID = .IDS_PRT_A_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_A_ID)
                        .IDS_PRT_B1_ID = .IDS_PRT_B1_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B1_ID)
                        .IDS_PRT_B2_ID = .IDS_PRT_B2_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B2_ID)
                        .IDS_PRT_B3_ID = .IDS_PRT_B3_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_B3_ID)
                        .IDS_PRT_C_ID = .IDS_PRT_C_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDS_PRT_C_ID)

                    End With
                End If

            End With
        Catch ex As Exception
            ' The error is reported and swallowed, so the composite may keep a partial IDS total
            ' for this feed.
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Adds feed iFeedIndex's IDFA values into composite iCompIndex's totals, 18 fields per branch.
    ''' The C-numbered fields, IDFA_FAT, IDFA_Ash, IDFA_Lipolysis_Rate and IDFA_Adj_Factor all take
    ''' the same single-value path. The rate and the adjustment factor are therefore combined across
    ''' feeds exactly as the amounts are.
    ''' </summary>
    Private Sub CalculateIDFASGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        Try
            With Me.CompositeChemicalComponent_DM(iCompIndex)
                ' Shares the muDoCalculationFor switch with the other three routines, so the IDFA
                ' totals land in the same record as the vitamin, rate and IDS totals of that pass.
                If muDoCalculationFor = CalculationAsPer.AsDM Then
                    .IDFA_C12_0 = .IDFA_C12_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C12_0)
                    .IDFA_C14_0 = .IDFA_C14_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C14_0)
                    .IDFA_C16_0 = .IDFA_C16_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C16_0)
                    .IDFA_C16_1 = .IDFA_C16_1 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C16_1)
                    .IDFA_C18_0 = .IDFA_C18_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_0)
                    .IDFA_C18_1_Cis = .IDFA_C18_1_Cis + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Cis)
                    .IDFA_C18_1_Trans = .IDFA_C18_1_Trans + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Trans)
                    .IDFA_C18_2 = .IDFA_C18_2 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_2)
                    .IDFA_C18_3 = .IDFA_C18_3 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_3)
                    .IDFA_FAT = .IDFA_FAT + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_FAT)
                    ' IDFA_Lipolysis_Rate is added onto the running total like any amount; nothing
                    ' here treats it differently from the fields around it.
                    .IDFA_Lipolysis_Rate = .IDFA_Lipolysis_Rate + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Lipolysis_Rate)
                    .IDFA_OtherLipid_ID = .IDFA_OtherLipid_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_OtherLipid_ID)
                    ' IDFA_Adj_Factor is likewise summed across feeds, so the composite's value is
                    ' the sum of the helper results for all feeds and is not applied to the other
                    ' fields here.
                    .IDFA_Adj_Factor = .IDFA_Adj_Factor + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Adj_Factor)
                    .IDFA_Ash = .IDFA_Ash + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Ash)
                    ' The _ID fields at the end are plain accumulations too, appended after
                    ' IDFA_Ash.
                    .IDFA_C18_4_ID = .IDFA_C18_4_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_4_ID)
                    .IDFA_DHA_ID = .IDFA_DHA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_DHA_ID)
                    .IDFA_EPA_ID = .IDFA_EPA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_EPA_ID)
                    .IDFA_DPA_ID = .IDFA_DPA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_DPA_ID)
                Else
                    ' FED counterpart of the 18 IDFA fields, in the same order as the DM branch.
                    With Me.CompositeChemicalComponent_FED(iCompIndex)
                        .IDFA_C12_0 = .IDFA_C12_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C12_0)
                        .IDFA_C14_0 = .IDFA_C14_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C14_0)
                        .IDFA_C16_0 = .IDFA_C16_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C16_0)
                        .IDFA_C16_1 = .IDFA_C16_1 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C16_1)
                        .IDFA_C18_0 = .IDFA_C18_0 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_0)
                        .IDFA_C18_1_Cis = .IDFA_C18_1_Cis + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Cis)
                        .IDFA_C18_1_Trans = .IDFA_C18_1_Trans + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_1_Trans)
                        .IDFA_C18_2 = .IDFA_C18_2 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_2)
                        .IDFA_C18_3 = .IDFA_C18_3 + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_3)
                        .IDFA_FAT = .IDFA_FAT + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_FAT)
                        .IDFA_Lipolysis_Rate = .IDFA_Lipolysis_Rate + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Lipolysis_Rate)
                        .IDFA_OtherLipid_ID = .IDFA_OtherLipid_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_OtherLipid_ID)
                        .IDFA_Adj_Factor = .IDFA_Adj_Factor + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Adj_Factor)
                        .IDFA_Ash = .IDFA_Ash + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_Ash)
                        .IDFA_C18_4_ID = .IDFA_C18_4_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_C18_4_ID)
                        .IDFA_DHA_ID = .IDFA_DHA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_DHA_ID)
                        .IDFA_EPA_ID = .IDFA_EPA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_EPA_ID)
                        ' This is the last IDFA field. Any new IDFA field needs a line in both
                        ' branches.
                        .IDFA_DPA_ID = .IDFA_DPA_ID + CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).IDFA_DPA_ID)

                    End With
                End If

            End With
        Catch ex As Exception
            ' The error is reported and swallowed, so the composite may keep a partial IDFA total
            ' for this feed.
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

End Class
