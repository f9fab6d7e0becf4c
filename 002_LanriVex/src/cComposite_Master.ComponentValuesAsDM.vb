Partial Public Class cComposite_Master
    Inherits cComposite


#Region "Enum"
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Divides the summed values of the composite at iCompIndex by its dry matter, in place, so
    ''' each field ends as a level per unit of DM. Selected sub-fractions are then expressed as
    ''' percentages of their already scaled parent field. The fields hold raw sums on entry and
    ''' scaled values on exit, so running this twice on the same object divides them twice.
    ''' General_DM itself is never rescaled, which keeps one divisor for the whole pass.
    ''' </summary>
    Private Sub CalculateCompositeChemicalComponetValue(ByVal iCompIndex As Integer)

        ' Declared as Single, so nCompDM / 100 and the product with the batch-weight local below
        ' are worked out in Single arithmetic. This matches the 0F literals used in every zero
        ' branch.
        Dim nCompDM As Single = 0
        ' The value read into this local first is replaced by 100 before any division. Only that
        ' constant ever reaches a per-DM divisor, so every block divides by 100 × (DM / 100).
        Dim nbatchweightOrginal As Single = 0
        ' Everything from the first collection lookup to the last percentage step sits inside this
        ' Try. A failure at any point skips the remaining blocks and goes to the handler in the
        ' Catch below.
        Try

            ' This indexes mColMasterComposites before any component field is touched. If this
            ' lookup throws, control reaches the handler while every field still holds its raw
            ' sum.
            nbatchweightOrginal = mColMasterComposites(iCompIndex).nBatchWeight

            ' All later reads and writes go through this object. If it is Nothing, reading
            ' General_DM throws and control goes to the handler before any field changes.
            Dim CompositeChemicalComponent As cFeedChemicalComponent = CompositeChemicalComponent_DM(iCompIndex)

            ' The batch weight is fixed at 100 here, so the divisor 100 * (nCompDM / 100) always
            ' equals the DM itself. With DM 88 the divisor is 88, and a CP sum of 1760 becomes 20.
            ' The percentage steps further down do not use this variable; they divide by
            ' mColMasterComposites(iCompIndex).nBatchWeight directly.
            nbatchweightOrginal = 100

            ' DM is read once, before any field changes. Every block below tests and divides by
            ' this same value.
            nCompDM = CompositeChemicalComponent.General_DM

            ' Neither operand changes during the method, so this test gives the same answer before
            ' every block below. A DM of zero, a negative DM or NaN fails the test, and the block
            ' is set to zero instead of divided, which keeps Infinity and NaN out of the results.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' First use of the divisor. With a DM of 90 the divisor is 90, so a General_Conc
                ' sum of 4500 becomes 50. The product is rebuilt on every line, but its operands
                ' never change, so every field in the pass gets the same divisor.
                CompositeChemicalComponent.General_Conc = CompositeChemicalComponent.General_Conc / (nbatchweightOrginal * (nCompDM / 100))
                ' Density goes through the same division as the amounts around it. A density sum
                ' of 4050 with a DM of 90 ends as 45.
                CompositeChemicalComponent.General_Density = CompositeChemicalComponent.General_Density / (nbatchweightOrginal * (nCompDM / 100))
                ' Forage is divided on the same basis, so a forage sum of 4000 with a DM of 80
                ' becomes 50.
                CompositeChemicalComponent.General_Forage = CompositeChemicalComponent.General_Forage / (nbatchweightOrginal * (nCompDM / 100))
                ' NEl_3X is divided like the other general values. A sum of 144 over a DM of 90
                ' gives 1.6.
                CompositeChemicalComponent.General_NEl_3X = CompositeChemicalComponent.General_NEl_3X / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Without a positive DM there is no per-DM level, so the raw sums are replaced
                ' with zero rather than left in place.
                CompositeChemicalComponent.General_Conc = 0F
                ' Each field in this branch is zeroed on its own line. A field added to the
                ' division list above but left out of this list would keep its raw sum whenever
                ' the DM is not positive.
                CompositeChemicalComponent.General_Density = 0F
                CompositeChemicalComponent.General_Forage = 0F
                CompositeChemicalComponent.General_NEl_3X = 0F
            End If

            ' The second general block repeats the same positive-divisor test. The test cannot
            ' change between blocks, so a composite has either all of its per-DM blocks divided or
            ' all of them zeroed.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.General_Gosypol = CompositeChemicalComponent.General_Gosypol / (nbatchweightOrginal * (nCompDM / 100))
                ' The inputted energy values are divided by DM like the amounts. An NEm sum of 153
                ' with a DM of 90 gives 1.7, and NEg follows the same arithmetic.
                CompositeChemicalComponent.General_Inputted_NEg = CompositeChemicalComponent.General_Inputted_NEg / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_Inputted_NEm = CompositeChemicalComponent.General_Inputted_NEm / (nbatchweightOrginal * (nCompDM / 100))
                ' Inputted TDN uses the same divisor. A TDN sum of 6750 over a DM of 90 ends as
                ' 75.
                CompositeChemicalComponent.General_Inputted_TDN = CompositeChemicalComponent.General_Inputted_TDN / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_Salt = CompositeChemicalComponent.General_Salt / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_TSI = CompositeChemicalComponent.General_TSI / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_UNDF = CompositeChemicalComponent.General_UNDF / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_Urea = CompositeChemicalComponent.General_Urea / (nbatchweightOrginal * (nCompDM / 100))
                ' CP_NPN is divided by DM like any other amount. This method does not take it as a
                ' share of Protine_CP, even though the protein block follows.
                CompositeChemicalComponent.General_CP_NPN = CompositeChemicalComponent.General_CP_NPN / (nbatchweightOrginal * (nCompDM / 100))
                ' The two calibration fields are scaled here, with the general values, rather than
                ' in the CHO block further down. Both use the same divisor as Starch and NDF.
                CompositeChemicalComponent.General_Calibrate_Starch = CompositeChemicalComponent.General_Calibrate_Starch / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_Calibrate_Fiber = CompositeChemicalComponent.General_Calibrate_Fiber / (nbatchweightOrginal * (nCompDM / 100))
                ' GPN and FPN are divided like the other general values. No later line of this
                ' method reads them.
                CompositeChemicalComponent.General_GPN = CompositeChemicalComponent.General_GPN / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.General_FPN = CompositeChemicalComponent.General_FPN / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' With a non-positive DM, Gosypol through FPN are cleared to 0 as a group. This is
                ' the same outcome as the first general block gives in that case.
                CompositeChemicalComponent.General_Gosypol = 0F
                CompositeChemicalComponent.General_Inputted_NEg = 0F
                CompositeChemicalComponent.General_Inputted_NEm = 0F
                CompositeChemicalComponent.General_Inputted_TDN = 0F
                CompositeChemicalComponent.General_Salt = 0F
                CompositeChemicalComponent.General_TSI = 0F
                CompositeChemicalComponent.General_UNDF = 0F
                CompositeChemicalComponent.General_Urea = 0F
                CompositeChemicalComponent.General_CP_NPN = 0F
                CompositeChemicalComponent.General_Calibrate_Starch = 0F
                CompositeChemicalComponent.General_Calibrate_Fiber = 0F
                CompositeChemicalComponent.General_GPN = 0F
                CompositeChemicalComponent.General_FPN = 0F
            End If

            ' DNDF_X has an If of its own, but the test is identical to the blocks around it, so
            ' it is divided or zeroed along with them. A sum of 45 over a DM of 90 gives 0.5.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.General_DNDF_X = CompositeChemicalComponent.General_DNDF_X / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Zeroed rather than left raw, so a composite without a positive DM never reports
                ' an unscaled DNDF_X.
                CompositeChemicalComponent.General_DNDF_X = 0F
            End If

            ' ADIP, CP, NDIPCP and NH3 share one divisor here. An ADIP sum of 132 with a DM of 88
            ' ends as 1.5, on the same basis as CP.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' CP has to be per DM before the CP and SP percentage steps below, and before
                ' General_Animal_Protein, which divides by it.
                CompositeChemicalComponent.Protine_ADIP = CompositeChemicalComponent.Protine_ADIP / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Protine_CP = CompositeChemicalComponent.Protine_CP / (nbatchweightOrginal * (nCompDM / 100))
                ' NDIPCP is divided like an amount here. This method does not express it as a
                ' share of CP.
                CompositeChemicalComponent.Protine_NDIPCP = CompositeChemicalComponent.Protine_NDIPCP / (nbatchweightOrginal * (nCompDM / 100))
                ' NH3 is divided before the CP and SP percentage calls, together with the rest of
                ' this block.
                CompositeChemicalComponent.Protine_NH3 = CompositeChemicalComponent.Protine_NH3 / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A non-positive DM zeroes CP here. The percentage calls below then see a zero CP
                ' rather than a raw sum, and General_Animal_Protein near the end takes its 0
                ' branch.
                CompositeChemicalComponent.Protine_ADIP = 0F
                CompositeChemicalComponent.Protine_CP = 0F
                CompositeChemicalComponent.Protine_NDIPCP = 0F
                CompositeChemicalComponent.Protine_NH3 = 0F
            End If

            ' These two run while CP, ADIP, NDIPCP and NH3 are already per DM but RUP still holds
            ' its raw sum. Moving them past the RUP block changes the state they see.
            Me.CalculateValueForCompositeForCpPercentage(iCompIndex)
            ' Both calls receive the same index, so they act on the composite this method is
            ' scaling. If an exception escapes either call, the Catch receives it, and RUP and
            ' every block after it keep their raw sums.
            Me.CalculateValueForCompositeForSpPercentage(iCompIndex)

            ' RUP uses the same gate as the earlier blocks, so it is per DM exactly when CP is,
            ' and zero when CP was zeroed. A RUP sum of 616 with a DM of 88 gives 7.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' RUP is scaled only after the CP and SP percentage steps above have run.
                CompositeChemicalComponent.Protine_RUP = CompositeChemicalComponent.Protine_RUP / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' The zero branch matches the protein block's zero branch, so RUP and CP are never
                ' left on different bases after a normal run.
                CompositeChemicalComponent.Protine_RUP = 0F
            End If

            ' A Starch sum of 2250 with a DM of 90 ends as 25. That 25 is the Starch value the
            ' dStarch2 and dStarch7 ratios divide by at the end.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' Starch and NDF are scaled here, before the NDF percentage step and before
                ' dStarch2, dStarch7 and dNDF_In_Vitro_Hours, which divide by them.
                CompositeChemicalComponent.CHO_Sugar = CompositeChemicalComponent.CHO_Sugar / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Starch = CompositeChemicalComponent.CHO_Starch / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Soluble_Fiber = CompositeChemicalComponent.CHO_Soluble_Fiber / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Propionic = CompositeChemicalComponent.CHO_Propionic / (nbatchweightOrginal * (nCompDM / 100))
                ' peNDF is divided as an amount on its own. It is not taken as a share of NDF in
                ' this method.
                CompositeChemicalComponent.CHO_peNDF = CompositeChemicalComponent.CHO_peNDF / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Other_OAs = CompositeChemicalComponent.CHO_Other_OAs / (nbatchweightOrginal * (nCompDM / 100))
                ' NFC is divided from its own sum. This method does not recompute it from NDF,
                ' ash, CP or fat.
                CompositeChemicalComponent.CHO_NFC = CompositeChemicalComponent.CHO_NFC / (nbatchweightOrginal * (nCompDM / 100))
                ' An NDF sum of 3150 with a DM of 90 gives 35. The NDF percentage call and the
                ' dNDF_In_Vitro_Hours ratio both read the result.
                CompositeChemicalComponent.CHO_NDF = CompositeChemicalComponent.CHO_NDF / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Lignin_DM = CompositeChemicalComponent.CHO_Lignin_DM / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Lactic = CompositeChemicalComponent.CHO_Lactic / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Butyric = CompositeChemicalComponent.CHO_Butyric / (nbatchweightOrginal * (nCompDM / 100))
                ' Ash is scaled like the other CHO fields. A sum of 630 over a DM of 90 gives 7.
                CompositeChemicalComponent.CHO_ASH = CompositeChemicalComponent.CHO_ASH / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_ADF = CompositeChemicalComponent.CHO_ADF / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.CHO_Acetic = CompositeChemicalComponent.CHO_Acetic / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A zeroed NDF sends dNDF_In_Vitro_Hours at the end to its 0 branch. Zeroed Starch
                ' does the same for the two dStarch ratios, so none of the three ratios keeps a
                ' raw sum.
                CompositeChemicalComponent.CHO_Sugar = 0F
                CompositeChemicalComponent.CHO_Starch = 0F
                CompositeChemicalComponent.CHO_Soluble_Fiber = 0F
                CompositeChemicalComponent.CHO_Propionic = 0F
                CompositeChemicalComponent.CHO_peNDF = 0F
                CompositeChemicalComponent.CHO_Other_OAs = 0F
                CompositeChemicalComponent.CHO_NFC = 0F
                CompositeChemicalComponent.CHO_NDF = 0F
                CompositeChemicalComponent.CHO_Lignin_DM = 0F
                CompositeChemicalComponent.CHO_Lactic = 0F
                CompositeChemicalComponent.CHO_Butyric = 0F
                CompositeChemicalComponent.CHO_ASH = 0F
                CompositeChemicalComponent.CHO_ADF = 0F
                CompositeChemicalComponent.CHO_Acetic = 0F
            End If

            ' This step runs once every CHO field, NDF included, is per DM. It runs before the
            ' fat, amino acid and all later blocks are scaled.
            Me.CalculateValueForCompositeForNDFPercentage(iCompIndex)

            ' The fat block follows the NDF percentage call. If that call lets an exception
            ' escape, every FAT field and every block after it stays at its raw sum.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' Each fatty acid from C12:0 through C18:3 is divided on its own. This method does
                ' not check that their total stays within FAT_EE.
                CompositeChemicalComponent.FAT_C12_0 = CompositeChemicalComponent.FAT_C12_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C14_0 = CompositeChemicalComponent.FAT_C14_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C16_0 = CompositeChemicalComponent.FAT_C16_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C16_1 = CompositeChemicalComponent.FAT_C16_1 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_0 = CompositeChemicalComponent.FAT_C18_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_1_Cis = CompositeChemicalComponent.FAT_C18_1_Cis / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_1_Trans = CompositeChemicalComponent.FAT_C18_1_Trans / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_2 = CompositeChemicalComponent.FAT_C18_2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_3 = CompositeChemicalComponent.FAT_C18_3 / (nbatchweightOrginal * (nCompDM / 100))
                ' FAT_EE is the parent for General_Vegetable_Fat and FAT_TFA_EE at the end, so it
                ' has to be divided here first.
                CompositeChemicalComponent.FAT_EE = CompositeChemicalComponent.FAT_EE / (nbatchweightOrginal * (nCompDM / 100))
                ' Glycerol and Other_Lipid are scaled as separate amounts beside EE; neither is
                ' derived from EE here.
                CompositeChemicalComponent.FAT_Glycerol = CompositeChemicalComponent.FAT_Glycerol / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_Other_Lipid = CompositeChemicalComponent.FAT_Other_Lipid / (nbatchweightOrginal * (nCompDM / 100))
                ' The long-chain acids EPA, DHA, C18:4 and DPA are divided by the same DM as the
                ' shorter chains above them.
                CompositeChemicalComponent.FAT_EPA = CompositeChemicalComponent.FAT_EPA / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_DHA = CompositeChemicalComponent.FAT_DHA / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_C18_4 = CompositeChemicalComponent.FAT_C18_4 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.FAT_DPA = CompositeChemicalComponent.FAT_DPA / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Zeroing EE here also sends General_Vegetable_Fat and FAT_TFA_EE to their 0
                ' branches at the end, because both test EE for zero.
                CompositeChemicalComponent.FAT_C12_0 = 0F
                CompositeChemicalComponent.FAT_C14_0 = 0F
                CompositeChemicalComponent.FAT_C16_0 = 0F
                CompositeChemicalComponent.FAT_C16_1 = 0F
                CompositeChemicalComponent.FAT_C18_0 = 0F
                CompositeChemicalComponent.FAT_C18_1_Cis = 0F
                CompositeChemicalComponent.FAT_C18_1_Trans = 0F
                CompositeChemicalComponent.FAT_C18_2 = 0F
                CompositeChemicalComponent.FAT_C18_3 = 0F
                CompositeChemicalComponent.FAT_EE = 0F
                CompositeChemicalComponent.FAT_Glycerol = 0F
                CompositeChemicalComponent.FAT_Other_Lipid = 0F
                CompositeChemicalComponent.FAT_EPA = 0F
                CompositeChemicalComponent.FAT_DHA = 0F
                CompositeChemicalComponent.FAT_C18_4 = 0F
                CompositeChemicalComponent.FAT_DPA = 0F
            End If

            ' Amino acids use the same divisor. A LYS sum of 72 with a DM of 90 ends as 0.8.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.AA_ARG = CompositeChemicalComponent.AA_ARG / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_HIS = CompositeChemicalComponent.AA_HIS / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_ILE = CompositeChemicalComponent.AA_ILE / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_LEU = CompositeChemicalComponent.AA_LEU / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_LYS = CompositeChemicalComponent.AA_LYS / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_MET = CompositeChemicalComponent.AA_MET / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_PHE = CompositeChemicalComponent.AA_PHE / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_THR = CompositeChemicalComponent.AA_THR / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_TRP = CompositeChemicalComponent.AA_TRP / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_VAL = CompositeChemicalComponent.AA_VAL / (nbatchweightOrginal * (nCompDM / 100))
                ' AA_Leucine, AA_Isoleucine and AA_Valine are scaled independently of AA_LEU,
                ' AA_ILE and AA_VAL. The method makes no link between the two sets.
                CompositeChemicalComponent.AA_Leucine = CompositeChemicalComponent.AA_Leucine / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_Isoleucine = CompositeChemicalComponent.AA_Isoleucine / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.AA_Valine = CompositeChemicalComponent.AA_Valine / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A non-positive DM clears every amino acid, both name sets included, to 0.
                CompositeChemicalComponent.AA_ARG = 0F
                CompositeChemicalComponent.AA_HIS = 0F
                CompositeChemicalComponent.AA_ILE = 0F
                CompositeChemicalComponent.AA_LEU = 0F
                CompositeChemicalComponent.AA_LYS = 0F
                CompositeChemicalComponent.AA_MET = 0F
                CompositeChemicalComponent.AA_PHE = 0F
                CompositeChemicalComponent.AA_THR = 0F
                CompositeChemicalComponent.AA_TRP = 0F
                CompositeChemicalComponent.AA_VAL = 0F
                CompositeChemicalComponent.AA_Leucine = 0F
                CompositeChemicalComponent.AA_Isoleucine = 0F
                CompositeChemicalComponent.AA_Valine = 0F
            End If

            ' Additive amounts are spread over DM the same way. A Monensin sum of 2700 with a DM
            ' of 90 ends as 30 per unit of DM.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.ADDITIVES_Aureomycin = CompositeChemicalComponent.ADDITIVES_Aureomycin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Beta_Agonist = CompositeChemicalComponent.ADDITIVES_Beta_Agonist / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Chlortetracycline = CompositeChemicalComponent.ADDITIVES_Chlortetracycline / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Decoquinate = CompositeChemicalComponent.ADDITIVES_Decoquinate / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Enzymes = CompositeChemicalComponent.ADDITIVES_Enzymes / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Flavor = CompositeChemicalComponent.ADDITIVES_Flavor / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Lasalocid = CompositeChemicalComponent.ADDITIVES_Lasalocid / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Monensin = CompositeChemicalComponent.ADDITIVES_Monensin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Oxytetracycline = CompositeChemicalComponent.ADDITIVES_Oxytetracycline / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Pigment = CompositeChemicalComponent.ADDITIVES_Pigment / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Salinomycin = CompositeChemicalComponent.ADDITIVES_Salinomycin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Toxin_Binders = CompositeChemicalComponent.ADDITIVES_Toxin_Binders / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Virginiamycin = CompositeChemicalComponent.ADDITIVES_Virginiamycin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Yeast = CompositeChemicalComponent.ADDITIVES_Yeast / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Zinc_Bacitracin = CompositeChemicalComponent.ADDITIVES_Zinc_Bacitracin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Altosid = CompositeChemicalComponent.ADDITIVES_Altosid / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Amprolium = CompositeChemicalComponent.ADDITIVES_Amprolium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Bambermycin = CompositeChemicalComponent.ADDITIVES_Bambermycin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Clarifly = CompositeChemicalComponent.ADDITIVES_Clarifly / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_EDDI = CompositeChemicalComponent.ADDITIVES_EDDI / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Fenbendazole = CompositeChemicalComponent.ADDITIVES_Fenbendazole / (nbatchweightOrginal * (nCompDM / 100))
                ' MGA is divided like the other additives; no additive in this block is treated
                ' differently.
                CompositeChemicalComponent.ADDITIVES_MGA = CompositeChemicalComponent.ADDITIVES_MGA / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Neomycin_Base = CompositeChemicalComponent.ADDITIVES_Neomycin_Base / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Rabon = CompositeChemicalComponent.ADDITIVES_Rabon / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Rumatel = CompositeChemicalComponent.ADDITIVES_Rumatel / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Tilmicosin = CompositeChemicalComponent.ADDITIVES_Tilmicosin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Tylosin = CompositeChemicalComponent.ADDITIVES_Tylosin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Zilpaterol = CompositeChemicalComponent.ADDITIVES_Zilpaterol / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_BMD = CompositeChemicalComponent.ADDITIVES_BMD / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Sulfamethazine = CompositeChemicalComponent.ADDITIVES_Sulfamethazine / (nbatchweightOrginal * (nCompDM / 100))
                'new additives lalomycin, ractopamine
                CompositeChemicalComponent.ADDITIVES_Laidlomycin = CompositeChemicalComponent.ADDITIVES_Laidlomycin / (nbatchweightOrginal * (nCompDM / 100))
                ' Poloxalene and Ractopamine sit at the end of the division list. Together with
                ' Laidlomycin, they also close the zero list below, which keeps the two lists in
                ' step.
                CompositeChemicalComponent.ADDITIVES_Poloxalene = CompositeChemicalComponent.ADDITIVES_Poloxalene / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.ADDITIVES_Ractopamine = CompositeChemicalComponent.ADDITIVES_Ractopamine / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Each of the additives divided above has a matching zero line here. A new
                ' additive needs a line in both places to behave the same when DM is missing.
                CompositeChemicalComponent.ADDITIVES_Aureomycin = 0F
                CompositeChemicalComponent.ADDITIVES_Beta_Agonist = 0F
                CompositeChemicalComponent.ADDITIVES_Chlortetracycline = 0F
                CompositeChemicalComponent.ADDITIVES_Decoquinate = 0F
                CompositeChemicalComponent.ADDITIVES_Enzymes = 0F
                CompositeChemicalComponent.ADDITIVES_Flavor = 0F
                CompositeChemicalComponent.ADDITIVES_Lasalocid = 0F
                CompositeChemicalComponent.ADDITIVES_Monensin = 0F
                CompositeChemicalComponent.ADDITIVES_Oxytetracycline = 0F
                CompositeChemicalComponent.ADDITIVES_Pigment = 0F
                CompositeChemicalComponent.ADDITIVES_Salinomycin = 0F
                CompositeChemicalComponent.ADDITIVES_Toxin_Binders = 0F
                CompositeChemicalComponent.ADDITIVES_Virginiamycin = 0F
                CompositeChemicalComponent.ADDITIVES_Yeast = 0F
                CompositeChemicalComponent.ADDITIVES_Zinc_Bacitracin = 0F
                CompositeChemicalComponent.ADDITIVES_Altosid = 0F
                CompositeChemicalComponent.ADDITIVES_Amprolium = 0F
                CompositeChemicalComponent.ADDITIVES_Bambermycin = 0F
                CompositeChemicalComponent.ADDITIVES_Clarifly = 0F
                CompositeChemicalComponent.ADDITIVES_EDDI = 0F
                CompositeChemicalComponent.ADDITIVES_Fenbendazole = 0F
                CompositeChemicalComponent.ADDITIVES_MGA = 0F
                CompositeChemicalComponent.ADDITIVES_Neomycin_Base = 0F
                CompositeChemicalComponent.ADDITIVES_Rabon = 0F
                CompositeChemicalComponent.ADDITIVES_Rumatel = 0F
                CompositeChemicalComponent.ADDITIVES_Tilmicosin = 0F
                CompositeChemicalComponent.ADDITIVES_Tylosin = 0F
                CompositeChemicalComponent.ADDITIVES_Zilpaterol = 0F
                CompositeChemicalComponent.ADDITIVES_BMD = 0F
                CompositeChemicalComponent.ADDITIVES_Sulfamethazine = 0F
                CompositeChemicalComponent.ADDITIVES_Laidlomycin = 0F
                CompositeChemicalComponent.ADDITIVES_Poloxalene = 0F
                CompositeChemicalComponent.ADDITIVES_Ractopamine = 0F
            End If

            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' IDs, rates and factors are divided by DM exactly like the amounts above. They
                ' come out as blend values only if their sums were built on the same basis.
                CompositeChemicalComponent.IDS_CHO_A1_ID = CompositeChemicalComponent.IDS_CHO_A1_ID / (nbatchweightOrginal * (nCompDM / 100))
                ' An A2 digestibility sum of 8100 with a DM of 90 gives 90. That reads as an
                ' average only when each ingredient's value entered the sum already multiplied by
                ' its DM share.
                CompositeChemicalComponent.IDS_CHO_A2_ID = CompositeChemicalComponent.IDS_CHO_A2_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_A3_ID = CompositeChemicalComponent.IDS_CHO_A3_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_A4_ID = CompositeChemicalComponent.IDS_CHO_A4_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_B1_ID = CompositeChemicalComponent.IDS_CHO_B1_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_B2_ID = CompositeChemicalComponent.IDS_CHO_B2_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_B3_ID = CompositeChemicalComponent.IDS_CHO_B3_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_CHO_C_ID = CompositeChemicalComponent.IDS_CHO_C_ID / (nbatchweightOrginal * (nCompDM / 100))
                ' The protein fraction IDs, from A to C, follow the carbohydrate IDs with the same
                ' divisor.
                CompositeChemicalComponent.IDS_PRT_A_ID = CompositeChemicalComponent.IDS_PRT_A_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_PRT_B1_ID = CompositeChemicalComponent.IDS_PRT_B1_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_PRT_B2_ID = CompositeChemicalComponent.IDS_PRT_B2_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_PRT_B3_ID = CompositeChemicalComponent.IDS_PRT_B3_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDS_PRT_C_ID = CompositeChemicalComponent.IDS_PRT_C_ID / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Zeroed IDs mean a composite without a positive DM reports 0 for every fraction
                ' ID rather than a sum.
                CompositeChemicalComponent.IDS_CHO_A1_ID = 0F
                CompositeChemicalComponent.IDS_CHO_A2_ID = 0F
                CompositeChemicalComponent.IDS_CHO_A3_ID = 0F
                CompositeChemicalComponent.IDS_CHO_A4_ID = 0F
                CompositeChemicalComponent.IDS_CHO_B1_ID = 0F
                CompositeChemicalComponent.IDS_CHO_B2_ID = 0F
                CompositeChemicalComponent.IDS_CHO_B3_ID = 0F
                CompositeChemicalComponent.IDS_CHO_C_ID = 0F
                CompositeChemicalComponent.IDS_PRT_A_ID = 0F
                CompositeChemicalComponent.IDS_PRT_B1_ID = 0F
                CompositeChemicalComponent.IDS_PRT_B2_ID = 0F
                CompositeChemicalComponent.IDS_PRT_B3_ID = 0F
                CompositeChemicalComponent.IDS_PRT_C_ID = 0F
            End If

            ' The kd rates use the same divisor as amounts. A CHO_B1 rate sum of 1800 with a DM of
            ' 90 gives 20.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.Rates_CHO_A1_kd = CompositeChemicalComponent.Rates_CHO_A1_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_A2_kd = CompositeChemicalComponent.Rates_CHO_A2_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_A3_kd = CompositeChemicalComponent.Rates_CHO_A3_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_A4_kd = CompositeChemicalComponent.Rates_CHO_A4_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_B1_kd = CompositeChemicalComponent.Rates_CHO_B1_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_B2_kd = CompositeChemicalComponent.Rates_CHO_B2_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_B3_kd = CompositeChemicalComponent.Rates_CHO_B3_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_CHO_C_kd = CompositeChemicalComponent.Rates_CHO_C_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_PRT_A_kd = CompositeChemicalComponent.Rates_PRT_A_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_PRT_B1_kd = CompositeChemicalComponent.Rates_PRT_B1_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_PRT_B2_kd = CompositeChemicalComponent.Rates_PRT_B2_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_PRT_B3_kd = CompositeChemicalComponent.Rates_PRT_B3_kd / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_PRT_C_kd = CompositeChemicalComponent.Rates_PRT_C_kd / (nbatchweightOrginal * (nCompDM / 100))
                ' The in-vitro rates at 12, 30, 120, 240 and then 72 hours are each divided on
                ' their own line. Their order has no effect because each line touches only its own
                ' field.
                CompositeChemicalComponent.Rates_dNDF_12HR = CompositeChemicalComponent.Rates_dNDF_12HR / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_dNDF_30HR = CompositeChemicalComponent.Rates_dNDF_30HR / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_dNDF_120HR = CompositeChemicalComponent.Rates_dNDF_120HR / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_dNDF_240HR = CompositeChemicalComponent.Rates_dNDF_240HR / (nbatchweightOrginal * (nCompDM / 100))
                ' RUN_Ross and IUN_Ross are divided like the rates beside them.
                CompositeChemicalComponent.Rates_RUN_Ross = CompositeChemicalComponent.Rates_RUN_Ross / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_IUN_Ross = CompositeChemicalComponent.Rates_IUN_Ross / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Rates_dNDF_72HR = CompositeChemicalComponent.Rates_dNDF_72HR / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' The rate zero list mirrors the division list field for field, including the
                ' 72-hour rate at the end.
                CompositeChemicalComponent.Rates_CHO_A1_kd = 0F
                CompositeChemicalComponent.Rates_CHO_A2_kd = 0F
                CompositeChemicalComponent.Rates_CHO_A3_kd = 0F
                CompositeChemicalComponent.Rates_CHO_A4_kd = 0F
                CompositeChemicalComponent.Rates_CHO_B1_kd = 0F
                CompositeChemicalComponent.Rates_CHO_B2_kd = 0F
                CompositeChemicalComponent.Rates_CHO_B3_kd = 0F
                CompositeChemicalComponent.Rates_CHO_C_kd = 0F
                CompositeChemicalComponent.Rates_PRT_A_kd = 0F
                CompositeChemicalComponent.Rates_PRT_B1_kd = 0F
                CompositeChemicalComponent.Rates_PRT_B2_kd = 0F
                CompositeChemicalComponent.Rates_PRT_B3_kd = 0F
                CompositeChemicalComponent.Rates_PRT_C_kd = 0F
                CompositeChemicalComponent.Rates_dNDF_12HR = 0F
                CompositeChemicalComponent.Rates_dNDF_30HR = 0F
                CompositeChemicalComponent.Rates_dNDF_120HR = 0F
                CompositeChemicalComponent.Rates_dNDF_240HR = 0F
                CompositeChemicalComponent.Rates_RUN_Ross = 0F
                CompositeChemicalComponent.Rates_IUN_Ross = 0F
                CompositeChemicalComponent.Rates_dNDF_72HR = 0F
            End If

            ' IDFA_Adj_Factor is divided by DM like the fatty acid values. A factor sum of 90 with
            ' a DM of 90 ends as 1.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.IDFA_Adj_Factor = CompositeChemicalComponent.IDFA_Adj_Factor / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C12_0 = CompositeChemicalComponent.IDFA_C12_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C14_0 = CompositeChemicalComponent.IDFA_C14_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C16_0 = CompositeChemicalComponent.IDFA_C16_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C16_1 = CompositeChemicalComponent.IDFA_C16_1 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_0 = CompositeChemicalComponent.IDFA_C18_0 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_1_Cis = CompositeChemicalComponent.IDFA_C18_1_Cis / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_1_Trans = CompositeChemicalComponent.IDFA_C18_1_Trans / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_2 = CompositeChemicalComponent.IDFA_C18_2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_3 = CompositeChemicalComponent.IDFA_C18_3 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_FAT = CompositeChemicalComponent.IDFA_FAT / (nbatchweightOrginal * (nCompDM / 100))
                ' The lipolysis rate gets the same divisor as the IDFA digestibilities around it.
                CompositeChemicalComponent.IDFA_Lipolysis_Rate = CompositeChemicalComponent.IDFA_Lipolysis_Rate / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_OtherLipid_ID = CompositeChemicalComponent.IDFA_OtherLipid_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_Ash = CompositeChemicalComponent.IDFA_Ash / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_C18_4_ID = CompositeChemicalComponent.IDFA_C18_4_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_DHA_ID = CompositeChemicalComponent.IDFA_DHA_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_DPA_ID = CompositeChemicalComponent.IDFA_DPA_ID / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.IDFA_EPA_ID = CompositeChemicalComponent.IDFA_EPA_ID / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A non-positive DM clears every IDFA value, the adjustment factor included, to 0.
                CompositeChemicalComponent.IDFA_Adj_Factor = 0F
                CompositeChemicalComponent.IDFA_C12_0 = 0F
                CompositeChemicalComponent.IDFA_C14_0 = 0F
                CompositeChemicalComponent.IDFA_C16_0 = 0F
                CompositeChemicalComponent.IDFA_C16_1 = 0F
                CompositeChemicalComponent.IDFA_C18_0 = 0F
                CompositeChemicalComponent.IDFA_C18_1_Cis = 0F
                CompositeChemicalComponent.IDFA_C18_1_Trans = 0F
                CompositeChemicalComponent.IDFA_C18_2 = 0F
                CompositeChemicalComponent.IDFA_C18_3 = 0F
                CompositeChemicalComponent.IDFA_FAT = 0F
                CompositeChemicalComponent.IDFA_Lipolysis_Rate = 0F
                CompositeChemicalComponent.IDFA_OtherLipid_ID = 0F
                CompositeChemicalComponent.IDFA_Ash = 0F
                CompositeChemicalComponent.IDFA_C18_4_ID = 0F
                CompositeChemicalComponent.IDFA_DHA_ID = 0F
                CompositeChemicalComponent.IDFA_DPA_ID = 0F
                CompositeChemicalComponent.IDFA_EPA_ID = 0F
            End If

            ' Bioavailability values get the same treatment. A Ca sum of 4500 with a DM of 90
            ' gives 50.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.BioAvails_Ca = CompositeChemicalComponent.BioAvails_Ca / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_CL = CompositeChemicalComponent.BioAvails_CL / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_CO = CompositeChemicalComponent.BioAvails_CO / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_CU = CompositeChemicalComponent.BioAvails_CU / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_FE = CompositeChemicalComponent.BioAvails_FE / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_I = CompositeChemicalComponent.BioAvails_I / (nbatchweightOrginal * (nCompDM / 100))
                ' Both inputted DCAD values are divided by DM like the coefficients around them.
                CompositeChemicalComponent.BioAvails_INOUTTED_DCAD1 = CompositeChemicalComponent.BioAvails_INOUTTED_DCAD1 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_INOUTTED_DCAD2 = CompositeChemicalComponent.BioAvails_INOUTTED_DCAD2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_K = CompositeChemicalComponent.BioAvails_K / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_Mg = CompositeChemicalComponent.BioAvails_Mg / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_MN = CompositeChemicalComponent.BioAvails_MN / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_Na = CompositeChemicalComponent.BioAvails_Na / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_P = CompositeChemicalComponent.BioAvails_P / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_S = CompositeChemicalComponent.BioAvails_S / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_SE = CompositeChemicalComponent.BioAvails_SE / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_VIT_A = CompositeChemicalComponent.BioAvails_VIT_A / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_VIT_D = CompositeChemicalComponent.BioAvails_VIT_D / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_VIT_E = CompositeChemicalComponent.BioAvails_VIT_E / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.BioAvails_ZN = CompositeChemicalComponent.BioAvails_ZN / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' The bioavailability zero list covers the same fields as the division list, so
                ' none keeps a raw sum when DM is missing.
                CompositeChemicalComponent.BioAvails_Ca = 0F
                CompositeChemicalComponent.BioAvails_CL = 0F
                CompositeChemicalComponent.BioAvails_CO = 0F
                CompositeChemicalComponent.BioAvails_CU = 0F
                CompositeChemicalComponent.BioAvails_FE = 0F
                CompositeChemicalComponent.BioAvails_I = 0F
                CompositeChemicalComponent.BioAvails_INOUTTED_DCAD1 = 0F
                CompositeChemicalComponent.BioAvails_INOUTTED_DCAD2 = 0F
                CompositeChemicalComponent.BioAvails_K = 0F
                CompositeChemicalComponent.BioAvails_Mg = 0F
                CompositeChemicalComponent.BioAvails_MN = 0F
                CompositeChemicalComponent.BioAvails_Na = 0F
                CompositeChemicalComponent.BioAvails_P = 0F
                CompositeChemicalComponent.BioAvails_S = 0F
                CompositeChemicalComponent.BioAvails_SE = 0F
                CompositeChemicalComponent.BioAvails_VIT_A = 0F
                CompositeChemicalComponent.BioAvails_VIT_D = 0F
                CompositeChemicalComponent.BioAvails_VIT_E = 0F
                CompositeChemicalComponent.BioAvails_ZN = 0F
            End If

            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' Iron, Cobolt, Copper, Manganese, Selenium and Zinc must be per DM before the
                ' organic fraction percentages below use them as divisors.
                CompositeChemicalComponent.Mineral_Calcium = CompositeChemicalComponent.Mineral_Calcium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Chlorine = CompositeChemicalComponent.Mineral_Chlorine / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Cobolt = CompositeChemicalComponent.Mineral_Cobolt / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Copper = CompositeChemicalComponent.Mineral_Copper / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Iodine = CompositeChemicalComponent.Mineral_Iodine / (nbatchweightOrginal * (nCompDM / 100))
                ' An iron sum of 18 with a DM of 90 gives 0.2. This is the Mineral_Iron value used
                ' in the Organic Fe example below.
                CompositeChemicalComponent.Mineral_Iron = CompositeChemicalComponent.Mineral_Iron / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Magnesium = CompositeChemicalComponent.Mineral_Magnesium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Manganese = CompositeChemicalComponent.Mineral_Manganese / (nbatchweightOrginal * (nCompDM / 100))
                ' Phosphorus is scaled here. Mineral_P_avail has its own block further down and is
                ' not derived from this value.
                CompositeChemicalComponent.Mineral_Phosphorus = CompositeChemicalComponent.Mineral_Phosphorus / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Potassium = CompositeChemicalComponent.Mineral_Potassium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Selenium = CompositeChemicalComponent.Mineral_Selenium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Sodium = CompositeChemicalComponent.Mineral_Sodium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Sulfur = CompositeChemicalComponent.Mineral_Sulfur / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mineral_Zinc = CompositeChemicalComponent.Mineral_Zinc / (nbatchweightOrginal * (nCompDM / 100))
                ' Molybdenum closes the mineral block with the same divisor; no organic fraction
                ' below uses it.
                CompositeChemicalComponent.Mineral_Molybdenum = CompositeChemicalComponent.Mineral_Molybdenum / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Zeroing Cobolt, Copper, Manganese, Selenium and Zinc here sends each organic
                ' fraction that divides by them to its 0 branch, in the same way as iron.
                CompositeChemicalComponent.Mineral_Calcium = 0F
                CompositeChemicalComponent.Mineral_Chlorine = 0F
                CompositeChemicalComponent.Mineral_Cobolt = 0F
                CompositeChemicalComponent.Mineral_Copper = 0F
                CompositeChemicalComponent.Mineral_Iodine = 0F
                CompositeChemicalComponent.Mineral_Iron = 0F
                CompositeChemicalComponent.Mineral_Magnesium = 0F
                CompositeChemicalComponent.Mineral_Manganese = 0F
                CompositeChemicalComponent.Mineral_Phosphorus = 0F
                CompositeChemicalComponent.Mineral_Potassium = 0F
                CompositeChemicalComponent.Mineral_Selenium = 0F
                CompositeChemicalComponent.Mineral_Sodium = 0F
                CompositeChemicalComponent.Mineral_Sulfur = 0F
                CompositeChemicalComponent.Mineral_Zinc = 0F
                CompositeChemicalComponent.Mineral_Molybdenum = 0F
            End If

            ' The parent is tested after it has been scaled. A DM of zero has already set
            ' Mineral_Iron to 0 above, so the organic fraction becomes 0 as well.
            If CompositeChemicalComponent.Mineral_Iron <> 0 Then
                ' Organic Fe is divided by the real batch weight, not by DM, and then taken as a
                ' percent of the per-DM iron. With an organic Fe sum of 50, a batch weight of 1000
                ' and Mineral_Iron of 0.2 after scaling, the result is 50 / 1000 / 0.2 * 100 = 25.
                CompositeChemicalComponent.Mineral_Organic_Fe = (CompositeChemicalComponent.Mineral_Organic_Fe / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Iron) * 100
            Else
                ' Mineral_Organic_Fe appears in no DM block, so this 0 replaces its raw sum
                ' whenever the scaled iron is zero.
                CompositeChemicalComponent.Mineral_Organic_Fe = 0F
            End If

            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' P_avail is scaled like an amount, not expressed as a share of phosphorus.
                CompositeChemicalComponent.Mineral_P_avail = CompositeChemicalComponent.Mineral_P_avail / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Zeroed with the other per-DM values when DM is not positive.
                CompositeChemicalComponent.Mineral_P_avail = 0F
            End If

            ' A Choline sum of 180 with a DM of 90 gives 2. Biotin and Niacin use the same divisor
            ' in this block.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.Vit_Biotin = CompositeChemicalComponent.Vit_Biotin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Choline = CompositeChemicalComponent.Vit_Choline / (nbatchweightOrginal * (nCompDM / 100))
                ' Vit_Chromium is scaled here because Vit_Organic_Chromium below is a percentage
                ' of it.
                CompositeChemicalComponent.Vit_Chromium = CompositeChemicalComponent.Vit_Chromium / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Niacin = CompositeChemicalComponent.Vit_Niacin / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A non-positive DM zeroes Chromium here, so the organic chromium step that
                ' follows takes its 0 branch.
                CompositeChemicalComponent.Vit_Biotin = 0F
                CompositeChemicalComponent.Vit_Choline = 0F
                CompositeChemicalComponent.Vit_Chromium = 0F
                CompositeChemicalComponent.Vit_Niacin = 0F
            End If

            ' The test reads the scaled Chromium, so any nonzero value, negative included, takes
            ' the division branch. Only the parent is tested; the batch weight is used as read.
            If CompositeChemicalComponent.Vit_Chromium <> 0 Then
                ' Chromium is the one organic fraction whose parent sits in the Vit block. The
                ' others below divide by the Mineral_ fields.
                CompositeChemicalComponent.Vit_Organic_Chromium = (CompositeChemicalComponent.Vit_Organic_Chromium / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Vit_Chromium) * 100
            Else
                ' The organic chromium sum is replaced with 0 rather than kept raw.
                CompositeChemicalComponent.Vit_Organic_Chromium = 0F
            End If

            ' As with iron, the cobalt parent was divided by DM in the mineral block.
            ' Vit_Organic_Cobalt appears in no DM block, so the value read here is still its raw
            ' sum.
            If CompositeChemicalComponent.Mineral_Cobolt <> 0 Then
                ' Vit_Organic_Cobalt is a percentage of Mineral_Cobolt, the parent field as it is
                ' spelled on the component.
                CompositeChemicalComponent.Vit_Organic_Cobalt = (CompositeChemicalComponent.Vit_Organic_Cobalt / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Cobolt) * 100
            Else
                CompositeChemicalComponent.Vit_Organic_Cobalt = 0F
            End If

            If CompositeChemicalComponent.Mineral_Copper <> 0 Then
                ' An organic Cu sum of 400, a batch weight of 2000 and Copper of 1 per DM give 400
                ' / 2000 / 1 * 100 = 20.
                CompositeChemicalComponent.Vit_Organic_Copper = (CompositeChemicalComponent.Vit_Organic_Copper / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Copper) * 100
            Else
                ' A Copper of zero, including one zeroed for a missing DM, gives 0 here.
                CompositeChemicalComponent.Vit_Organic_Copper = 0F
            End If

            If CompositeChemicalComponent.Mineral_Manganese <> 0 Then
                ' An organic Mn sum of 90, a batch weight of 1500 and Manganese of 0.3 per DM give
                ' 90 / 1500 / 0.3 * 100 = 20.
                CompositeChemicalComponent.Vit_Organic_Manganese = (CompositeChemicalComponent.Vit_Organic_Manganese / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Manganese) * 100
            Else
                ' The 0 branch covers a zero Manganese, whether it came from the sums or from a
                ' missing DM.
                CompositeChemicalComponent.Vit_Organic_Manganese = 0F
            End If

            If CompositeChemicalComponent.Mineral_Selenium <> 0 Then
                ' Selenium follows the same formula, with the organic sum over nBatchWeight and
                ' the scaled Mineral_Selenium as the base.
                CompositeChemicalComponent.Vit_Organic_Selenium = (CompositeChemicalComponent.Vit_Organic_Selenium / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Selenium) * 100
            Else
                ' The organic selenium sum is replaced with 0 when the Selenium base is zero.
                CompositeChemicalComponent.Vit_Organic_Selenium = 0F
            End If

            If CompositeChemicalComponent.Mineral_Zinc <> 0 Then
                ' An organic Zn sum of 120, a batch weight of 2000 and Zinc of 0.5 per DM give 120
                ' / 2000 / 0.5 * 100 = 12.
                CompositeChemicalComponent.Vit_Organic_Zinc = (CompositeChemicalComponent.Vit_Organic_Zinc / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Mineral_Zinc) * 100
            Else
                ' A zero Zinc base gives 0 for the organic zinc share.
                CompositeChemicalComponent.Vit_Organic_Zinc = 0F
            End If

            ' A Vitamin A sum of 900000 with a DM of 90 ends as 10000 per unit of DM.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.Vit_Vitamin_A = CompositeChemicalComponent.Vit_Vitamin_A / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Vitamin_D = CompositeChemicalComponent.Vit_Vitamin_D / (nbatchweightOrginal * (nCompDM / 100))
                ' Vitamin E must be per DM before Vit_Natural_Vit_E below uses it as the divisor.
                CompositeChemicalComponent.Vit_Vitamin_E = CompositeChemicalComponent.Vit_Vitamin_E / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Beta_Carotene = CompositeChemicalComponent.Vit_Beta_Carotene / (nbatchweightOrginal * (nCompDM / 100))
                ' Carotene and Beta_Carotene are divided separately; neither is derived from the
                ' other here.
                CompositeChemicalComponent.Vit_Carotene = CompositeChemicalComponent.Vit_Carotene / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Vit_C = CompositeChemicalComponent.Vit_Vit_C / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Vit_B12 = CompositeChemicalComponent.Vit_Vit_B12 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Menadione = CompositeChemicalComponent.Vit_Menadione / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_PantothenicAcid = CompositeChemicalComponent.Vit_PantothenicAcid / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Pyridoxine = CompositeChemicalComponent.Vit_Pyridoxine / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_Riboflavin = CompositeChemicalComponent.Vit_Riboflavin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Vit_FolicAcid = CompositeChemicalComponent.Vit_FolicAcid / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' A non-positive DM zeroes Vitamin E here, so Natural Vit E below takes its 0
                ' branch.
                CompositeChemicalComponent.Vit_Vitamin_A = 0F
                CompositeChemicalComponent.Vit_Vitamin_D = 0F
                CompositeChemicalComponent.Vit_Vitamin_E = 0F
                CompositeChemicalComponent.Vit_Beta_Carotene = 0F
                CompositeChemicalComponent.Vit_Carotene = 0F
                CompositeChemicalComponent.Vit_Vit_C = 0F
                CompositeChemicalComponent.Vit_Vit_B12 = 0F
                CompositeChemicalComponent.Vit_Menadione = 0F
                CompositeChemicalComponent.Vit_PantothenicAcid = 0F
                CompositeChemicalComponent.Vit_Pyridoxine = 0F
                CompositeChemicalComponent.Vit_Riboflavin = 0F
                CompositeChemicalComponent.Vit_FolicAcid = 0F
            End If

            ' The test reads Vit_Vitamin_E after the block just above has scaled it, so the
            ' division that follows uses the per-DM base.
            If CompositeChemicalComponent.Vit_Vitamin_E <> 0 Then
                ' This follows the same pattern as the organic minerals. A natural E sum of 300, a
                ' batch weight of 1000 and Vitamin E of 1.5 per DM give 300 / 1000 / 1.5 * 100 =
                ' 20.
                CompositeChemicalComponent.Vit_Natural_Vit_E = (CompositeChemicalComponent.Vit_Natural_Vit_E / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Vit_Vitamin_E) * 100
            Else
                ' The natural E sum is cleared rather than kept when Vitamin E is zero.
                CompositeChemicalComponent.Vit_Natural_Vit_E = 0F
            End If

            ' Thiamine has a block of its own after the Natural Vit E step. Its position has no
            ' effect on that step, which does not read it.
            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                CompositeChemicalComponent.Vit_Thiamine = CompositeChemicalComponent.Vit_Thiamine / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' Thiamine follows the same zero rule as every other per-DM block.
                CompositeChemicalComponent.Vit_Thiamine = 0F
            End If

            If nbatchweightOrginal * (nCompDM / 100) > 0 Then
                ' Toxins are scaled like nutrients, so a DM of zero reports them as 0 rather than
                ' as their raw sums.
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_B1 = CompositeChemicalComponent.Mycotoxin_Aflatoxin_B1 / (nbatchweightOrginal * (nCompDM / 100))
                ' An Aflatoxin B2 sum of 180 with a DM of 90 ends as 2. Each toxin is divided on
                ' its own line.
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_B2 = CompositeChemicalComponent.Mycotoxin_Aflatoxin_B2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_G1 = CompositeChemicalComponent.Mycotoxin_Aflatoxin_G1 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_G2 = CompositeChemicalComponent.Mycotoxin_Aflatoxin_G2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Citrinin = CompositeChemicalComponent.Mycotoxin_Citrinin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_DON_15_Acetyl = CompositeChemicalComponent.Mycotoxin_DON_15_Acetyl / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_DON_3_Acetyl = CompositeChemicalComponent.Mycotoxin_DON_3_Acetyl / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Ergot = CompositeChemicalComponent.Mycotoxin_Ergot / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B1 = CompositeChemicalComponent.Mycotoxin_Fumonisin_B1 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B2 = CompositeChemicalComponent.Mycotoxin_Fumonisin_B2 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B3 = CompositeChemicalComponent.Mycotoxin_Fumonisin_B3 / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Mold = CompositeChemicalComponent.Mycotoxin_Mold / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Ochratoxin = CompositeChemicalComponent.Mycotoxin_Ochratoxin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Patulin = CompositeChemicalComponent.Mycotoxin_Patulin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Slaframine = CompositeChemicalComponent.Mycotoxin_Slaframine / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_T2 = CompositeChemicalComponent.Mycotoxin_T2 / (nbatchweightOrginal * (nCompDM / 100))
                ' Vomitoxin is scaled separately from the two acetyl DON fields; this method keeps
                ' no total across them.
                CompositeChemicalComponent.Mycotoxin_Vomitoxin = CompositeChemicalComponent.Mycotoxin_Vomitoxin / (nbatchweightOrginal * (nCompDM / 100))
                CompositeChemicalComponent.Mycotoxin_Zearalenone = CompositeChemicalComponent.Mycotoxin_Zearalenone / (nbatchweightOrginal * (nCompDM / 100))
            Else
                ' The mycotoxin zero list matches the division list, so no toxin keeps a raw sum
                ' when DM is missing.
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_B1 = 0F
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_B2 = 0F
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_G1 = 0F
                CompositeChemicalComponent.Mycotoxin_Aflatoxin_G2 = 0F
                CompositeChemicalComponent.Mycotoxin_Citrinin = 0F
                CompositeChemicalComponent.Mycotoxin_DON_15_Acetyl = 0F
                CompositeChemicalComponent.Mycotoxin_DON_3_Acetyl = 0F
                CompositeChemicalComponent.Mycotoxin_Ergot = 0F
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B1 = 0F
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B2 = 0F
                CompositeChemicalComponent.Mycotoxin_Fumonisin_B3 = 0F
                CompositeChemicalComponent.Mycotoxin_Mold = 0F
                CompositeChemicalComponent.Mycotoxin_Ochratoxin = 0F
                CompositeChemicalComponent.Mycotoxin_Patulin = 0F
                CompositeChemicalComponent.Mycotoxin_Slaframine = 0F
                CompositeChemicalComponent.Mycotoxin_T2 = 0F
                CompositeChemicalComponent.Mycotoxin_Vomitoxin = 0F
                CompositeChemicalComponent.Mycotoxin_Zearalenone = 0F
            End If

            ' The ratios from here on divide by CP, Starch, EE and NDF, so they must stay after
            ' those blocks have been scaled. Moving them up would divide by raw sums instead.
            If CompositeChemicalComponent.Protine_CP <> 0 Then
                ' An animal protein sum of 600, a batch weight of 1000 and CP of 20 per DM give
                ' 600 / 1000 / 20 * 100 = 3.
                CompositeChemicalComponent.General_Animal_Protein = (CompositeChemicalComponent.General_Animal_Protein / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.Protine_CP) * 100
            Else
                ' With CP at zero, including a CP zeroed for a missing DM, the animal protein
                ' share is 0.
                CompositeChemicalComponent.General_Animal_Protein = 0F
            End If

            ' dStarch2 and dStarch7 share the Starch parent and the same zero rule. A zero Starch,
            ' including one zeroed by a missing DM, gives 0 for both.
            If CompositeChemicalComponent.CHO_Starch <> 0 Then
                ' A dStarch2 sum of 2000, a batch weight of 1000 and Starch of 25 per DM give 2000
                ' / 1000 / 25 * 100 = 8.
                CompositeChemicalComponent.General_dStarch2 = (CompositeChemicalComponent.General_dStarch2 / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.CHO_Starch) * 100
            Else
                ' The raw dStarch2 sum is replaced with 0 when Starch is zero.
                CompositeChemicalComponent.General_dStarch2 = 0F
            End If

            If CompositeChemicalComponent.CHO_Starch <> 0 Then
                ' The formula and parent are the same as for dStarch2. A dStarch7 sum of 15000, a
                ' batch weight of 1000 and Starch of 25 give 15000 / 1000 / 25 * 100 = 60.
                CompositeChemicalComponent.General_dStarch7 = (CompositeChemicalComponent.General_dStarch7 / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.CHO_Starch) * 100
            Else
                ' dStarch7 goes to 0 under the same zero-Starch condition as dStarch2.
                CompositeChemicalComponent.General_dStarch7 = 0F
            End If

            If CompositeChemicalComponent.FAT_EE <> 0 Then
                ' A vegetable fat sum of 3000, a batch weight of 1000 and EE of 4 per DM give 3000
                ' / 1000 / 4 * 100 = 75.
                CompositeChemicalComponent.General_Vegetable_Fat = (CompositeChemicalComponent.General_Vegetable_Fat / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.FAT_EE) * 100
            Else
                ' A zero EE gives a vegetable fat share of 0.
                CompositeChemicalComponent.General_Vegetable_Fat = 0F
            End If

            If CompositeChemicalComponent.CHO_NDF <> 0 Then
                ' A sum of 17500, a batch weight of 1000 and NDF of 35 per DM give 17500 / 1000 /
                ' 35 * 100 = 50.
                CompositeChemicalComponent.General_dNDF_In_Vitro_Hours = (CompositeChemicalComponent.General_dNDF_In_Vitro_Hours / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.CHO_NDF) * 100
            Else
                ' A zero NDF, including one zeroed for a missing DM, sends this ratio to 0.
                CompositeChemicalComponent.General_dNDF_In_Vitro_Hours = 0F
            End If

            ' A TFA sum of 2800, a batch weight of 1000 and EE of 4 per DM give 2800 / 1000 / 4 *
            ' 100 = 70. EE is the same base General_Vegetable_Fat used.
            If CompositeChemicalComponent.FAT_EE <> 0 Then
                ' FAT_TFA_EE is a percentage of the scaled EE, like General_Vegetable_Fat above.
                CompositeChemicalComponent.FAT_TFA_EE = (CompositeChemicalComponent.FAT_TFA_EE / mColMasterComposites(iCompIndex).nBatchWeight / CompositeChemicalComponent.FAT_EE) * 100
            Else
                ' With EE at zero, the TFA share is 0 rather than its raw sum. This is the last
                ' field the pass writes.
                CompositeChemicalComponent.FAT_TFA_EE = 0F
            End If

        Catch ex As Exception
            ' Any exception, such as a failed lookup or a component that is Nothing, goes to the
            ' handler and the method returns normally. Fields already divided keep their new
            ' values and later fields keep their raw sums, so the component can be left part
            ' scaled.
            moException.HandleException(ex)
        Finally


        End Try

    End Sub

#End Region


End Class
