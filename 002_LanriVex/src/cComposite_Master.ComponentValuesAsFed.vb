' Converts one master composite's nutrient profile from a dry-matter basis to an as-fed basis and
' stores it in that composite's as-fed component object. The single routine reads the dry-matter
' component at a given composite index and takes that component's dry-matter percentage. It
' multiplies most of the values by that percentage divided by 100 and writes the results onto the
' as-fed object. A small set of fields is instead turned into a percentage of a related as-fed
' nutrient, using the amount already held on the as-fed object and the composite's batch weight.
' The dry-matter data and the batch weight must be in place before the call. Each scaled nutrient
' is assigned before any ratio that divides by it.
Option Strict Off
Option Explicit On


Partial Public Class cComposite_Master
    Inherits cComposite


    ''' <summary>
    ''' Fills the as-fed component at iCompIndex from the dry-matter component at the same index,
    ''' then stores the as-fed object back. The index must be valid for
    ''' CompositeChemicalComponent_DM, CompositeChemicalComponent_FED and mColMasterComposites
    ''' alike, because all three are read with it. An invalid index, or a missing object at that
    ''' index, raises an exception that is passed to the shared handler at the end, and the work
    ''' stops at that point.
    ''' </summary>
    Private Sub CalculateCompositeChemicalComponetValueAsFed(ByVal iCompIndex As Integer)
        ' Holds the dry-matter percentage once it is read from the dry-matter component, and is
        ' reused as the scaling factor in every conversion below.
        Dim fPercentFeed As Single = 0.0
        Dim fPercentFeedOf As Single = 0.0
        Dim oFeedChemicalComponent As cFeedChemicalComponent
        Try
            ' Takes the as-fed object whose fields are overwritten below. The ratio fields further
            ' down also read their starting amounts from this same object, so it must already hold
            ' those amounts when the method is entered.
            oFeedChemicalComponent = CompositeChemicalComponent_FED(iCompIndex)
            fPercentFeedOf = 100.0
            ' The dry-matter percentage comes from the dry-matter component itself, so each
            ' composite is scaled by its own moisture. For example, a General_DM of 88 gives a
            ' factor of 88 / 100 = 0.88 for every scaled line. A General_DM of 0 makes every
            ' scaled value 0, and then every ratio test below takes its zero branch.
            fPercentFeed = Me.CompositeChemicalComponent_DM(iCompIndex).General_DM

            '---- GENERAL
            oFeedChemicalComponent.General_Conc = Me.CompositeChemicalComponent_DM(iCompIndex).General_Conc * (fPercentFeed / 100)
            ' Each general value is the dry-matter value times the factor. For example, a
            ' dry-matter General_Conc of 50 with General_DM 88 becomes 50 * 0.88 = 44 as fed.
            ' Values that are not concentrations, such as density and the inputted energy values,
            ' get the same multiplication with no special case.
            oFeedChemicalComponent.General_Density = Me.CompositeChemicalComponent_DM(iCompIndex).General_Density * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Forage = Me.CompositeChemicalComponent_DM(iCompIndex).General_Forage * (fPercentFeed / 100)
            oFeedChemicalComponent.General_NEl_3X = Me.CompositeChemicalComponent_DM(iCompIndex).General_NEl_3X * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Gosypol = Me.CompositeChemicalComponent_DM(iCompIndex).General_Gosypol * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Inputted_NEg = Me.CompositeChemicalComponent_DM(iCompIndex).General_Inputted_NEg * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Inputted_NEm = Me.CompositeChemicalComponent_DM(iCompIndex).General_Inputted_NEm * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Inputted_TDN = Me.CompositeChemicalComponent_DM(iCompIndex).General_Inputted_TDN * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Salt = Me.CompositeChemicalComponent_DM(iCompIndex).General_Salt * (fPercentFeed / 100)
            oFeedChemicalComponent.General_TSI = Me.CompositeChemicalComponent_DM(iCompIndex).General_TSI * (fPercentFeed / 100)
            oFeedChemicalComponent.General_UNDF = Me.CompositeChemicalComponent_DM(iCompIndex).General_UNDF * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Urea = Me.CompositeChemicalComponent_DM(iCompIndex).General_Urea * (fPercentFeed / 100)
            oFeedChemicalComponent.General_CP_NPN = Me.CompositeChemicalComponent_DM(iCompIndex).General_CP_NPN * (fPercentFeed / 100)
            oFeedChemicalComponent.General_DNDF_X = Me.CompositeChemicalComponent_DM(iCompIndex).General_DNDF_X * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Calibrate_Starch = Me.CompositeChemicalComponent_DM(iCompIndex).General_Calibrate_Starch * (fPercentFeed / 100)
            oFeedChemicalComponent.General_Calibrate_Fiber = Me.CompositeChemicalComponent_DM(iCompIndex).General_Calibrate_Fiber * (fPercentFeed / 100)
            oFeedChemicalComponent.General_GPN = Me.CompositeChemicalComponent_DM(iCompIndex).General_GPN * (fPercentFeed / 100)
            oFeedChemicalComponent.General_FPN = Me.CompositeChemicalComponent_DM(iCompIndex).General_FPN * (fPercentFeed / 100)

            '----- PROTEIN ----
            oFeedChemicalComponent.Protine_ADIP = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_ADIP * (fPercentFeed / 100)
            ' Crude protein is converted here. Protine_CP is assigned before the animal-protein
            ' ratio near the end, and that ratio divides by the as-fed result. With a dry-matter
            ' CP of 20 and General_DM 88, the as-fed CP is 17.6, and that is the denominator used
            ' there.
            oFeedChemicalComponent.Protine_CP = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_CP * (fPercentFeed / 100)
            oFeedChemicalComponent.Protine_NDIPCP = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_NDIPCP * (fPercentFeed / 100)
            oFeedChemicalComponent.Protine_NH3 = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_NH3 * (fPercentFeed / 100)
            oFeedChemicalComponent.Protine_SP = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_SP * (fPercentFeed / 100)
            oFeedChemicalComponent.Protine_RUP = Me.CompositeChemicalComponent_DM(iCompIndex).Protine_RUP * (fPercentFeed / 100)

            '----- CARBOHYDRATES -------
            oFeedChemicalComponent.CHO_Sugar = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Sugar * (fPercentFeed / 100)
            ' Carbohydrate fractions are scaled by the same factor. CHO_Starch and CHO_NDF, set on
            ' the next lines, later act as denominators for the digestible-starch and in-vitro NDF
            ' ratios, so these assignments must stay ahead of those ratio blocks.
            oFeedChemicalComponent.CHO_Starch = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Starch * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Soluble_Fiber = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Soluble_Fiber * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Propionic = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Propionic * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_peNDF = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_peNDF * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Other_OAs = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Other_OAs * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_NFC = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_NFC * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_NDF = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_NDF * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Lignin_DM = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Lignin_DM * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Lactic = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Lactic * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Butyric = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Butyric * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_ASH = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_ASH * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_ADF = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_ADF * (fPercentFeed / 100)
            oFeedChemicalComponent.CHO_Acetic = Me.CompositeChemicalComponent_DM(iCompIndex).CHO_Acetic * (fPercentFeed / 100)

            '---- LIPIDS -----
            oFeedChemicalComponent.FAT_C12_0 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C12_0 * (fPercentFeed / 100)
            ' Each fatty acid and lipid fraction is scaled line by line. FAT_EE, assigned a few
            ' lines below, is the denominator for the vegetable-fat and TFA ratios at the end of
            ' the method. If it is 0 as fed, both ratios are set to 0 instead of dividing.
            oFeedChemicalComponent.FAT_C14_0 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C14_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C16_0 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C16_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C16_1 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C16_1 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_0 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_1_Cis = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_1_Cis * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_1_Trans = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_1_Trans * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_2 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_2 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_3 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_3 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_EE = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_EE * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_Glycerol = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_Glycerol * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_Other_Lipid = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_Other_Lipid * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_EPA = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_EPA * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_DHA = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_DHA * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_C18_4 = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_C18_4 * (fPercentFeed / 100)
            oFeedChemicalComponent.FAT_DPA = Me.CompositeChemicalComponent_DM(iCompIndex).FAT_DPA * (fPercentFeed / 100)


            '------ AMINO ACIDS ---------
            oFeedChemicalComponent.AA_ARG = Me.CompositeChemicalComponent_DM(iCompIndex).AA_ARG * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_HIS = Me.CompositeChemicalComponent_DM(iCompIndex).AA_HIS * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_ILE = Me.CompositeChemicalComponent_DM(iCompIndex).AA_ILE * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_LEU = Me.CompositeChemicalComponent_DM(iCompIndex).AA_LEU * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_LYS = Me.CompositeChemicalComponent_DM(iCompIndex).AA_LYS * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_MET = Me.CompositeChemicalComponent_DM(iCompIndex).AA_MET * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_PHE = Me.CompositeChemicalComponent_DM(iCompIndex).AA_PHE * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_THR = Me.CompositeChemicalComponent_DM(iCompIndex).AA_THR * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_TRP = Me.CompositeChemicalComponent_DM(iCompIndex).AA_TRP * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_VAL = Me.CompositeChemicalComponent_DM(iCompIndex).AA_VAL * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_Leucine = Me.CompositeChemicalComponent_DM(iCompIndex).AA_Leucine * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_Isoleucine = Me.CompositeChemicalComponent_DM(iCompIndex).AA_Isoleucine * (fPercentFeed / 100)
            oFeedChemicalComponent.AA_Valine = Me.CompositeChemicalComponent_DM(iCompIndex).AA_Valine * (fPercentFeed / 100)

            '------- ADDITIVES ---------
            oFeedChemicalComponent.ADDITIVES_Aureomycin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Aureomycin * (fPercentFeed / 100)
            ' Every additive amount is scaled by the factor. With General_DM 90, a dry-matter
            ' additive value of 10 becomes 9 as fed. No additive is skipped or treated as a ratio.
            oFeedChemicalComponent.ADDITIVES_Beta_Agonist = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Beta_Agonist * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Chlortetracycline = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Chlortetracycline * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Decoquinate = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Decoquinate * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Enzymes = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Enzymes * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Flavor = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Flavor * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Lasalocid = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Lasalocid * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Monensin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Monensin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Oxytetracycline = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Oxytetracycline * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Pigment = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Pigment * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Salinomycin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Salinomycin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Toxin_Binders = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Toxin_Binders * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Virginiamycin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Virginiamycin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Yeast = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Yeast * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Zinc_Bacitracin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Altosid = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Altosid * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Amprolium = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Amprolium * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Bambermycin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Bambermycin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Clarifly = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Clarifly * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_EDDI = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_EDDI * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Fenbendazole = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Fenbendazole * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_MGA = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_MGA * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Neomycin_Base = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Neomycin_Base * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Rabon = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Rabon * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Rumatel = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Rumatel * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Tilmicosin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Tilmicosin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Tylosin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Tylosin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Zilpaterol = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Zilpaterol * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_BMD = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_BMD * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Sulfamethazine = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Sulfamethazine * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Laidlomycin = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Laidlomycin * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Poloxalene = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Poloxalene * (fPercentFeed / 100)
            oFeedChemicalComponent.ADDITIVES_Ractopamine = Me.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Ractopamine * (fPercentFeed / 100)

            '-----NEW MASTER FEED FIELDS--------
            oFeedChemicalComponent.IDS_CHO_A1_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_A1_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_A2_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_A2_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_A3_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_A3_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_A4_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_A4_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_B1_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_B1_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_B2_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_B2_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_B3_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_B3_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_CHO_C_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_CHO_C_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_PRT_A_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_PRT_A_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_PRT_B1_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_PRT_B1_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_PRT_B2_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_PRT_B2_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_PRT_B3_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_PRT_B3_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDS_PRT_C_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDS_PRT_C_ID * (fPercentFeed / 100)
            ' Rate values, including the timed dNDF readings and the Ross entries, are converted
            ' with the identical expression. Each output depends only on its own dry-matter field
            ' and the factor.
            oFeedChemicalComponent.Rates_CHO_A1_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_A1_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_A2_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_A2_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_A3_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_A3_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_A4_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_A4_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_B1_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_B1_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_B2_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_B2_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_B3_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_B3_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_CHO_C_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_CHO_C_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_PRT_A_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_PRT_A_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_PRT_B1_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_PRT_B1_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_PRT_B2_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_PRT_B2_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_PRT_B3_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_PRT_B3_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_PRT_C_kd = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_PRT_C_kd * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_dNDF_12HR = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_dNDF_12HR * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_dNDF_30HR = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_dNDF_30HR * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_dNDF_120HR = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_dNDF_120HR * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_dNDF_240HR = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_dNDF_240HR * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_RUN_Ross = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_RUN_Ross * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_IUN_Ross = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_IUN_Ross * (fPercentFeed / 100)
            oFeedChemicalComponent.Rates_dNDF_72HR = Me.CompositeChemicalComponent_DM(iCompIndex).Rates_dNDF_72HR * (fPercentFeed / 100)

            'IDFA
            oFeedChemicalComponent.IDFA_Adj_Factor = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_Adj_Factor * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C12_0 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C12_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C14_0 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C14_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C16_0 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C16_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C16_1 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C16_1 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_0 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_0 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_1_Cis = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_1_Cis * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_1_Trans = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_1_Trans * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_2 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_2 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_3 = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_3 * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_FAT = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_FAT * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_Lipolysis_Rate = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_Lipolysis_Rate * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_OtherLipid_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_OtherLipid_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_Ash = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_Ash * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_C18_4_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_C18_4_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_DHA_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_DHA_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_EPA_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_EPA_ID * (fPercentFeed / 100)
            oFeedChemicalComponent.IDFA_DPA_ID = Me.CompositeChemicalComponent_DM(iCompIndex).IDFA_DPA_ID * (fPercentFeed / 100)

            '------ bioAvails -----
            oFeedChemicalComponent.BioAvails_Ca = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_Ca * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_CL = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_CL * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_CO = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_CO * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_CU = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_CU * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_FE = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_FE * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_I = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_I * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1 = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_INOUTTED_DCAD1 * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2 = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_INOUTTED_DCAD2 * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_K = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_K * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_Mg = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_Mg * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_MN = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_MN * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_Na = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_Na * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_P = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_P * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_S = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_S * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_SE = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_SE * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_VIT_A = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_VIT_A * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_VIT_D = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_VIT_D * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_VIT_E = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_VIT_E * (fPercentFeed / 100)
            oFeedChemicalComponent.BioAvails_ZN = Me.CompositeChemicalComponent_DM(iCompIndex).BioAvails_ZN * (fPercentFeed / 100)


            '----MINERALS----
            oFeedChemicalComponent.Mineral_Calcium = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Calcium * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Chlorine = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Chlorine * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Cobolt = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Cobolt * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Copper = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Copper * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Iodine = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iodine * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Iron = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iron * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Magnesium = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Magnesium * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Manganese = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Manganese * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Phosphorus = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Phosphorus * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Potassium = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Potassium * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Selenium = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Selenium * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Sodium = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sodium * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Sulfur = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sulfur * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Zinc = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Zinc * (fPercentFeed / 100)
            oFeedChemicalComponent.Mineral_Molybdenum = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_Molybdenum * (fPercentFeed / 100)
            ' Organic iron becomes a percentage of as-fed iron. The amount already on the as-fed
            ' object is divided by the batch weight and then by as-fed iron, and then multiplied
            ' by 100. For example, 50 / 1000 / 0.5 * 100 = 10. Only the iron value is tested for
            ' zero here.
            If oFeedChemicalComponent.Mineral_Iron <> 0 Then
                oFeedChemicalComponent.Mineral_Organic_Fe = oFeedChemicalComponent.Mineral_Organic_Fe / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Iron * 100.0F
            Else
                ' With no iron as fed, the organic share is set to 0 rather than dividing by zero.
                ' Any starting amount on the object is discarded.
                oFeedChemicalComponent.Mineral_Organic_Fe = 0
            End If

            ' Available phosphorus is scaled after the iron ratio, but it does not depend on it.
            ' Its position among the mineral lines has no effect on its result.
            oFeedChemicalComponent.Mineral_P_avail = Me.CompositeChemicalComponent_DM(iCompIndex).Mineral_P_avail * (fPercentFeed / 100)

            '---- VITAMINS ------
            oFeedChemicalComponent.Vit_Biotin = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Biotin * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Choline = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Choline * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Chromium = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Chromium * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Niacin = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Niacin * (fPercentFeed / 100)
            ' Organic chromium uses the same formula as organic iron, with as-fed chromium as the
            ' divisor. For example, a stored 4, a batch weight 200 and chromium 0.1 give 4 / 200 /
            ' 0.1 * 100 = 20.
            If oFeedChemicalComponent.Vit_Chromium <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Chromium = oFeedChemicalComponent.Vit_Organic_Chromium / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Vit_Chromium * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Chromium = 0
            End If
            ' The organic-cobalt ratio divides by Mineral_Cobolt from the mineral section rather
            ' than by a vitamin field. It therefore relies on that earlier mineral assignment
            ' having run.
            If oFeedChemicalComponent.Mineral_Cobolt <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Cobalt = oFeedChemicalComponent.Vit_Organic_Cobalt / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Cobolt * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Cobalt = 0
            End If
            ' Organic copper is a percentage of as-fed copper from the mineral section. If copper
            ' is 0, the else branch stores 0.
            If oFeedChemicalComponent.Mineral_Copper <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Copper = oFeedChemicalComponent.Vit_Organic_Copper / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Copper * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Copper = 0
            End If
            ' Organic manganese follows the same rule, with the as-fed manganese value from the
            ' mineral section as the divisor.
            If oFeedChemicalComponent.Mineral_Manganese <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Manganese = oFeedChemicalComponent.Vit_Organic_Manganese / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Manganese * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Manganese = 0
            End If
            ' Organic selenium is computed against as-fed selenium. The zero test on selenium is
            ' the only guard before the division.
            If oFeedChemicalComponent.Mineral_Selenium <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Selenium = oFeedChemicalComponent.Vit_Organic_Selenium / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Selenium * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Selenium = 0
            End If
            ' Organic zinc is the last organic-mineral ratio. It divides by as-fed zinc, and uses
            ' 0 when zinc is 0.
            If oFeedChemicalComponent.Mineral_Zinc <> 0 Then
                oFeedChemicalComponent.Vit_Organic_Zinc = oFeedChemicalComponent.Vit_Organic_Zinc / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Mineral_Zinc * 100.0F
            Else
                oFeedChemicalComponent.Vit_Organic_Zinc = 0
            End If
            ' Vitamins A, D and E and the carotenes are scaled here. Vit_Vitamin_E must be set
            ' before the natural-vitamin-E ratio below, which divides by it.
            oFeedChemicalComponent.Vit_Vitamin_A = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_A * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Vitamin_D = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_D * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Vitamin_E = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_E * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Beta_Carotene = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Beta_Carotene * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Carotene = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Carotene * (fPercentFeed / 100)
            ' Natural vitamin E becomes a percentage of as-fed vitamin E, using the amount already
            ' stored on the as-fed object and the batch weight. For example, 30 / 500 / 0.2 * 100
            ' = 30.
            If oFeedChemicalComponent.Vit_Vitamin_E <> 0 Then
                oFeedChemicalComponent.Vit_Natural_Vit_E = oFeedChemicalComponent.Vit_Natural_Vit_E / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Vit_Vitamin_E * 100.0F
            Else
                oFeedChemicalComponent.Vit_Natural_Vit_E = 0
            End If
            ' The remaining vitamins are scaled by the shared factor. They have no ratio handling.
            oFeedChemicalComponent.Vit_Thiamine = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Thiamine * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Menadione = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Menadione * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Vit_C = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Vit_C * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Riboflavin = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Riboflavin * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_PantothenicAcid = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_PantothenicAcid * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Pyridoxine = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Pyridoxine * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_FolicAcid = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_FolicAcid * (fPercentFeed / 100)
            oFeedChemicalComponent.Vit_Vit_B12 = Me.CompositeChemicalComponent_DM(iCompIndex).Vit_Vit_B12 * (fPercentFeed / 100)

            '----- MYCOTOXINS -----
            oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Aflatoxin_B1 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Aflatoxin_B2 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Aflatoxin_G1 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Aflatoxin_G2 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Citrinin = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Citrinin * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_DON_15_Acetyl * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_DON_3_Acetyl * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Ergot = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Ergot * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Fumonisin_B1 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Fumonisin_B2 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Fumonisin_B3 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Mold = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Mold * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Ochratoxin = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Ochratoxin * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Patulin = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Patulin * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Slaframine = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Slaframine * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_T2 = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_T2 * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Vomitoxin = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Vomitoxin * (fPercentFeed / 100)
            oFeedChemicalComponent.Mycotoxin_Zearalenone = Me.CompositeChemicalComponent_DM(iCompIndex).Mycotoxin_Zearalenone * (fPercentFeed / 100)

            ' Animal protein becomes a percentage of as-fed crude protein. The stored amount is
            ' divided by the batch weight and then by Protine_CP, then multiplied by 100. A zero
            ' CP leaves the field at 0.
            If oFeedChemicalComponent.Protine_CP <> 0 Then
                oFeedChemicalComponent.General_Animal_Protein = oFeedChemicalComponent.General_Animal_Protein / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.Protine_CP * 100.0F
            Else
                oFeedChemicalComponent.General_Animal_Protein = 0
            End If

            ' Digestible starch at the first reading is expressed against as-fed starch, using the
            ' same divide-by-batch-weight pattern.
            If oFeedChemicalComponent.CHO_Starch <> 0 Then
                oFeedChemicalComponent.General_dStarch2 = oFeedChemicalComponent.General_dStarch2 / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.CHO_Starch * 100.0F
            Else
                oFeedChemicalComponent.General_dStarch2 = 0
            End If
            ' The second digestible-starch field repeats the starch zero test on its own. Each
            ' block stays self-contained and does not rely on the one above.
            If oFeedChemicalComponent.CHO_Starch <> 0 Then
                oFeedChemicalComponent.General_dStarch7 = oFeedChemicalComponent.General_dStarch7 / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.CHO_Starch * 100.0F
            Else
                oFeedChemicalComponent.General_dStarch7 = 0
            End If
            ' Vegetable fat becomes a percentage of as-fed ether extract. For example, 40 / 800 /
            ' 2.5 * 100 = 2.
            If oFeedChemicalComponent.FAT_EE <> 0 Then
                oFeedChemicalComponent.General_Vegetable_Fat = oFeedChemicalComponent.General_Vegetable_Fat / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.FAT_EE * 100.0F
            Else
                oFeedChemicalComponent.General_Vegetable_Fat = 0
            End If
            ' The in-vitro dNDF hours value is divided by the batch weight and as-fed NDF, then
            ' multiplied by 100, the same as the other ratio fields. It is 0 when NDF is 0.
            If oFeedChemicalComponent.CHO_NDF <> 0 Then
                oFeedChemicalComponent.General_dNDF_In_Vitro_Hours = oFeedChemicalComponent.General_dNDF_In_Vitro_Hours / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.CHO_NDF * 100.0F
            Else
                oFeedChemicalComponent.General_dNDF_In_Vitro_Hours = 0
            End If
            ' Total fatty acids become a percentage of as-fed ether extract, matching the
            ' vegetable-fat rule. A zero FAT_EE yields 0.
            If oFeedChemicalComponent.FAT_EE <> 0 Then
                oFeedChemicalComponent.FAT_TFA_EE = oFeedChemicalComponent.FAT_TFA_EE / mColMasterComposites(iCompIndex).nBatchWeight / oFeedChemicalComponent.FAT_EE * 100.0F
            Else
                oFeedChemicalComponent.FAT_TFA_EE = 0
            End If
            ' Stores the finished object back through the indexed property. This runs only if
            ' every step above succeeded.
            Me.CompositeChemicalComponent_FED(iCompIndex) = oFeedChemicalComponent
        Catch ex As Exception
            ' Any exception, such as an invalid index or a missing object, goes to the shared
            ' handler and is not rethrown. The write-back above is then skipped, so callers get no
            ' signal beyond what the handler does.
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

End Class
