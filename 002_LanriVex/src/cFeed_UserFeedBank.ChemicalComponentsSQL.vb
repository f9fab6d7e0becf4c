Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

#Region "Supporting Functions\Subs"

    ''' <summary>
    ''' Builds the SQL that saves one feed's chemical analysis from the entries at iFeedIndex.
    ''' iFeedIndex must be valid for FeedChemicalComponent, FeedSourceID, FeedMillID and Item alike,
    ''' since all four are read with it. When bAdd is True, only sDetailSQL is assigned, as a single
    ''' INSERT; sDefaultSQL1 keeps whatever the caller passed in. When bAdd is False, both are
    ''' assigned as two UPDATEs on the same row, and the caller must run both for a complete save.
    ''' Returns True only when every statement was built without an exception.
    ''' </summary>
    Private Function GenerateSQLFor_FeedChemicalComponents(ByRef sDetailSQL As String, ByRef sDefaultSQL1 As String _
  , ByVal iFeedIndex As Integer, ByVal bAdd As Boolean) As Boolean
        ' Turns one user feed's chemical analysis into SQL text for Feeds_Chemical and runs none
        ' of it; the caller executes the strings. Control first settles NEl_3X and vitamins A, D
        ' and E from two pieces of shared state, mbSaveFeedAsComposite and
        ' cProgramSettings.CurrentUnit. It then reads the component at iFeedIndex again as oFeed
        ' and joins each column value through moGlobalGen.QuotedString. The identity columns come
        ' from cCompany.CompanyId and from the FeedSourceID, FeedMillID and FeedName lists at the
        ' same index, so those lists must stay aligned with FeedChemicalComponent. Exceptions go
        ' to moException and reach the caller only as the Boolean result.
        Dim bRet As Boolean = False
        ' Holds the component at iFeedIndex, but only for the SQL-building step. It is assigned
        ' after the unit block, which reads the indexed entry directly. It supplies every column
        ' except Source, SourceID, Mill_ID, FeedName, L1_RUP_1X and the four values held in the
        ' Single locals below. The same property names are read in the INSERT and in both UPDATEs,
        ' so a renamed property on cFeedChemicalComponent has to be changed in all three places.
        Dim oFeed As cFeedChemicalComponent
        ' Receives General_NEl_3X, either converted or as held. In the INSERT it is the final
        ' value. In update mode it appears only in sDetailSQL, the second UPDATE, so running
        ' sDefaultSQL1 alone leaves the stored NEl_3X as it was.
        Dim NEL_3X As Single
        ' Receives Vit_Vitamin_A, converted or as held. It is written to VitA in the INSERT and,
        ' in update mode, only in sDefaultSQL1, the first UPDATE. VitA_BioAvail is a separate
        ' column read straight from oFeed.BioAvails_VIT_A and never passes through the conversion.
        Dim Vit_Vitamin_A As Single
        ' Receives Vit_Vitamin_D and follows the same route as vitamin A. It goes to VitD in the
        ' INSERT and in sDefaultSQL1. VitD_BioAvail in sDetailSQL comes unconverted from
        ' oFeed.BioAvails_VIT_D.
        Dim Vit_Vitamin_D As Single
        ' Receives Vit_Vitamin_E and follows the same route as vitamins A and D. It goes to VitE
        ' in the INSERT and in sDefaultSQL1. VitE_BioAvail comes unconverted from
        ' oFeed.BioAvails_VIT_E.
        Dim Vit_Vitamin_E As Single
        ' Staging variable, written only in the non-metric, non-composite branch. Each raw value
        ' overwrites it just before its own conversion call, and each call uses only the value
        ' staged on the line before it. After the last pair it still holds the raw Vit_Vitamin_E
        ' value, and nothing reads it afterward.
        Dim vtempvalue As Single

        ' The Try covers the unit conversion as well as the string building. A failure in
        ' ConvertValueToMetricUnit, or while reading any of the indexed lists, also ends in a
        ' False result. If the failure comes before either ByRef string is assigned, both keep the
        ' text the caller passed in.
        Try
            ' Composite saves take NEl_3X and vitamins A, D and E exactly as held. Only
            ' non-composite saves go through unit conversion, so the database always receives
            ' metric values for these four fields.
            If mbSaveFeedAsComposite = False Then
                ' Under the metric unit the values are already in the stored unit and are copied
                ' unchanged. Under any other unit setting they are converted below.
                If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                    ' Metric, non-composite path. For example, with mbSaveFeedAsComposite False,
                    ' CurrentUnit equal to Units.Metric_Label and General_NEl_3X holding 1.5,
                    ' NEL_3X becomes 1.5, and that number is what QuotedString later receives for
                    ' the NEl_3X column. The four lines index FeedChemicalComponent each time
                    ' instead of using oFeed, because oFeed is only assigned after this block.
                    NEL_3X = Me.FeedChemicalComponent(iFeedIndex).General_NEl_3X
                    ' Vitamin A is copied as held. Nothing in this method checks its range, so a
                    ' zero or negative entry reaches the VitA column unchanged.
                    Vit_Vitamin_A = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A
                    ' Vitamin D is copied as held, with the same lack of range checking as vitamin
                    ' A. It lands in VitD.
                    Vit_Vitamin_D = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D
                    ' Vitamin E is copied as held and lands in VitE. After this line all four
                    ' locals are set, and the metric branch is done.
                    Vit_Vitamin_E = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E
                Else
                    ' All four values go through ConvertValueToMetricUnit with the same
                    ' ConverionFor.ForVit_NEL kind. A change to that conversion alters NEl_3X and
                    ' the three vitamins together. vtempvalue only stages each raw value before
                    ' its conversion.
                    vtempvalue = Me.FeedChemicalComponent(iFeedIndex).General_NEl_3X
                    ' First conversion. This branch is reached when mbSaveFeedAsComposite is False
                    ' and CurrentUnit is any Units value other than Metric_Label. NEL_3X then
                    ' becomes whatever ConvertValueToMetricUnit returns for the raw General_NEl_3X
                    ' under ConverionFor.ForVit_NEL. That result is held as a Single, and the
                    ' Single is what goes into the NEl_3X column.
                    NEL_3X = ConvertValueToMetricUnit(vtempvalue, ConverionFor.ForVit_NEL)
                    ' vtempvalue can be reused here because NEL_3X took its converted value on the
                    ' line above. From this point vtempvalue holds vitamin A, not NEl_3X.
                    vtempvalue = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A
                    ' Converted vitamin A goes to VitA in the INSERT and in sDefaultSQL1. The
                    ' bioavailability column is read raw from oFeed, so a change to this
                    ' conversion does not touch VitA_BioAvail.
                    Vit_Vitamin_A = ConvertValueToMetricUnit(vtempvalue, ConverionFor.ForVit_NEL)
                    ' Stages raw vitamin D. This replaces vitamin A in vtempvalue, which is
                    ' already held in Vit_Vitamin_A.
                    vtempvalue = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D
                    ' Converted vitamin D goes to VitD in the INSERT and in sDefaultSQL1. It uses
                    ' the same ConverionFor.ForVit_NEL kind as NEl_3X rather than a kind of its
                    ' own.
                    Vit_Vitamin_D = ConvertValueToMetricUnit(vtempvalue, ConverionFor.ForVit_NEL)
                    ' Stages raw vitamin E, the last value this branch reads from the component.
                    vtempvalue = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E
                    ' Converted vitamin E goes to VitE in the INSERT and in sDefaultSQL1. Once
                    ' this line has run, all four locals hold metric values, and vtempvalue is not
                    ' used again.
                    Vit_Vitamin_E = ConvertValueToMetricUnit(vtempvalue, ConverionFor.ForVit_NEL)
                End If
            Else
                ' Composite save path. The values are taken as held whatever
                ' cProgramSettings.CurrentUnit is set to. For example, with General_NEl_3X at 1.5
                ' and a non-metric unit active, NEL_3X is still 1.5, whereas a non-composite save
                ' under that unit would pass 1.5 through ConvertValueToMetricUnit first.
                NEL_3X = Me.FeedChemicalComponent(iFeedIndex).General_NEl_3X
                ' Vitamin A is copied as held for composite saves, the same way as in the metric
                ' branch. The stored VitA therefore equals Vit_Vitamin_A exactly.
                Vit_Vitamin_A = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A
                ' Vitamin D is copied as held for composite saves, and the stored VitD equals
                ' Vit_Vitamin_D exactly.
                Vit_Vitamin_D = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D
                ' Vitamin E is copied as held for composite saves. This completes the four values.
                ' Both copy branches give the same results, and only the non-metric, non-composite
                ' case differs.
                Vit_Vitamin_E = Me.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E
            End If

            ' Every column except NEl_3X and VitA, VitD and VitE is written straight from oFeed
            ' with no unit conversion. Those four must come from the locals set above. Reading
            ' them from oFeed here would store unconverted numbers for non-metric, non-composite
            ' feeds.
            oFeed = Me.FeedChemicalComponent(iFeedIndex)
            ' bAdd decides between INSERT and UPDATE and nothing here checks whether the row
            ' already exists. The caller has to pass True only for a feed not yet in
            ' Feeds_Chemical and False only for one that is.
            If bAdd Then
                ' The column list and the VALUES list are matched by position only. A column
                ' added, removed or moved on one side must be changed at the same place on the
                ' other, or every later value lands in the wrong column. Several columns take
                ' properties with different names: NPN takes Protine_NH3, NDIP takes
                ' Protine_NDIPCP, Lignin takes CHO_Lignin_DM, Pigment takes ADDITIVES_Pigment,
                ' Fat_ID takes IDFA_FAT, and Inputted_DCAD1 and Inputted_DCAD2 take the
                ' BioAvails_INOUTTED_DCAD properties. Source always comes from cCompany.CompanyId,
                ' not from the feed. L1_RUP_1X is always written as 0 here, whatever the component
                ' holds. NEL_3X is the last value and closes the parenthesis, so any column
                ' appended after it needs a comma added before it.
                sDetailSQL = " INSERT INTO Feeds_Chemical(Source, SourceID,Mill_ID, FeedName, " & _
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
                    " Organic_Manganese, Organic_Selenium, Organic_Cobalt, Enzymes, Toxin_Binders, Flavor, CHO_A1_kd, CHO_A2_kd, CHO_A3_kd, CHO_A4_kd, CHO_B1_kd, CHO_B2_kd, CHO_B3_kd, " & _
                    " CHO_C_kd, Prot_A_kd, Prot_B1_kd, Prot_B2_kd, Prot_B3_kd, Prot_C_kd, LipolysisRate, " & _
                    " AdjFactor, CHO_A1_ID, CHO_A2_ID, CHO_A3_ID, CHO_A4_ID, CHO_B1_ID, CHO_B2_ID, " & _
                    " CHO_B3_ID, CHO_C_ID, Prot_A_ID, Prot_B1_ID, Prot_B2_ID, Prot_B3_ID, Prot_C_ID, " & _
                    " Fat_ID, C12_0_ID, C14_0_ID, C16_0_ID, C16_1_ID, C18_0_ID, C18_1_Trans_ID, " & _
                    " C18_1_Cis_ID, C18_2_ID, C18_3_ID,C18_4_ID,DHA_ID,EPA_ID,DPA_ID, OtherLipid_ID, Ca_BioAvail, P_BioAvail, " & _
                    " Mg_BioAvail, K_BioAvail, S_BioAvail, Na_BioAvail, Cl_BioAvail, Fe_BioAvail, " & _
                    " Zn_BioAvail, Cu_BioAvail, Mn_BioAvail, Se_BioAvail, Co_BioAvail, I_BioAvail, " & _
                    " VitA_BioAvail, VitD_BioAvail, VitE_BioAvail, Inputted_DCAD1, Inputted_DCAD2," & _
                    "NEl_3X) VALUES ( " & _
                    moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                    moGlobalGen.QuotedString(Me.FeedSourceID(iFeedIndex), False) & "," & _
                    moGlobalGen.QuotedString(Me.FeedMillID(iFeedIndex), False) & "," & _
                    moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                    moGlobalGen.QuotedString(oFeed.General_DM, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.General_Conc, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.General_Forage, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Protine_CP, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Protine_SP, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Protine_NH3, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Protine_ADIP, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Protine_NDIPCP, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_NFC, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Acetic, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Propionic, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Butyric, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Lactic, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Other_OAs, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Sugar, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Starch, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Soluble_Fiber, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_ADF, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_NDF, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_peNDF, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_Lignin_DM, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.CHO_ASH, False) & "," & _
                    moGlobalGen.QuotedString(CStr(0), False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_MET, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_LYS, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_ARG, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_THR, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_LEU, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_ILE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_VAL, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_HIS, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_PHE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_TRP, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_Leucine, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_Isoleucine, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.AA_Valine, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_EE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_TFA_EE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_TFA_DM, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_Glycerol, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Pigment, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C12_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C14_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C16_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C16_1, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_1_Trans, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_1_Cis, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_2, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_3, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_C18_4, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_DHA, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_EPA, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_DPA, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.FAT_Other_Lipid, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Calcium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Phosphorus, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Magnesium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Potassium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Sulfur, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Sodium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Chlorine, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Iron, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Zinc, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Copper, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Manganese, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Selenium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Cobolt, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Mineral_Iodine, False) & "," & _
                    moGlobalGen.QuotedString(Vit_Vitamin_A, False) & "," & _
                    moGlobalGen.QuotedString(Vit_Vitamin_D, False) & "," & _
                    moGlobalGen.QuotedString(Vit_Vitamin_E, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Monensin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Lasalocid, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Decoquinate, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Yeast, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Beta_Agonist, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Virginiamycin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Aureomycin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Chlortetracycline, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Oxytetracycline, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Salinomycin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Zinc_Bacitracin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Niacin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Biotin, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Choline, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Chromium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Chromium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Zinc, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Copper, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Manganese, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Selenium, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Vit_Organic_Cobalt, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Enzymes, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Toxin_Binders, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.ADDITIVES_Flavor, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_A1_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_A2_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_A3_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_A4_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_B1_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_B2_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_B3_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_CHO_C_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_PRT_A_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_PRT_B1_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_PRT_B2_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_PRT_B3_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.Rates_PRT_C_kd, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_Lipolysis_Rate, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_Adj_Factor, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_A1_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_A2_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_A3_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_A4_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_B1_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_B2_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_B3_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_CHO_C_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_PRT_A_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_PRT_B1_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_PRT_B2_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_PRT_B3_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDS_PRT_C_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_FAT, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C12_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C14_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C16_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C16_1, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_0, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_1_Trans, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_1_Cis, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_2, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_3, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_C18_4_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_DHA_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_EPA_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_DPA_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.IDFA_OtherLipid_ID, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_Ca, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_P, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_Mg, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_K, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_S, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_Na, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_CL, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_FE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_ZN, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_CU, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_MN, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_SE, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_CO, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_I, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_VIT_A, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_VIT_D, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_VIT_E, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_INOUTTED_DCAD1, False) & "," & _
                    moGlobalGen.QuotedString(oFeed.BioAvails_INOUTTED_DCAD2, False) & "," & _
                     moGlobalGen.QuotedString(NEL_3X, False) & ")"
            Else
                ' The update is split into two statements. This one writes the composition
                ' columns: general, protein, carbohydrate, amino acid, fat, mineral, vitamin and
                ' additive values. Its WHERE clause matches on Source, SourceID, FeedName and
                ' Mill_ID. The SET list writes those same four columns with the same values, so
                ' this statement cannot rename or move a feed. If any of the four differs from
                ' what is stored, the WHERE matches no row and nothing is changed. Every row
                ' sharing all four values is updated. L1_RUP_1X is set to 0 as in the insert.
                ' Flavor is the last SET item and has no trailing comma before WHERE, so a column
                ' added after it must bring its own comma.
                sDefaultSQL1 = "UPDATE Feeds_Chemical SET " & _
                     " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                     " SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeedIndex), False) & "," & _
                     " Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeedIndex), False) & "," & _
                     " FeedName= " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                     " DM=" & moGlobalGen.QuotedString(oFeed.General_DM, False) & "," & _
                     " Conc=" & moGlobalGen.QuotedString(oFeed.General_Conc, False) & "," & _
                     " Forage=" & moGlobalGen.QuotedString(oFeed.General_Forage, False) & "," & _
                     " CP=" & moGlobalGen.QuotedString(oFeed.Protine_CP, False) & "," & _
                     " SP=" & moGlobalGen.QuotedString(oFeed.Protine_SP, False) & "," & _
                     " NPN=" & moGlobalGen.QuotedString(oFeed.Protine_NH3, False) & "," & _
                     " ADIP=" & moGlobalGen.QuotedString(oFeed.Protine_ADIP, False) & "," & _
                     " NDIP=" & moGlobalGen.QuotedString(oFeed.Protine_NDIPCP, False) & "," & _
                     " NFC=" & moGlobalGen.QuotedString(oFeed.CHO_NFC, False) & "," & _
                     " Acetic=" & moGlobalGen.QuotedString(oFeed.CHO_Acetic, False) & "," & _
                     " Propionic=" & moGlobalGen.QuotedString(oFeed.CHO_Propionic, False) & "," & _
                     " Butyric=" & moGlobalGen.QuotedString(oFeed.CHO_Butyric, False) & "," & _
                     " Lactic=" & moGlobalGen.QuotedString(oFeed.CHO_Lactic, False) & "," & _
                     " OtherOAs=" & moGlobalGen.QuotedString(oFeed.CHO_Other_OAs, False) & "," & _
                     " Sugar=" & moGlobalGen.QuotedString(oFeed.CHO_Sugar, False) & "," & _
                     " Starch=" & moGlobalGen.QuotedString(oFeed.CHO_Starch, False) & "," & _
                     " SolFiber=" & moGlobalGen.QuotedString(oFeed.CHO_Soluble_Fiber, False) & "," & _
                     " ADF=" & moGlobalGen.QuotedString(oFeed.CHO_ADF, False) & "," & _
                     " NDF=" & moGlobalGen.QuotedString(oFeed.CHO_NDF, False) & "," & _
                     " peNDF=" & moGlobalGen.QuotedString(oFeed.CHO_peNDF, False) & "," & _
                     " Lignin=" & moGlobalGen.QuotedString(oFeed.CHO_Lignin_DM, False) & "," & _
                     " Ash=" & moGlobalGen.QuotedString(oFeed.CHO_ASH, False) & "," & _
                     " L1_RUP_1X=" & CStr(0) & "," & _
                     " Met=" & moGlobalGen.QuotedString(oFeed.AA_MET, False) & "," & _
                     " Lys=" & moGlobalGen.QuotedString(oFeed.AA_LYS, False) & "," & _
                     " Arg=" & moGlobalGen.QuotedString(oFeed.AA_ARG, False) & "," & _
                     " Thr=" & moGlobalGen.QuotedString(oFeed.AA_THR, False) & "," & _
                     " Leu=" & moGlobalGen.QuotedString(oFeed.AA_LEU, False) & "," & _
                     " Ile=" & moGlobalGen.QuotedString(oFeed.AA_ILE, False) & "," & _
                     " Val=" & moGlobalGen.QuotedString(oFeed.AA_VAL, False) & "," & _
                     " His=" & moGlobalGen.QuotedString(oFeed.AA_HIS, False) & "," & _
                     " Phe=" & moGlobalGen.QuotedString(oFeed.AA_PHE, False) & "," & _
                     " Trp=" & moGlobalGen.QuotedString(oFeed.AA_TRP, False) & "," & _
                     " Leucine=" & moGlobalGen.QuotedString(oFeed.AA_Leucine, False) & "," & _
                     " Isoleucine=" & moGlobalGen.QuotedString(oFeed.AA_Isoleucine, False) & "," & _
                     " Valine=" & moGlobalGen.QuotedString(oFeed.AA_Valine, False) & "," & _
                     " EE=" & moGlobalGen.QuotedString(oFeed.FAT_EE, False) & "," & _
                     " TFA_EE=" & moGlobalGen.QuotedString(oFeed.FAT_TFA_EE, False) & "," & _
                     " TFA_DM=" & moGlobalGen.QuotedString(oFeed.FAT_TFA_DM, False) & "," & _
                     " Glycerol=" & moGlobalGen.QuotedString(oFeed.FAT_Glycerol, False) & "," & _
                     " Pigment=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Pigment, False) & "," & _
                     " C12_0=" & moGlobalGen.QuotedString(oFeed.FAT_C12_0, False) & "," & _
                     " C14_0=" & moGlobalGen.QuotedString(oFeed.FAT_C14_0, False) & "," & _
                     " C16_0=" & moGlobalGen.QuotedString(oFeed.FAT_C16_0, False) & "," & _
                     " C16_1=" & moGlobalGen.QuotedString(oFeed.FAT_C16_1, False) & "," & _
                     " C18_0=" & moGlobalGen.QuotedString(oFeed.FAT_C18_0, False) & "," & _
                     " C18_1_Trans=" & moGlobalGen.QuotedString(oFeed.FAT_C18_1_Trans, False) & "," & _
                     " C18_1_Cis=" & moGlobalGen.QuotedString(oFeed.FAT_C18_1_Cis, False) & "," & _
                     " C18_2=" & moGlobalGen.QuotedString(oFeed.FAT_C18_2, False) & "," & _
                     " C18_3=" & moGlobalGen.QuotedString(oFeed.FAT_C18_3, False) & "," & _
                     " C18_4=" & moGlobalGen.QuotedString(oFeed.FAT_C18_4, False) & "," & _
                     " DHA=" & moGlobalGen.QuotedString(oFeed.FAT_DHA, False) & "," & _
                     " EPA=" & moGlobalGen.QuotedString(oFeed.FAT_EPA, False) & "," & _
                     " DPA=" & moGlobalGen.QuotedString(oFeed.FAT_DPA, False) & "," & _
                     " OtherLipid =" & moGlobalGen.QuotedString(oFeed.FAT_Other_Lipid, False) & "," & _
                     " Ca=" & moGlobalGen.QuotedString(oFeed.Mineral_Calcium, False) & "," & _
                     " P=" & moGlobalGen.QuotedString(oFeed.Mineral_Phosphorus, False) & "," & _
                     " Mg=" & moGlobalGen.QuotedString(oFeed.Mineral_Magnesium, False) & "," & _
                     " K=" & moGlobalGen.QuotedString(oFeed.Mineral_Potassium, False) & "," & _
                     " S=" & moGlobalGen.QuotedString(oFeed.Mineral_Sulfur, False) & "," & _
                     " Na=" & moGlobalGen.QuotedString(oFeed.Mineral_Sodium, False) & "," & _
                     " Cl=" & moGlobalGen.QuotedString(oFeed.Mineral_Chlorine, False) & "," & _
                     " Fe=" & moGlobalGen.QuotedString(oFeed.Mineral_Iron, False) & "," & _
                     " Zn=" & moGlobalGen.QuotedString(oFeed.Mineral_Zinc, False) & "," & _
                     " Cu=" & moGlobalGen.QuotedString(oFeed.Mineral_Copper, False) & "," & _
                     " Mn=" & moGlobalGen.QuotedString(oFeed.Mineral_Manganese, False) & "," & _
                     " Se=" & moGlobalGen.QuotedString(oFeed.Mineral_Selenium, False) & "," & _
                     " Co=" & moGlobalGen.QuotedString(oFeed.Mineral_Cobolt, False) & "," & _
                     " I=" & moGlobalGen.QuotedString(oFeed.Mineral_Iodine, False) & "," & _
                     " VitA=" & moGlobalGen.QuotedString(Vit_Vitamin_A, False) & "," & _
                     " VitD=" & moGlobalGen.QuotedString(Vit_Vitamin_D, False) & "," & _
                     " VitE=" & moGlobalGen.QuotedString(Vit_Vitamin_E, False) & "," & _
                     " Monensin=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Monensin, False) & "," & _
                     " Lasalocid=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Lasalocid, False) & "," & _
                     " Decoquinate=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Decoquinate, False) & "," & _
                     " Yeast=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Yeast, False) & "," & _
                     " Beta_Agonist=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Beta_Agonist, False) & "," & _
                     " Virginiamycin=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Virginiamycin, False) & "," & _
                     " Aureomycin=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Aureomycin, False) & "," & _
                     " Chlortetracycline=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Chlortetracycline, False) & "," & _
                     " Oxytetracycline=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Oxytetracycline, False) & "," & _
                     " Salinomycin=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Salinomycin, False) & "," & _
                     " Zinc_Bacitracin=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Zinc_Bacitracin, False) & "," & _
                     " Niacin=" & moGlobalGen.QuotedString(oFeed.Vit_Niacin, False) & "," & _
                     " Biotin=" & moGlobalGen.QuotedString(oFeed.Vit_Biotin, False) & "," & _
                     " Choline=" & moGlobalGen.QuotedString(oFeed.Vit_Choline, False) & "," & _
                     " Chromium=" & moGlobalGen.QuotedString(oFeed.Vit_Chromium, False) & "," & _
                     " Organic_Chromium=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Chromium, False) & "," & _
                     " Organic_Zinc=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Zinc, False) & "," & _
                     " Organic_Copper=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Copper, False) & "," & _
                     " Organic_Manganese=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Manganese, False) & "," & _
                     " Organic_Selenium=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Selenium, False) & "," & _
                     " Organic_Cobalt=" & moGlobalGen.QuotedString(oFeed.Vit_Organic_Cobalt, False) & "," & _
                     " Enzymes=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Enzymes, False) & "," & _
                     " Toxin_Binders=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Toxin_Binders, False) & "," & _
                     " Flavor=" & moGlobalGen.QuotedString(oFeed.ADDITIVES_Flavor, False) & "" & _
                     " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
                     " SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeedIndex), False) & " AND " & _
                     " FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & " AND " & _
                     " Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeedIndex), False) & ""

                ' This statement writes the remaining columns: digestion rates, intestinal
                ' digestibilities, fatty acid digestibilities, bioavailabilities, the two inputted
                ' DCAD values and NEl_3X. Its WHERE clause has to stay identical to the one in
                ' sDefaultSQL1, so that both statements change the same row. If only one of the
                ' two is run, the row is left half updated. Together the two SET lists cover every
                ' column of the insert. A new column must therefore go into the insert and into
                ' exactly one of the two updates. NEL_3X here is the converted local, not
                ' oFeed.General_NEl_3X.
                sDetailSQL = "UPDATE Feeds_Chemical SET " & _
                " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                " SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeedIndex), False) & "," & _
                " Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeedIndex), False) & "," & _
                 " FeedName= " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                 " CHO_A1_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_A1_kd, False) & "," & _
                 " CHO_A2_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_A2_kd, False) & "," & _
                 " CHO_A3_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_A3_kd, False) & "," & _
                 " CHO_A4_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_A4_kd, False) & "," & _
                 " CHO_B1_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_B1_kd, False) & "," & _
                 " CHO_B2_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_B2_kd, False) & "," & _
                 " CHO_B3_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_B3_kd, False) & "," & _
                 " CHO_C_kd=" & moGlobalGen.QuotedString(oFeed.Rates_CHO_C_kd, False) & "," & _
                 " Prot_A_kd=" & moGlobalGen.QuotedString(oFeed.Rates_PRT_A_kd, False) & "," & _
                 " Prot_B1_kd=" & moGlobalGen.QuotedString(oFeed.Rates_PRT_B1_kd, False) & "," & _
                 " Prot_B2_kd=" & moGlobalGen.QuotedString(oFeed.Rates_PRT_B2_kd, False) & "," & _
                 " Prot_B3_kd=" & moGlobalGen.QuotedString(oFeed.Rates_PRT_B3_kd, False) & "," & _
                 " Prot_C_kd=" & moGlobalGen.QuotedString(oFeed.Rates_PRT_C_kd, False) & "," & _
                 " LipolysisRate=" & moGlobalGen.QuotedString(oFeed.IDFA_Lipolysis_Rate, False) & "," & _
                 " AdjFactor=" & moGlobalGen.QuotedString(oFeed.IDFA_Adj_Factor, False) & "," & _
                 " CHO_A1_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_A1_ID, False) & "," & _
                 " CHO_A2_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_A2_ID, False) & "," & _
                 " CHO_A3_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_A3_ID, False) & "," & _
                 " CHO_A4_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_A4_ID, False) & "," & _
                 " CHO_B1_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_B1_ID, False) & "," & _
                 " CHO_B2_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_B2_ID, False) & "," & _
                 " CHO_B3_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_B3_ID, False) & "," & _
                 " CHO_C_ID=" & moGlobalGen.QuotedString(oFeed.IDS_CHO_C_ID, False) & "," & _
                 " Prot_A_ID=" & moGlobalGen.QuotedString(oFeed.IDS_PRT_A_ID, False) & "," & _
                 " Prot_B1_ID=" & moGlobalGen.QuotedString(oFeed.IDS_PRT_B1_ID, False) & "," & _
                 " Prot_B2_ID=" & moGlobalGen.QuotedString(oFeed.IDS_PRT_B2_ID, False) & "," & _
                 " Prot_B3_ID=" & moGlobalGen.QuotedString(oFeed.IDS_PRT_B3_ID, False) & "," & _
                 " Prot_C_ID=" & moGlobalGen.QuotedString(oFeed.IDS_PRT_C_ID, False) & "," & _
                 " Fat_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_FAT, False) & "," & _
                 " C12_0_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C12_0, False) & "," & _
                 " C14_0_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C14_0, False) & "," & _
                 " C16_0_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C16_0, False) & "," & _
                 " C16_1_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C16_1, False) & "," & _
                 " C18_0_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_0, False) & "," & _
                 " C18_1_Trans_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_1_Trans, False) & "," & _
                 " C18_1_Cis_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_1_Cis, False) & "," & _
                 " C18_2_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_2, False) & "," & _
                 " C18_3_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_3, False) & "," & _
                 " C18_4_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_C18_4_ID, False) & "," & _
                 " DHA_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_DHA_ID, False) & "," & _
                 " EPA_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_EPA_ID, False) & "," & _
                 " DPA_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_DPA_ID, False) & "," & _
                 " OtherLipid_ID=" & moGlobalGen.QuotedString(oFeed.IDFA_OtherLipid_ID, False) & "," & _
                 " Ca_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_Ca, False) & "," & _
                 " P_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_P, False) & "," & _
                 " Mg_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_Mg, False) & "," & _
                 " K_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_K, False) & "," & _
                 " S_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_S, False) & "," & _
                 " Na_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_Na, False) & "," & _
                 " Cl_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_CL, False) & "," & _
                 " Fe_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_FE, False) & "," & _
                 " Zn_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_ZN, False) & "," & _
                 " Cu_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_CU, False) & "," & _
                 " Mn_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_MN, False) & "," & _
                 " Se_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_SE, False) & "," & _
                 " Co_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_CO, False) & "," & _
                 " I_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_I, False) & "," & _
                 " VitA_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_VIT_A, False) & "," & _
                 " VitD_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_VIT_D, False) & "," & _
                 " VitE_BioAvail=" & moGlobalGen.QuotedString(oFeed.BioAvails_VIT_E, False) & "," & _
                 " Inputted_DCAD1=" & moGlobalGen.QuotedString(oFeed.BioAvails_INOUTTED_DCAD1, False) & "," & _
                 " Inputted_DCAD2=" & moGlobalGen.QuotedString(oFeed.BioAvails_INOUTTED_DCAD2, False) & "," & _
                 " NEl_3X = " & moGlobalGen.QuotedString(NEL_3X, False) & _
                 " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND " & _
                 " SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeedIndex), False) & " AND " & _
                 " FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & " AND " & _
                 " Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeedIndex), False) & ""
            End If

            ' This only drops the local reference. The component in FeedChemicalComponent is left
            ' as it was.
            oFeed = Nothing
            ' This line is reached only after every statement required for this bAdd value has
            ' been assigned. An exception in either branch skips it and leaves bRet False.
            bRet = True
        Catch ex As Exception
            ' The exception is passed to the handler and not rethrown, so the caller learns of the
            ' failure only through the False return. If the second UPDATE string fails to build,
            ' sDefaultSQL1 may already hold the first one. A False result therefore means neither
            ' output string should be used.
            moException.HandleException(ex)
        Finally
            ' Setting the return value in Finally means both the normal and the exception path
            ' return bRet. For example, on success with bAdd True the result is True and only
            ' sDetailSQL has changed. On an exception while building either UPDATE, the result is
            ' False.
            GenerateSQLFor_FeedChemicalComponents = bRet
        End Try
    End Function

#End Region

End Class
