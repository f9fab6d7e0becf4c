' Adds one feed's chemical values into a composite's nutrient totals, with one method for each
' nutrient group: general, protein, carbohydrate, fat, amino acid and mineral. Each method takes a
' composite index and a feed index. It reads that feed's values from
' mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex) and passes
' each value through a shared per-component helper. It then adds the helper's result onto the
' composite's dry-matter or as-fed record, chosen by muDoCalculationFor. Because every field is
' updated with +=, a total is a proper sum only if the record starts cleared before the first feed
' and each group method runs once per feed; a repeated call adds that feed's contribution a second
' time.
Option Strict Off
Option Explicit On
Imports System.Collections.ObjectModel

Partial Public Class cComposite_Master
    Inherits cComposite

    ''' <summary>
    ''' General-group accumulation. The method returns nothing; its only effect is on the running
    ''' totals of the selected composite record. Most fields go through
    ''' CalculateEachChemicalComponetValue with only the feed's value. Fields expressed relative to
    ''' another component go through the _Vitamines variant instead, which also receives the feed's
    ''' own value of that related component.
    ''' </summary>
    Private Sub CalculateGeneralGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate General chemical component value as per weight & forage value with each feed

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try

            ' The If() picks the target record once, at the start of the With block. If
            ' muDoCalculationFor changed between feeds, one composite's totals would be split
            ' across the DM and FED records. The DM array, the FED array and mColMasterComposites
            ' are all indexed by the same iCompIndex, so the three must stay aligned.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))

                ' Worked example: if the helper returns 0.4 for this feed's density and the
                ' composite total was 1.1 after earlier feeds, the total becomes 1.5. With a
                ' cleared record and three feeds returning 0.2, 0.3 and 0.8, the total ends at
                ' 1.3.
                .General_Density += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Density)
                .General_Conc += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Conc)
                .General_Forage += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Forage)
                .General_NEl_3X += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_NEl_3X)
                ' The second argument is this feed's own Protine_CP, not the composite's
                ' accumulated Protine_CP. This line therefore gives the same result whether or not
                ' CalculatePRTGroupComponentValue has already run for the feed.
                .General_Animal_Protein += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Animal_Protein, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_CP)
                ' dStarch2 and dStarch7 are both paired with the feed's own CHO_Starch. As on the
                ' animal protein line, the feed value is read directly, so the order of the
                ' general and carbohydrate group calls does not change these results.
                .General_dStarch2 += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_dStarch2, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Starch)
                .General_dStarch7 += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_dStarch7, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Starch)
                .General_Gosypol += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Gosypol)
                .General_Inputted_NEg += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Inputted_NEg)
                .General_Inputted_NEm += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Inputted_NEm)
                .General_Inputted_TDN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Inputted_TDN)
                .General_Salt += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Salt)
                .General_TSI += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_TSI)
                .General_UNDF += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_UNDF)
                .General_CP_NPN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_CP_NPN)
                .General_Urea += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Urea)
                ' Vegetable fat is paired with the feed's FAT_EE, the same related value the fat
                ' group passes when it sums FAT_TFA_EE.
                .General_Vegetable_Fat += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Vegetable_Fat, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_EE)
                .General_DNDF_X += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_DNDF_X)
                ' The in-vitro hours value is paired with the feed's CHO_NDF and goes through the
                ' same accumulating helper as the other fields. The composite field therefore
                ' holds a sum of helper results across feeds, not a copy of any single feed's
                ' hours.
                .General_dNDF_In_Vitro_Hours += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_dNDF_In_Vitro_Hours, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_NDF)
                .General_Calibrate_Starch += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Calibrate_Starch)
                .General_Calibrate_Fiber += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_Calibrate_Fiber) 'as per call
                .General_GPN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_GPN)
                ' GPN and FPN close the group. A field added to both the feed and composite
                ' component records is summed only if a matching line is also added to this block.
                .General_FPN += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).General_FPN)

            End With


        Catch ex As Exception
            ' An exception from any line, such as an index past the end of mColMasterComposites or
            ' of the feed list, skips the remaining additions. The fields already updated keep
            ' their new values. The exception is only passed to HandleException here and is not
            ' rethrown in this method, so the caller can go on with a partly summed record.
            moException.HandleException(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Protein group: all six fields use the single-value helper; none needs a related component.
    ''' The Protine_CP total built here is the composite's figure, separate from the per-feed
    ''' Protine_CP that the general group passes with animal protein.
    ''' </summary>
    Private Sub CalculatePRTGroupComponentValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate Protein chemical component value as per weight & forage value with each feed

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try

            ' This is the same record selection as in the general group. Protein and general
            ' totals for one feed therefore land in the same DM or FED record, as long as
            ' muDoCalculationFor does not change between the two calls.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))
                .Protine_ADIP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_ADIP)
                .Protine_CP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_CP)
                .Protine_NDIPCP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_NDIPCP)
                .Protine_NH3 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_NH3)
                .Protine_SP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_SP)
                .Protine_RUP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Protine_RUP)
            End With


        Catch ex As Exception
            ' As in the general group, a failure partway through leaves the earlier protein fields
            ' incremented and the later ones unchanged for this feed.
            moException.HandleException(ex)

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Carbohydrate group: all fourteen fields use the single-value helper, so each composite field
    ''' grows by exactly the helper's result for this feed.
    ''' </summary>
    Private Sub CalculateCHOGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate CHO chemical component value as per weight & forage value with each feed

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try
            ' The record is chosen the same way as in the other groups, so the DM and FED totals
            ' for carbohydrates are never both updated by one call.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))
                .CHO_Acetic += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Acetic)
                .CHO_ADF += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_ADF)
                .CHO_Butyric += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Butyric)
                .CHO_Lactic += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Lactic)
                .CHO_Lignin_DM += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Lignin_DM)
                .CHO_NDF += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_NDF)
                .CHO_NFC += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_NFC)
                .CHO_Other_OAs += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Other_OAs)
                .CHO_peNDF += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_peNDF)
                .CHO_Propionic += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Propionic)
                .CHO_Soluble_Fiber += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Soluble_Fiber)
                ' The composite CHO_Starch summed here is separate from the feed-level CHO_Starch
                ' that the general group passes to the _Vitamines helper. Changing this line does
                ' not affect the dStarch2 or dStarch7 totals.
                .CHO_Starch += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Starch)
                .CHO_Sugar += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_Sugar)
                .CHO_ASH += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).CHO_ASH)

            End With


        Catch ex As Exception
            ' A failure here leaves the carbohydrate fields before the failing line incremented
            ' and the rest unchanged for this feed.
            moException.HandleException(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Fat group: sixteen of the seventeen fields use the single-value helper; FAT_TFA_EE is the
    ''' only one passed with a related component.
    ''' </summary>
    Private Sub CalculateFATGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate FAT chemical component value as per weight & forage value with each feed

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try
            ' The record is chosen by the same muDoCalculationFor test as the other groups, so fat
            ' totals follow the same DM or as-fed basis.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))
                .FAT_C12_0 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C12_0)
                .FAT_C14_0 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C14_0)
                .FAT_C16_0 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C16_0)
                .FAT_C16_1 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C16_1)
                .FAT_C18_0 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_0)
                .FAT_C18_1_Cis += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_1_Cis)
                .FAT_C18_1_Trans += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_1_Trans)
                .FAT_C18_2 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_2)
                .FAT_C18_3 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_3)
                ' The composite FAT_EE total is built here. FAT_TFA_EE below and
                ' General_Vegetable_Fat both read the feed's own FAT_EE, so neither depends on
                ' this line having run first.
                .FAT_EE += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_EE)
                .FAT_Glycerol += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_Glycerol)
                .FAT_Other_Lipid += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_Other_Lipid)
                ' The helper receives both the feed's total fatty acid value and the feed's ether
                ' extract, which makes this the only fat field computed relative to another
                ' component.
                .FAT_TFA_EE += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_TFA_EE, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_EE)
                .FAT_DHA += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_DHA)
                .FAT_EPA += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_EPA)
                .FAT_C18_4 += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_C18_4)
                .FAT_DPA += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).FAT_DPA)
            End With


        Catch ex As Exception
            ' Partial updates survive a failure here, as in the other groups; fields after the
            ' failing line are not incremented for this feed.
            moException.HandleException(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Amino acid group: all thirteen fields use the single-value helper. The abbreviated fields
    ''' and the spelled-out AA_Leucine, AA_Isoleucine and AA_Valine are distinct fields, each summed
    ''' on its own line. A feed that carries values in both sets adds to both composite totals.
    ''' </summary>
    Private Sub CalculateAAGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate AA chemical component value as per weight & forage value with each feed
        ' 4/10/2015 as per call decided sum will be made with light and heavy chain value.

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try
            ' The same DM or as-fed selection applies, so amino acid totals share a basis with the
            ' other groups for the same call sequence.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))
                .AA_ARG += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_ARG)
                .AA_HIS += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_HIS)
                .AA_ILE += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_ILE)
                .AA_LEU += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_LEU)
                .AA_LYS += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_LYS)
                .AA_MET += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_MET)
                .AA_PHE += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_PHE)
                .AA_THR += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_THR)
                .AA_TRP += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_TRP)
                .AA_VAL += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_VAL)
                ' AA_Leucine is accumulated independently of AA_LEU above; neither line reads the
                ' other's total.
                .AA_Leucine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_Leucine)
                .AA_Isoleucine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_Isoleucine)
                .AA_Valine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).AA_Valine)
            End With


        Catch ex As Exception
            ' As in the other groups, a failure leaves the earlier amino acid fields incremented
            ' for this feed.
            moException.HandleException(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Mineral group: seventeen fields, of which Mineral_Organic_Fe is the only one passed through
    ''' the two-value helper.
    ''' </summary>
    Private Sub CalculateMineralGroupComponetValue(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer)
        ' ******************
        ' Purpose: Calculate Mineral chemical component value as per weight & forage value with each feed

        ' Inputs:
        ' Returns:
        ' Modifies:
        ' Calls:
        ' Called by:

        ' Assumptions: all feed mix have a value
        '******************
        Try

            ' The record is selected once for the whole block, so every mineral line below adds
            ' into the same record.
            With If(muDoCalculationFor = CalculationAsPer.AsDM, CompositeChemicalComponent_DM(iCompIndex), CompositeChemicalComponent_FED(iCompIndex))
                .Mineral_Calcium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Calcium)
                .Mineral_Chlorine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Chlorine)
                .Mineral_Cobolt += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Cobolt)
                .Mineral_Copper += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Copper)
                .Mineral_Iodine += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Iodine)
                .Mineral_Iron += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Iron)
                .Mineral_Magnesium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Magnesium)
                .Mineral_Manganese += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Manganese)
                .Mineral_Phosphorus += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Phosphorus)
                .Mineral_Potassium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Potassium)
                .Mineral_Selenium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Selenium)
                .Mineral_Sodium += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Sodium)
                .Mineral_Sulfur += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Sulfur)
                .Mineral_Zinc += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Zinc)
                ' Organic iron is paired with the feed's own Mineral_Iron, not with the composite
                ' iron total built a few lines above. Reordering these two lines does not change
                ' either result.
                .Mineral_Organic_Fe += CalculateEachChemicalComponetValue_Vitamines(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Organic_Fe, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Iron)
                .Mineral_P_avail += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_P_avail)
                .Mineral_Molybdenum += CalculateEachChemicalComponetValue(iCompIndex, iFeedIndex, mColMasterComposites(iCompIndex).oCompFeedDetails.FeedChemicalComponent(iFeedIndex).Mineral_Molybdenum)

            End With


        Catch ex As Exception
            ' A failure in the mineral block leaves the fields already summed for this feed in
            ' place and skips the rest, as in the other groups.
            moException.HandleException(ex)

        Finally

        End Try

    End Sub

End Class
