' Adds one feed's contribution to a composite's bioavailability, additive and mycotoxin totals,
' with one routine per group. Each routine picks the composite's dry-matter or as-fed component
' record according to muDoCalculationFor. It then reads the matching field from that feed's
' component record in mColMasterComposites, passes it with both indexes to
' CalculateEachChemicalComponetValue, and adds the result to the composite field. The totals grow
' by +=, so a caller builds a composite by calling a routine once per feed after the target fields
' hold their starting values. Calling twice for the same feed counts that feed twice. Errors are
' handed to moException rather than raised to the caller.
Option Strict Off
Option Explicit On

Imports SSI.DLL.TORTANO
Imports SSI.InitLibrary
Imports SSIFormulaer.GCON
Imports SSIFormulaer.FormulaDynamicClass
Imports SSIFormulaer

Partial Public Class cComposite_Master
    Inherits cComposite

#Region "optimize to master composite"

#Region "Optimize Composite"

    ''' <summary>
    ''' Adds the feed's bioavailability values to the composite
    ''' </summary>
    Private Sub CalculateBioAvailsGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' The Try covers the whole block. A bad composite or feed index, or any failure inside the
        ' helper, is passed to moException.HandleException, and the sub then returns normally
        ' instead of raising.
        Try
            ' The If operator evaluates only the chosen branch, so only one of the DM or FED
            ' records is fetched. With evaluates that expression once, so every line below writes
            ' into the same record. Any value of muDoCalculationFor other than AsDM selects the
            ' FED record.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, Me.CompositeChemicalComponent_DM(iCompIndex), Me.CompositeChemicalComponent_FED(iCompIndex))
                ' Every line follows one pattern. The same iCompIndex picks both the target record
                ' and the mColMasterComposites entry whose feed details supply the source value,
                ' and iFeedIndex picks the feed inside it. The helper gets both indexes plus the
                ' raw feed value and returns the amount to add. For example, if BioAvails_Ca holds
                ' 0.40 and the helper returns 0.25 for this feed, the field becomes 0.65.
                .BioAvails_Ca += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_Ca)
                .BioAvails_CL += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_CL)
                .BioAvails_CO += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_CO)
                .BioAvails_CU += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_CU)
                .BioAvails_FE += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_FE)
                .BioAvails_I += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_I)
                ' DCAD1 and DCAD2 are accumulated separately, each from its own field on the feed
                ' record, so the two totals never mix.
                .BioAvails_INOUTTED_DCAD1 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_INOUTTED_DCAD1)
                .BioAvails_INOUTTED_DCAD2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_INOUTTED_DCAD2)
                .BioAvails_K += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_K)
                .BioAvails_Mg += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_Mg)
                .BioAvails_MN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_MN)
                .BioAvails_Na += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_Na)
                .BioAvails_P += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_P)
                .BioAvails_S += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_S)
                .BioAvails_SE += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_SE)
                .BioAvails_VIT_A += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_A)
                .BioAvails_VIT_D += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_D)
                .BioAvails_VIT_E += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_E)
                ' Nineteen bioavailability fields are updated here. A new field needs a matching
                ' member on both the composite and feed component records and a line in this same
                ' form; otherwise this routine leaves the composite total for it unchanged.
                .BioAvails_ZN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).BioAvails_ZN)
            End With
        Catch ex As System.Exception
            ' The lines run in order, so a failure partway leaves the fields above it already
            ' increased and the ones below untouched. This sub neither rethrows nor returns a
            ' status, so the caller cannot tell from the call itself that the feed was only partly
            ' added.
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Adds the feed's additive values to the composite
    ''' </summary>
    Private Sub CalculateAdditivesGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' This routine has the same structure as the bioavailability routine. An exception from
        ' any line stops the remaining additions and goes to moException.
        Try
            ' The record is chosen on each call. Switching muDoCalculationFor between calls for
            ' different feeds would therefore split one composite's totals across its DM and FED
            ' records.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, Me.CompositeChemicalComponent_DM(iCompIndex), Me.CompositeChemicalComponent_FED(iCompIndex))
                ' Each additive total becomes the sum, over the feeds added so far, of whatever
                ' the helper returns for that feed's value. A feed for which the helper returns
                ' zero leaves the total unchanged.
                .ADDITIVES_Aureomycin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Aureomycin)
                .ADDITIVES_Beta_Agonist += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Beta_Agonist)
                .ADDITIVES_Chlortetracycline += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Chlortetracycline)
                .ADDITIVES_Decoquinate += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Decoquinate)
                .ADDITIVES_Enzymes += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Enzymes)
                .ADDITIVES_Flavor += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Flavor)
                .ADDITIVES_Lasalocid += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Lasalocid)
                .ADDITIVES_Monensin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Monensin)
                .ADDITIVES_Oxytetracycline += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Oxytetracycline)
                .ADDITIVES_Pigment += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Pigment)
                .ADDITIVES_Salinomycin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Salinomycin)
                .ADDITIVES_Toxin_Binders += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Toxin_Binders)
                .ADDITIVES_Virginiamycin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Virginiamycin)
                .ADDITIVES_Yeast += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Yeast)
                .ADDITIVES_Zinc_Bacitracin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Zinc_Bacitracin)

                ' This second run of additive fields is handled exactly like the first. The blank
                ' lines only separate groups and change nothing in the arithmetic.
                .ADDITIVES_Altosid += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Altosid)
                .ADDITIVES_Amprolium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Amprolium)
                .ADDITIVES_Bambermycin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Bambermycin)
                .ADDITIVES_Clarifly += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Clarifly)
                .ADDITIVES_EDDI += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_EDDI)
                .ADDITIVES_Fenbendazole += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Fenbendazole)
                .ADDITIVES_MGA += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_MGA)
                .ADDITIVES_Neomycin_Base += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Neomycin_Base)
                .ADDITIVES_Rabon += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Rabon)
                .ADDITIVES_Rumatel += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Rumatel)
                .ADDITIVES_Tilmicosin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Tilmicosin)
                .ADDITIVES_Tylosin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Tylosin)
                .ADDITIVES_Zilpaterol += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Zilpaterol)

                ' The lines are independent of each other. Their order matters only for which
                ' fields have already been updated when an exception interrupts the run.
                .ADDITIVES_BMD += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_BMD)
                .ADDITIVES_Sulfamethazine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Sulfamethazine)

                ' Thirty-three additive fields are updated in all. Adding one means adding a line
                ' in this form, with the same field name present on both the composite and feed
                ' records.
                .ADDITIVES_Laidlomycin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Laidlomycin)
                .ADDITIVES_Poloxalene += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Poloxalene)
                .ADDITIVES_Ractopamine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).ADDITIVES_Ractopamine)

            End With
        Catch ex As System.Exception
            ' As in the other routines, the exception is passed to moException and not rethrown,
            ' leaving this feed's additives added only up to the failing line.
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Adds the feed's mycotoxin values to the composite
    ''' </summary>
    Private Sub CalculateMycotoxinGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' Mycotoxin totals use the same per-feed accumulation as the other two groups. Each
        ' toxin's composite value is built from every feed the caller has passed through here for
        ' this composite index.
        Try
            ' The same DM-or-FED choice applies here, so mycotoxin totals land in the record that
            ' matches the calculation mode at the time of the call.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, Me.CompositeChemicalComponent_DM(iCompIndex), Me.CompositeChemicalComponent_FED(iCompIndex))
                ' Each of the eighteen mycotoxin fields is read from the feed record and passed
                ' through the helper on its own. No combined total is formed here, so the four
                ' aflatoxin fields, for instance, stay separate.
                .Mycotoxin_Aflatoxin_B1 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_B1)
                .Mycotoxin_Aflatoxin_B2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_B2)
                .Mycotoxin_Aflatoxin_G1 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_G1)
                .Mycotoxin_Aflatoxin_G2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_G2)
                .Mycotoxin_Citrinin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Citrinin)
                ' The two acetyl DON fields and Vomitoxin are separate members and are summed
                ' independently. A feed contributes to each only through its own matching field.
                .Mycotoxin_DON_15_Acetyl += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_DON_15_Acetyl)
                .Mycotoxin_DON_3_Acetyl += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_DON_3_Acetyl)
                .Mycotoxin_Ergot += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Ergot)
                .Mycotoxin_Fumonisin_B1 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B1)
                .Mycotoxin_Fumonisin_B2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B2)
                .Mycotoxin_Fumonisin_B3 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B3)
                .Mycotoxin_Mold += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Mold)
                .Mycotoxin_Ochratoxin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Ochratoxin)
                .Mycotoxin_Patulin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Patulin)
                .Mycotoxin_Slaframine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Slaframine)
                .Mycotoxin_T2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_T2)
                .Mycotoxin_Vomitoxin += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Vomitoxin)
                ' A toxin with no line here gets nothing from this routine, so a new mycotoxin
                ' member needs a line in this form on both records.
                .Mycotoxin_Zearalenone += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mycotoxin_Zearalenone)
            End With
        Catch ex As System.Exception
            ' Errors are passed to moException and not rethrown. Any toxins above the failing line
            ' have already been added for this feed, and those below it have not.
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


#End Region

#End Region
End Class
