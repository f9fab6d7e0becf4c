Option Strict Off
Option Explicit On

Imports SSISUtilsNet = ssi.SSIUtils.MainInterface

Partial Public Class cComposite_UserFeedbank
    Inherits cComposite


#Region " Methods "

    ''' <summary>
    ''' Builds, but does not run, the SQL that saves one feed's chemical composition inside a user
    ''' composite. iCompIndex selects the composite in mColUserFeedbankComposites and also indexes
    ''' CompositeSourceID, CompositeMillID and CompositeName. iFeedIndex selects the feed within
    ''' that composite's oFeeds. When bAdd is True, sDetailSQL receives one INSERT and sDefaultSQL1
    ''' is left as the caller passed it. When bAdd is False, sDefaultSQL1 receives the nutrient
    ''' UPDATE and sDetailSQL receives the rates and bioavailability UPDATE, and the caller has to
    ''' run both for the row to be fully saved. Returns True only when every statement for the
    ''' chosen path was built.
    ''' </summary>
    Private Function GenerateSQLFor_FeedChemicalComponents(ByRef sDetailSQL As String, ByRef sDefaultSQL1 As String, ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer, ByVal bAdd As Boolean) As Boolean
        '07/21/04 User feedbank

        Dim bReturn As Boolean = False

        ' Everything from the component lookup to the success flag runs inside this block. An
        ' iCompIndex or iFeedIndex outside its collection, or a component property that throws,
        ' goes to moException and produces a False result instead of an exception for the caller.
        ' The file sets Option Strict Off, so the numeric properties, and the literal 0, are
        ' handed to QuotedString without the CStr calls the DefaultJalnenex builder uses. Any
        ' conversion they need is left to late binding, and a failed conversion also lands in the
        ' Catch.
        Try
            ' Every data value below is read from this one component object, so the insert, or
            ' both updates, describe the same snapshot of the feed. The composite and feed
            ' identity values are read again from the collection at each use rather than cached
            ' here.
            Dim FeedChemicalComponent As cFeedChemicalComponent = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedChemicalComponent(iFeedIndex)
            ' bAdd alone picks insert or update. Nothing here checks whether the row already
            ' exists, so the caller has to pass the right flag for the feed's current state in
            ' CompositeFeeds_Chemical.
            If bAdd Then
                ' The VALUES list is matched to the column list purely by position, so a column
                ' added, removed or moved must be changed at the same place in both lists, or
                ' values land in the wrong columns. The first eight values are the identity:
                ' Source, SourceID, Mill_ID and CompositeName name the composite, and FeedSource,
                ' FeedSourceID, FeedName and FeedMill_ID name the feed inside it. Source and
                ' FeedSource are both written from cCompany.CompanyId. Several
                ' column names differ from their property names: NPN takes Protine_NH3, NDIP takes
                ' Protine_NDIPCP, Lignin takes CHO_Lignin_DM, Co takes Mineral_Cobolt, Fat_ID
                ' takes IDFA_FAT, and the DCAD columns take BioAvails_INOUTTED_DCAD1 and 2.
                ' Searching by column name alone will therefore miss the source property.
                ' L1_RUP_1X is always written as 0 here and in the nutrient update, whatever the
                ' component holds. A column added here must also be added to one of the two UPDATE
                ' statements, or editing an existing feed will never change it.
                sDetailSQL = " INSERT INTO CompositeFeeds_Chemical(Source, " & _
                         "SourceID, " & _
                         "Mill_ID, " & _
                         "CompositeName," & _
                         "FeedSource," & _
                         "FeedsourceID," & _
                         "FeedName," & _
                         "FeedMill_ID, " & _
                         " DM, Conc, Forage, CP, SP, NPN, ADIP, NDIP, NFC, Acetic, " & _
                         " Propionic, Butyric, Lactic, OtherOAs, Sugar, Starch, SolFiber, " & _
                         " ADF, NDF, peNDF, Lignin, Ash, L1_RUP_1X, Met, Lys, Arg, Thr, Leu, Ile, " & _
                         " Val, His, Phe, Trp, Leucine, Isoleucine, Valine, EE, TFA_EE, TFA_DM, Glycerol, " & _
                         " Pigment, C12_0, C14_0, C16_0, C16_1, C18_0, C18_1_Trans, C18_1_Cis, C18_2, C18_3, " & _
                         " C18_4, DHA, EPA, DPA, " & _
                         " OtherLipid, Ca, P, Mg, K, S, Na, Cl, Fe, Zn, Cu, Mn, Se, Co, I, VitA, " & _
                         " VitD, VitE, Monensin, Lasalocid, Decoquinate, Yeast, Beta_Agonist, Virginiamycin, " & _
                         " Aureomycin, Chlortetracycline, Oxytetracycline, Salinomycin, Zinc_Bacitracin, " & _
                         " Niacin, Biotin, Choline, Chromium, Organic_Chromium, Organic_Zinc, Organic_Copper, " & _
                         " Organic_Manganese, Organic_Selenium, Organic_Cobalt, Enzymes, Toxin_Binders, Flavor, " & _
                         "CHO_A1_kd, CHO_A2_kd, CHO_A3_kd, CHO_A4_kd, CHO_B1_kd, CHO_B2_kd, CHO_B3_kd,  " & _
                         "CHO_C_kd, Prot_A_kd, Prot_B1_kd, Prot_B2_kd, Prot_B3_kd, Prot_C_kd, LipolysisRate, " & _
                         " AdjFactor, CHO_A1_ID, CHO_A2_ID, CHO_A3_ID, CHO_A4_ID, CHO_B1_ID, CHO_B2_ID, " & _
                         " CHO_B3_ID, CHO_C_ID, Prot_A_ID, Prot_B1_ID, Prot_B2_ID, Prot_B3_ID, Prot_C_ID, " & _
                         " Fat_ID, C12_0_ID, C14_0_ID, C16_0_ID, C16_1_ID, C18_0_ID, C18_1_Trans_ID, " & _
                         " C18_1_Cis_ID, C18_2_ID, C18_3_ID,C18_4_ID,DHA_ID,EPA_ID,DPA_ID, OtherLipid_ID, Ca_BioAvail, P_BioAvail, " & _
                         " Mg_BioAvail, K_BioAvail, S_BioAvail, Na_BioAvail, Cl_BioAvail, Fe_BioAvail, " & _
                         " Zn_BioAvail, Cu_BioAvail, Mn_BioAvail, Se_BioAvail, Co_BioAvail, I_BioAvail, " & _
                         " VitA_BioAvail, VitD_BioAvail, VitE_BioAvail, Inputted_DCAD1, Inputted_DCAD2,NEl_3X) VALUES ( " & _
                         moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & "," & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & "," & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & "," & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & "," & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & "," & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.General_DM, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.General_Conc, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.General_Forage, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_CP, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_SP, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_NH3, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_ADIP, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_NDIPCP, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_NFC, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Acetic, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Propionic, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Butyric, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Lactic, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Other_OAs, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Sugar, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Starch, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Soluble_Fiber, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_ADF, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_NDF, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_peNDF, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Lignin_DM, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_ASH, False) & "," & moGlobalGen.QuotedString(0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_MET, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_LYS, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_ARG, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_THR, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_LEU, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.AA_ILE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_VAL, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_HIS, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_PHE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_TRP, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Leucine, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Isoleucine, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Valine, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_EE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_TFA_EE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_TFA_DM, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_Glycerol, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Pigment, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C12_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C14_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C16_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C16_1, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_1_Trans, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_1_Cis, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_2, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_3, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_4, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_DHA, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_EPA, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_DPA, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_Other_Lipid, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Calcium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Phosphorus, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Magnesium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Potassium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Sulfur, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Sodium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Chlorine, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Iron, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Zinc, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Copper, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Manganese, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Selenium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Cobolt, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Iodine, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_A, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_D, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_E, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Monensin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Lasalocid, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Decoquinate, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Yeast, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Beta_Agonist, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Virginiamycin, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Aureomycin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Chlortetracycline, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Oxytetracycline, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Salinomycin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Zinc_Bacitracin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Niacin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Biotin, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Choline, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Chromium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Chromium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Zinc, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Copper, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Manganese, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Selenium, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Cobalt, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Enzymes, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Toxin_Binders, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Flavor, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A1_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A2_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A3_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A4_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B1_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B2_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B3_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_C_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_A_kd, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B1_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B2_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B3_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_C_kd, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_Lipolysis_Rate, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_Adj_Factor, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A1_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A2_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A3_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A4_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B1_ID, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B2_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B3_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_C_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_A_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B1_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B2_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B3_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_C_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_FAT, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C12_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C14_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C16_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C16_1, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_0, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_1_Trans, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_1_Cis, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_2, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_3, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_4_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_DHA_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_EPA_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_DPA_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_OtherLipid_ID, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Ca, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_P, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Mg, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_K, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_S, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Na, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CL, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_FE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_ZN, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CU, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_MN, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_SE, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CO, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_I, False) & "," & _
                         moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_A, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_D, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_E, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_INOUTTED_DCAD1, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_INOUTTED_DCAD2, False) & "," & moGlobalGen.QuotedString(FeedChemicalComponent.General_NEl_3X, False) & ")"

            Else

                ' The first update writes the identity columns plus the nutrient columns, DM
                ' through Flavor. These are the same columns, in the same order, as the first part
                ' of the insert. Rates, intestinal digestibilities, bioavailabilities, the DCAD
                ' inputs and NEl_3X are left to the second statement. The WHERE clause has to pick
                ' out the same row the insert would have created, so any change to how a feed is
                ' identified must be made in the insert and in both WHERE clauses together.
                ' Mill_ID is set from CompositeMillID and matched in the WHERE clause against
                ' CompositeMillID too.
                sDefaultSQL1 = "UPDATE CompositeFeeds_Chemical SET  Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & ", Mill_ID  = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & ", CompositeName= " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & ", FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & ", FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & ", FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & ", DM=" & moGlobalGen.QuotedString(FeedChemicalComponent.General_DM, False) & ", Conc=" & moGlobalGen.QuotedString(FeedChemicalComponent.General_Conc, False) & ", Forage=" & moGlobalGen.QuotedString(FeedChemicalComponent.General_Forage, False) & ", CP=" & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_CP, False) & ", SP=" & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_SP, False) & ", NPN=" & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_NH3, False) & ", ADIP=" & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_ADIP, False) & ", NDIP=" & moGlobalGen.QuotedString(FeedChemicalComponent.Protine_NDIPCP, False) & ", NFC=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_NFC, False) & ", Acetic=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Acetic, False) & ", Propionic=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Propionic, False) & ", Butyric=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Butyric, False) & ", Lactic=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Lactic, False) & ", OtherOAs=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Other_OAs, False) & ", Sugar=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Sugar, False) & ", Starch=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Starch, False) & ", SolFiber=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Soluble_Fiber, False) & ", ADF=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_ADF, False) & ", NDF=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_NDF, False) & ", peNDF=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_peNDF, False) & ", Lignin=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_Lignin_DM, False) & ", Ash=" & moGlobalGen.QuotedString(FeedChemicalComponent.CHO_ASH, False) & ", L1_RUP_1X=" & moGlobalGen.QuotedString(0, False) & ", Met=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_MET, False) & ", Lys=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_LYS, False) & ", Arg=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_ARG, False) & ", Thr=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_THR, False) & ", Leu=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_LEU, False) & ", Ile=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_ILE, False) & ", Val=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_VAL, False) & ", His=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_HIS, False) & ", Phe=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_PHE, False) & ", Trp=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_TRP, False) & ", Leucine=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Leucine, False) & ", Isoleucine=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Isoleucine, False) & ", Valine=" & moGlobalGen.QuotedString(FeedChemicalComponent.AA_Valine, False) & ", EE=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_EE, False) & ", TFA_EE=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_TFA_EE, False) & ", TFA_DM=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_TFA_DM, False) & ", Glycerol=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_Glycerol, False) & ", Pigment=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Pigment, False) & ", C12_0=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C12_0, False) & ", C14_0=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C14_0, False) & ", C16_0=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C16_0, False) & ", C16_1=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C16_1, False) & ", C18_0=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_0, False) & ", C18_1_Trans=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_1_Trans, False) & ", C18_1_Cis=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_1_Cis, False) & ", C18_2=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_2, False) & ", C18_3=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_3, False) & ", C18_4=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_C18_4, False) & ", DHA=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_DHA, False) & ", EPA=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_EPA, False) & ", DPA=" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_DPA, False) & ", OtherLipid =" & moGlobalGen.QuotedString(FeedChemicalComponent.FAT_Other_Lipid, False) & ", Ca=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Calcium, False) & ", P=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Phosphorus, False) & ", Mg=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Magnesium, False) & ", K=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Potassium, False) & ", S=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Sulfur, False) & ", Na=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Sodium, False) & ", Cl=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Chlorine, False) & ", Fe=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Iron, False) & ", Zn=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Zinc, False) & ", Cu=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Copper, False) & ", Mn=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Manganese, False) & ", Se=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Selenium, False) & ", Co=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Cobolt, False) & ", I=" & moGlobalGen.QuotedString(FeedChemicalComponent.Mineral_Iodine, False) & ", VitA=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_A, False) & ", VitD=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_D, False) & ", VitE=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Vitamin_E, False) & ", Monensin=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Monensin, False) & ", Lasalocid=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Lasalocid, False) & ", Decoquinate=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Decoquinate, False) & ", Yeast=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Yeast, False) & ", Beta_Agonist=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Beta_Agonist, False) & ", Virginiamycin=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Virginiamycin, False) & ", Aureomycin=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Aureomycin, False) & ", Chlortetracycline=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Chlortetracycline, False) & ", Oxytetracycline=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Oxytetracycline, False) & ", Salinomycin=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Salinomycin, False) & ", Zinc_Bacitracin=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Zinc_Bacitracin, False) & ", Niacin=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Niacin, False) & ", Biotin=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Biotin, False) & ", Choline=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Choline, False) & ", Chromium=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Chromium, False) & ", Organic_Chromium=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Chromium, False) & ", Organic_Zinc=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Zinc, False) & ", Organic_Copper=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Copper, False) & ", Organic_Manganese=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Manganese, False) & ", Organic_Selenium=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Selenium, False) & ", Organic_Cobalt=" & moGlobalGen.QuotedString(FeedChemicalComponent.Vit_Organic_Cobalt, False) & ", Enzymes=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Enzymes, False) & ", Toxin_Binders=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Toxin_Binders, False) & ", Flavor=" & moGlobalGen.QuotedString(FeedChemicalComponent.ADDITIVES_Flavor, False) & _
                " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
                " SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & " AND " & _
                " Mill_ID = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND " & _
                " CompositeName = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND " & _
                " FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
                " FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & " AND " & _
                " FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & " AND " & _
                " FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False)

                ' The second update writes the identity columns again, followed by the kd rates,
                ' LipolysisRate, AdjFactor, the _ID digestibility columns, the _BioAvail columns,
                ' Inputted_DCAD1, Inputted_DCAD2 and NEl_3X. Together with sDefaultSQL1, it covers
                ' every column the insert writes. Its WHERE clause is a copy of the one above and
                ' must stay identical to it, so that both statements touch the same row. In that
                ' clause the text between FeedName's value and FeedMill_ID is "AND" with no
                ' leading space, so the result relies on the closing character that QuotedString
                ' puts on FeedName's value.
                sDetailSQL = "UPDATE CompositeFeeds_Chemical SET " & _
               " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
               " SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & "," & _
               " Mill_ID =" & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & "," & _
                " CompositeName= " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & "," & _
               " FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
               " FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & "," & _
               " FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & "," & _
               " FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & "," & _
               " CHO_A1_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A1_kd, False) & "," & _
               " CHO_A2_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A2_kd, False) & "," & _
               " CHO_A3_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A3_kd, False) & "," & _
               " CHO_A4_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_A4_kd, False) & "," & _
               " CHO_B1_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B1_kd, False) & "," & _
               " CHO_B2_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B2_kd, False) & "," & _
               " CHO_B3_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_B3_kd, False) & "," & _
               " CHO_C_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_CHO_C_kd, False) & "," & _
               " Prot_A_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_A_kd, False) & "," & _
               " Prot_B1_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B1_kd, False) & "," & _
               " Prot_B2_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B2_kd, False) & "," & _
               " Prot_B3_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_B3_kd, False) & "," & _
               " Prot_C_kd=" & moGlobalGen.QuotedString(FeedChemicalComponent.Rates_PRT_C_kd, False) & "," & _
               " LipolysisRate=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_Lipolysis_Rate, False) & "," & _
               " AdjFactor=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_Adj_Factor, False) & "," & _
               " CHO_A1_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A1_ID, False) & "," & _
               " CHO_A2_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A2_ID, False) & "," & _
               " CHO_A3_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A3_ID, False) & "," & _
               " CHO_A4_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_A4_ID, False) & "," & _
               " CHO_B1_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B1_ID, False) & "," & _
               " CHO_B2_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B2_ID, False) & "," & _
               " CHO_B3_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_B3_ID, False) & "," & _
               " CHO_C_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_CHO_C_ID, False) & "," & _
               " Prot_A_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_A_ID, False) & "," & _
               " Prot_B1_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B1_ID, False) & "," & _
               " Prot_B2_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B2_ID, False) & "," & _
               " Prot_B3_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_B3_ID, False) & "," & _
               " Prot_C_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDS_PRT_C_ID, False) & "," & _
               " Fat_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_FAT, False) & "," & _
               " C12_0_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C12_0, False) & "," & _
               " C14_0_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C14_0, False) & "," & _
               " C16_0_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C16_0, False) & "," & _
               " C16_1_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C16_1, False) & "," & _
               " C18_0_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_0, False) & "," & _
               " C18_1_Trans_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_1_Trans, False) & "," & _
               " C18_1_Cis_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_1_Cis, False) & "," & _
               " C18_2_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_2, False) & "," & _
               " C18_3_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_3, False) & "," & _
                         " C18_4_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_C18_4_ID, False) & "," & _
               " DHA_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_DHA_ID, False) & "," & _
               " EPA_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_EPA_ID, False) & "," & _
               " DPA_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_DPA_ID, False) & "," & _
               " OtherLipid_ID=" & moGlobalGen.QuotedString(FeedChemicalComponent.IDFA_OtherLipid_ID, False) & "," & _
               " Ca_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Ca, False) & "," & _
               " P_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_P, False) & "," & _
               " Mg_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Mg, False) & "," & _
               " K_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_K, False) & "," & _
               " S_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_S, False) & "," & _
               " Na_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_Na, False) & "," & _
               " Cl_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CL, False) & "," & _
               " Fe_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_FE, False) & "," & _
               " Zn_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_ZN, False) & "," & _
               " Cu_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CU, False) & "," & _
               " Mn_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_MN, False) & "," & _
               " Se_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_SE, False) & "," & _
               " Co_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_CO, False) & "," & _
               " I_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_I, False) & "," & _
               " VitA_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_A, False) & "," & _
               " VitD_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_D, False) & "," & _
               " VitE_BioAvail=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_VIT_E, False) & "," & _
               " Inputted_DCAD1=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_INOUTTED_DCAD1, False) & "," & _
               " Inputted_DCAD2=" & moGlobalGen.QuotedString(FeedChemicalComponent.BioAvails_INOUTTED_DCAD2, False) & "," & _
                         " NEl_3X = " & moGlobalGen.QuotedString(FeedChemicalComponent.General_NEl_3X, False) & _
               " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
               " SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & " AND " & _
               " Mill_ID = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND " & _
               " CompositeName = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND " & _
               " FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
               " FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & " AND " & _
               " FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & "AND" & _
               " FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False)

            End If

            ' Clearing the local reference happens only after all strings are built, so it has no
            ' effect on the SQL returned.
            FeedChemicalComponent = Nothing

            ' This is reached only when the statements for the chosen branch were fully built. If
            ' an exception is thrown partway through the update branch, sDefaultSQL1 may already
            ' hold a complete statement while sDetailSQL still holds the caller's old value. A
            ' False return therefore means neither output should be run.
            bReturn = True

        Catch ex As Exception
            ' Any failure while reading the component or building the strings ends up here, and
            ' bReturn stays False.
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally through the function name, so it holds on both the
            ' normal path and the exception path. The function has no Return statement that could
            ' override it.
            GenerateSQLFor_FeedChemicalComponents = bReturn
        End Try


    End Function


#End Region

End Class
