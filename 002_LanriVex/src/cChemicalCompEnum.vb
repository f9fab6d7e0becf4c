''' <summary>
''' Holds a flat set of process-wide Integer values, each kept in a private Shared field that starts
''' at 0 and is exposed through a public Shared property whose getter returns the field and whose
''' setter overwrites it. There is no instance state, so callers work through the class name, and
''' whatever one part of the program assigns is what every later reader in the same application
''' domain gets back. The properties apply no range checks, no defaulting and no cross-field rules,
''' so any number a reader needs must already have been set by some other code. Field and property
''' names do not always match, so a search should follow the Return and assignment lines rather than
''' the names.
''' </summary>
Public Class cChemicalCompEnum
    ''' <summary>
    ''' Each field in this class is declared Private Shared with an explicit initial 0. The shared
    ''' initialisers run when the type is first touched, so a property read before any assignment
    ''' returns 0 rather than failing. This first run backs the General_* properties. One more
    ''' General field, miGeneral_CP_NPN, is declared much further down with the later additions, not
    ''' with this group.
    ''' </summary>
    Private Shared miGeneral_DM As Integer = 0
    Private Shared miGeneral_Conc As Integer = 0
    Private Shared miGeneral_Forage As Integer = 0
    Private Shared miGeneral_Density As Integer = 0
    Private Shared miGeneral_NEl_3X As Integer = 0
    Private Shared miGeneral_Vegetable_Fat As Integer = 0
    Private Shared miGeneral_Animal_Protein As Integer = 0
    Private Shared miGeneral_Inputted_NEg As Integer = 0
    Private Shared miGeneral_Inputted_NEm As Integer = 0
    Private Shared miGeneral_Inputted_TDN As Integer = 0
    Private Shared miGeneral_Salt As Integer = 0
    Private Shared miGeneral_TSI As Integer = 0
    Private Shared miGeneral_Gosypol As Integer = 0
    Private Shared miGeneral_Urea As Integer = 0
    Private Shared miGeneral_UNDF As Integer = 0
    Private Shared miGeneral_DNDF_X As Integer = 0
    ''' <summary>
    ''' miGeneral_dStarch2 and miGeneral_dStarch7 are two unrelated slots despite the shared stem.
    ''' Their properties are declared after General_dNDF_In_Vitro_Hours, in a different order from
    ''' these fields, and nothing depends on that order.
    ''' </summary>
    Private Shared miGeneral_dStarch2 As Integer = 0
    Private Shared miGeneral_dStarch7 As Integer = 0
    Private Shared miGeneral_dNDF_In_Vitro_Hours As Integer = 0
    Private Shared miGeneral_Calibrate_Starch As Integer = 0
    Private Shared miGeneral_Calibrate_Fiber As Integer = 0
    Private Shared miGeneral_GPN As Integer = 0
    Private Shared miGeneral_FPN As Integer = 0
    ''' <summary>
    ''' In the Protine run, each property name is the field name minus the mi prefix, with one
    ''' exception: miProtine_NDIP_CP is exposed as Protine_NDIPCP, without the inner underscore. A
    ''' text search for Protine_NDIP_CP therefore finds only the field.
    ''' </summary>
    Private Shared miProtine_CP As Integer = 0
    Private Shared miProtine_SP As Integer = 0
    Private Shared miProtine_NH3 As Integer = 0
    Private Shared miProtine_ADIP As Integer = 0
    Private Shared miProtine_NDIP_CP As Integer = 0
    Private Shared miProtine_RUP As Integer = 0
    ''' <summary>
    ''' The CHO fields list the acids first and ADF, NDF and NFC later, while the CHO properties
    ''' start with ADF, NDF and NFC. The order in either place has no effect on values, because each
    ''' property touches only its own field.
    ''' </summary>
    Private Shared miCHO_Acetic As Integer = 0
    Private Shared miCHO_Propionic As Integer = 0
    Private Shared miCHO_Butyric As Integer = 0
    Private Shared miCHO_Lactic As Integer = 0
    Private Shared miCHO_Other_OAs As Integer = 0
    Private Shared miCHO_Sugar As Integer = 0
    Private Shared miCHO_Starch As Integer = 0
    Private Shared miCHO_Soluble_Fiber As Integer = 0
    Private Shared miCHO_ADF As Integer = 0
    Private Shared miCHO_NDF As Integer = 0
    Private Shared miCHO_peNDF As Integer = 0
    Private Shared miCHO_Lignin_DM As Integer = 0
    Private Shared miCHO_ASH As Integer = 0
    Private Shared miCHO_NFC As Integer = 0
    ''' <summary>
    ''' miFAT_TFA_EE and miFAT_TFA_DM are different fields, so neither is derived from the other
    ''' here. Nothing in this class updates one when the other is assigned.
    ''' </summary>
    Private Shared miFAT_EE As Integer = 0
    Private Shared miFAT_TFA_EE As Integer = 0
    Private Shared miFAT_TFA_DM As Integer = 0
    Private Shared miFAT_Glycerol As Integer = 0
    Private Shared miFAT_C12_0 As Integer = 0
    Private Shared miFAT_C14_0 As Integer = 0
    Private Shared miFAT_C16_0 As Integer = 0
    Private Shared miFAT_C16_1 As Integer = 0
    Private Shared miFAT_C18_0 As Integer = 0
    Private Shared miFAT_C18_1_Trans As Integer = 0
    Private Shared miFAT_C18_1_Cis As Integer = 0
    Private Shared miFAT_C18_2 As Integer = 0
    Private Shared miFAT_C18_3 As Integer = 0
    Private Shared miFAT_Other_Lipid As Integer = 0
    Private Shared miFAT_DHA As Integer = 0
    Private Shared miFAT_EPA As Integer = 0
    ''' <summary>
    ''' miFAT_C18_4 and miFAT_DPA are declared after DHA and EPA. Their counterparts in the IDFAT
    ''' run carry an _ID suffix in both field and property names; these two carry none.
    ''' </summary>
    Private Shared miFAT_C18_4 As Integer = 0
    Private Shared miFAT_DPA As Integer = 0
    ''' <summary>
    ''' The amino-acid run keeps short codes and long names as distinct fields. miAA_LEU and
    ''' miAA_Leucine, miAA_ILE and miAA_Isoleucine, and miAA_VAL and miAA_Valine are six independent
    ''' values, so assigning AA_LEU = 7 leaves AA_Leucine at 0 until it is set separately.
    ''' </summary>
    Private Shared miAA_MET As Integer = 0
    Private Shared miAA_LYS As Integer = 0
    Private Shared miAA_ARG As Integer = 0
    Private Shared miAA_THR As Integer = 0
    Private Shared miAA_LEU As Integer = 0
    Private Shared miAA_ILE As Integer = 0
    Private Shared miAA_VAL As Integer = 0
    Private Shared miAA_HIS As Integer = 0
    Private Shared miAA_PHE As Integer = 0
    Private Shared miAA_TRP As Integer = 0
    Private Shared miAA_Leucine As Integer = 0
    Private Shared miAA_Isoleucine As Integer = 0
    Private Shared miAA_Valine As Integer = 0
    ''' <summary>
    ''' The Mineral fields back the Mineral_* properties one to one, but one spelling differs:
    ''' miMineral_Phosphors is read and written by Mineral_Phosphorus. miMineral_Cobolt keeps the
    ''' same stem in Mineral_Cobolt.
    ''' </summary>
    Private Shared miMineral_Calcium As Integer = 0
    Private Shared miMineral_Phosphors As Integer = 0
    Private Shared miMineral_Magnesium As Integer = 0
    Private Shared miMineral_Potassium As Integer = 0
    Private Shared miMineral_Sulfur As Integer = 0
    Private Shared miMineral_Sodium As Integer = 0
    Private Shared miMineral_Chlorine As Integer = 0
    Private Shared miMineral_Iron As Integer = 0
    ''' <summary>
    ''' miMineral_Zinc is separate from miVit_Organic_Zinc in the Vit run. The Mineral Copper,
    ''' Manganese, Selenium and Cobolt fields are likewise separate from the Organic variants there,
    ''' so a value set on one side is not seen on the other.
    ''' </summary>
    Private Shared miMineral_Zinc As Integer = 0
    Private Shared miMineral_Copper As Integer = 0
    Private Shared miMineral_Manganese As Integer = 0
    Private Shared miMineral_Selenium As Integer = 0
    Private Shared miMineral_Cobolt As Integer = 0
    Private Shared miMineral_Iodine As Integer = 0
    Private Shared miMineral_P_avail As Integer = 0
    Private Shared miMineral_Organic_Fe As Integer = 0
    Private Shared miMineral_Molybdenum As Integer = 0
    ''' <summary>
    ''' The Vit prefix also covers Chromium and the Organic_* entries. The prefix only groups names
    ''' for callers; each field is still an independent slot with its own initial 0.
    ''' </summary>
    Private Shared miVit_Vitamin_A As Integer = 0
    Private Shared miVit_Vitamin_D As Integer = 0
    Private Shared miVit_Vitamin_E As Integer = 0
    Private Shared miVit_Niacin As Integer = 0
    Private Shared miVit_Biotin As Integer = 0
    Private Shared miVit_Choline As Integer = 0
    Private Shared miVit_Chromium As Integer = 0
    Private Shared miVit_Organic_Chromium As Integer = 0
    Private Shared miVit_Organic_Zinc As Integer = 0
    Private Shared miVit_Organic_Copper As Integer = 0
    Private Shared miVit_Organic_Manganese As Integer = 0
    Private Shared miVit_Organic_Selenium As Integer = 0
    Private Shared miVit_Organic_Cobalt As Integer = 0
    ''' <summary>
    ''' miVit_Carotene and miVit_Beta_Carotene are unrelated slots, as are miVit_Vitamin_E and
    ''' miVit_Natural_Vit_E. No property of either pair reads or writes the other field of that
    ''' pair.
    ''' </summary>
    Private Shared miVit_Carotene As Integer = 0
    Private Shared miVit_Beta_Carotene As Integer = 0
    Private Shared miVit_Thiamine As Integer = 0
    Private Shared miVit_Natural_Vit_E As Integer = 0
    ''' <summary>
    ''' The kd fields cover CHO A1 through C and PROT A through C. Their properties rename PROT to
    ''' PRT, so Rates_PRT_A_kd reads miRates_PROT_A_kd. Field and property names here cannot be
    ''' matched just by dropping the mi prefix.
    ''' </summary>
    Private Shared miRates_CHO_A1_kd As Integer = 0
    Private Shared miRates_CHO_A2_kd As Integer = 0
    Private Shared miRates_CHO_A3_kd As Integer = 0
    Private Shared miRates_CHO_A4_kd As Integer = 0
    Private Shared miRates_CHO_B1_kd As Integer = 0
    Private Shared miRates_CHO_B2_kd As Integer = 0
    Private Shared miRates_CHO_B3_kd As Integer = 0
    Private Shared miRates_CHO_C_kd As Integer = 0
    Private Shared miRates_PROT_A_kd As Integer = 0
    Private Shared miRates_PROT_B1_kd As Integer = 0
    Private Shared miRates_PROT_B2_kd As Integer = 0
    Private Shared miRates_PROT_B3_kd As Integer = 0
    Private Shared miRates_PROT_C_kd As Integer = 0
    ''' <summary>
    ''' The IDS run mirrors the kd run entry for entry, with an _ID suffix and the same PROT-to-PRT
    ''' renaming in its properties. A kd value and the ID value for the same letter are stored
    ''' apart, so setting Rates_CHO_A1_kd does not touch IDS_CHO_A1_ID.
    ''' </summary>
    Private Shared miIDS_CHO_A1_ID As Integer = 0
    Private Shared miIDS_CHO_A2_ID As Integer = 0
    Private Shared miIDS_CHO_A3_ID As Integer = 0
    Private Shared miIDS_CHO_A4_ID As Integer = 0
    Private Shared miIDS_CHO_B1_ID As Integer = 0
    Private Shared miIDS_CHO_B2_ID As Integer = 0
    Private Shared miIDS_CHO_B3_ID As Integer = 0
    Private Shared miIDS_CHO_C_ID As Integer = 0
    Private Shared miIDS_PROT_A_ID As Integer = 0
    Private Shared miIDS_PROT_B1_ID As Integer = 0
    Private Shared miIDS_PROT_B2_ID As Integer = 0
    Private Shared miIDS_PROT_B3_ID As Integer = 0
    Private Shared miIDS_PROT_C_ID As Integer = 0
    ''' <summary>
    ''' The IDFAT fields are exposed under an IDFA_ prefix, one letter shorter. miIDFAT_Fat_ID
    ''' becomes IDFA_FAT, and miIDFAT_Other_Lipid becomes IDFA_OtherLipid_ID, so the _ID suffix is
    ''' dropped on one side and added on the other.
    ''' </summary>
    Private Shared miIDFAT_Fat_ID As Integer = 0
    Private Shared miIDFAT_C12_0 As Integer = 0
    Private Shared miIDFAT_C14_0 As Integer = 0
    Private Shared miIDFAT_C16_0 As Integer = 0
    Private Shared miIDFAT_C16_1 As Integer = 0
    Private Shared miIDFAT_C18_0 As Integer = 0
    Private Shared miIDFAT_C18_1_Trans As Integer = 0
    Private Shared miIDFAT_C18_1_Cis As Integer = 0
    Private Shared miIDFAT_C18_2 As Integer = 0
    Private Shared miIDFAT_C18_3 As Integer = 0
    Private Shared miIDFAT_Other_Lipid As Integer = 0
    ''' <summary>
    ''' miIDFAT_Lipolysis_Rate, miIDFAT_Adj_Factor and miIDFAT_Ash are plain Integers like the rest.
    ''' Any fractional number a caller holds must be converted before it can be stored, and VB's
    ''' conversion to Integer rounds halves to even: 2.5 stores 2 and 3.5 stores 4.
    ''' </summary>
    Private Shared miIDFAT_Lipolysis_Rate As Integer = 0
    Private Shared miIDFAT_Adj_Factor As Integer = 0
    Private Shared miIDFAT_Ash As Integer = 0
    Private Shared miIDFAT_C18_4_ID As Integer = 0
    Private Shared miIDFAT_DHA_ID As Integer = 0
    Private Shared miIDFAT_EPA_ID As Integer = 0
    Private Shared miIDFAT_DPA_ID As Integer = 0
    ''' <summary>
    ''' The Additive fields are read through properties with an ADDITIVES_ prefix, not Additive_.
    ''' Visual Basic lookup ignores case but not spelling, so callers must write the plural form, in
    ''' any letter case.
    ''' </summary>
    Private Shared miAdditive_Monensin As Integer = 0
    Private Shared miAdditive_Lasalocid As Integer = 0
    Private Shared miAdditive_Decoquinate As Integer = 0
    Private Shared miAdditive_Yeast As Integer = 0
    Private Shared miAdditive_Beta_Agonist As Integer = 0
    Private Shared miAdditive_Virginiamycin As Integer = 0
    ''' <summary>
    ''' miAdditive_Aureomycin and miAdditive_Chlortetracycline are two independent slots. Nothing in
    ''' this class copies one into the other or keeps them equal.
    ''' </summary>
    Private Shared miAdditive_Aureomycin As Integer = 0
    Private Shared miAdditive_Chlortetracycline As Integer = 0
    Private Shared miAdditive_Oxytetracycline As Integer = 0
    Private Shared miAdditive_Salinomycin As Integer = 0
    Private Shared miAdditive_Zinc_Bacitracin As Integer = 0
    Private Shared miAdditive_Enzymes As Integer = 0
    Private Shared miAdditive_Toxin_Binders As Integer = 0
    Private Shared miAdditive_Flavor As Integer = 0
    Private Shared miAdditive_Pigment As Integer = 0
    Private Shared miAdditive_Amprolium As Integer = 0
    Private Shared miAdditive_Bambermycin As Integer = 0
    Private Shared miAdditive_Fenbendazole As Integer = 0
    Private Shared miAdditive_MGA As Integer = 0
    Private Shared miAdditive_Neomycin_Base As Integer = 0
    Private Shared miAdditive_Rabon As Integer = 0
    Private Shared miAdditive_Rumatel As Integer = 0
    Private Shared miAdditive_Tylosin As Integer = 0
    Private Shared miAdditive_Tilmicosin As Integer = 0
    Private Shared miAdditive_EDDI As Integer = 0
    Private Shared miAdditive_Altosid As Integer = 0
    Private Shared miAdditive_Clarifly As Integer = 0
    Private Shared miAdditive_Zilpaterol As Integer = 0
    ''' <summary>
    ''' Several BioAvails fields are exposed with upper-cased suffixes: BioAvails_CL for
    ''' miBioAvails_Cl, BioAvails_FE, ZN, CU, SE and CO, and the VIT_A, VIT_D and VIT_E forms.
    ''' Visual Basic identifiers are case-insensitive, so BioAvails_Cl in caller code reaches the
    ''' same property.
    ''' </summary>
    Private Shared miBioAvails_Ca As Integer = 0
    Private Shared miBioAvails_P As Integer = 0
    Private Shared miBioAvails_Mg As Integer = 0
    Private Shared miBioAvails_K As Integer = 0
    Private Shared miBioAvails_S As Integer = 0
    Private Shared miBioAvails_Na As Integer = 0
    Private Shared miBioAvails_Cl As Integer = 0
    Private Shared miBioAvails_Fe As Integer = 0
    Private Shared miBioAvails_Zn As Integer = 0
    Private Shared miBioAvails_Cu As Integer = 0
    ''' <summary>
    ''' This field is read and written only by BioAvails_mi. Its suffix is the same as the mi prefix
    ''' on every field here, so a search for that suffix also matches every other field.
    ''' </summary>
    Private Shared miBioAvails_mi As Integer = 0
    Private Shared miBioAvails_Se As Integer = 0
    Private Shared miBioAvails_Co As Integer = 0
    Private Shared miBioAvails_I As Integer = 0
    Private Shared miBioAvails_VitA As Integer = 0
    Private Shared miBioAvails_VitD As Integer = 0
    Private Shared miBioAvails_VitE As Integer = 0
    ''' <summary>
    ''' These two fields are spelled Inputted, but their properties are BioAvails_INOUTTED_DCAD1 and
    ''' BioAvails_INOUTTED_DCAD2. A search for Inputted_DCAD finds the fields and not the accessors.
    ''' </summary>
    Private Shared miBioAvails_Inputted_DCAD1 As Integer = 0
    Private Shared miBioAvails_Inputted_DCAD2 As Integer = 0
    ''' <summary>
    ''' For each of the codes LDC, LBC, DC, RH, GF and DP, the first Optimize run holds five
    ''' independent values: default, Min, Max, Safe_Min and Safe_Max. Nothing here enforces Min
    ''' &lt;= default &lt;= Max, or that the Safe bounds lie inside Min and Max. For example,
    ''' Optimize_DC_Min = 10 with Optimize_DC_Max = 5 is stored exactly as given.
    ''' </summary>
    Private Shared miOptimize_LDC_default As Integer = 0
    Private Shared miOptimize_LBC_default As Integer = 0
    Private Shared miOptimize_DC_default As Integer = 0
    Private Shared miOptimize_RH_default As Integer = 0
    Private Shared miOptimize_GF_default As Integer = 0
    Private Shared miOptimize_DP_default As Integer = 0
    ''' <summary>
    ''' The fields are grouped by kind, all defaults first, then all Mins, Maxes, Safe_Mins and
    ''' Safe_Maxes. The Min for a code is therefore six declarations below its default, and the
    ''' property block for this run repeats that layout.
    ''' </summary>
    Private Shared miOptimize_LDC_Min As Integer = 0
    Private Shared miOptimize_LBC_Min As Integer = 0
    Private Shared miOptimize_DC_Min As Integer = 0
    Private Shared miOptimize_RH_Min As Integer = 0
    Private Shared miOptimize_GF_Min As Integer = 0
    Private Shared miOptimize_DP_Min As Integer = 0
    Private Shared miOptimize_LDC_Max As Integer = 0
    Private Shared miOptimize_LBC_Max As Integer = 0
    Private Shared miOptimize_DC_Max As Integer = 0
    Private Shared miOptimize_RH_Max As Integer = 0
    Private Shared miOptimize_GF_Max As Integer = 0
    Private Shared miOptimize_DP_Max As Integer = 0
    Private Shared miOptimize_LDC_Safe_Min As Integer = 0
    Private Shared miOptimize_LBC_Safe_Min As Integer = 0
    Private Shared miOptimize_DC_Safe_Min As Integer = 0
    Private Shared miOptimize_RH_Safe_Min As Integer = 0
    Private Shared miOptimize_GF_Safe_Min As Integer = 0
    Private Shared miOptimize_DP_Safe_Min As Integer = 0
    Private Shared miOptimize_LDC_Safe_Max As Integer = 0
    Private Shared miOptimize_LBC_Safe_Max As Integer = 0
    Private Shared miOptimize_DC_Safe_Max As Integer = 0
    Private Shared miOptimize_RH_Safe_Max As Integer = 0
    Private Shared miOptimize_GF_Safe_Max As Integer = 0
    Private Shared miOptimize_DP_Safe_Max As Integer = 0
    ''' <summary>
    ''' The Mycotoxin fields are separate slots with no total kept. Mycotoxin_Aflatoxin_B1, B2, G1
    ''' and G2 are four values, so a caller that wants a combined figure must add them itself, for
    ''' example 3 + 1 + 0 + 2 = 6.
    ''' </summary>
    Private Shared miMycotoxin_Aflatoxin_B1 As Integer = 0
    Private Shared miMycotoxin_Aflatoxin_B2 As Integer = 0
    Private Shared miMycotoxin_Aflatoxin_G1 As Integer = 0
    Private Shared miMycotoxin_Aflatoxin_G2 As Integer = 0
    ''' <summary>
    ''' miMycotoxin_Vomitoxin and the two DON acetyl fields are three distinct values. Setting one
    ''' leaves the other two at what they held.
    ''' </summary>
    Private Shared miMycotoxin_Vomitoxin As Integer = 0
    Private Shared miMycotoxin_DON_3_Acetyl As Integer = 0
    Private Shared miMycotoxin_DON_15_Acetyl As Integer = 0
    Private Shared miMycotoxin_Zearalenone As Integer = 0
    Private Shared miMycotoxin_Ochratoxin As Integer = 0
    Private Shared miMycotoxin_T2 As Integer = 0
    Private Shared miMycotoxin_Fumonisin_B1 As Integer = 0
    Private Shared miMycotoxin_Fumonisin_B2 As Integer = 0
    Private Shared miMycotoxin_Fumonisin_B3 As Integer = 0
    Private Shared miMycotoxin_Mold As Integer = 0
    Private Shared miMycotoxin_Ergot As Integer = 0
    Private Shared miMycotoxin_Slaframine As Integer = 0
    Private Shared miMycotoxin_Patulin As Integer = 0
    Private Shared miMycotoxin_Citrinin As Integer = 0
    ''' <summary>
    ''' These later Rates fields are declared after the Mycotoxin run, although their properties
    ''' share the Rates_ prefix with the kd run. In this run the dNDF hour fields are 12, 30, 120
    ''' and 240; 72 is declared separately at the end.
    ''' </summary>
    Private Shared miRates_uNDF_For_CHO_C As Integer = 0
    Private Shared miRates_dNDF_12HR As Integer = 0
    Private Shared miRates_dNDF_30HR As Integer = 0
    Private Shared miRates_dNDF_120HR As Integer = 0
    Private Shared miRates_dNDF_240HR As Integer = 0
    ''' <summary>
    ''' miRates_Use_UN_Ross is an Integer like the others, so this class gives no special meaning to
    ''' 0 versus non-zero. Its value does not gate or alter miRates_RUN_Ross or miRates_IUN_Ross.
    ''' </summary>
    Private Shared miRates_Use_UN_Ross As Integer = 0
    Private Shared miRates_RUN_Ross As Integer = 0
    Private Shared miRates_IUN_Ross As Integer = 0
    Private Shared miRates_dNDF_72HR As Integer = 0
    ''' <summary>
    ''' By name this field belongs to the General group at the top, but it is declared here. Its
    ''' position does not change its initial 0 or how General_CP_NPN reads it.
    ''' </summary>
    Private Shared miGeneral_CP_NPN As Integer = 0
    ''' <summary>
    ''' The five additive fields declared here extend the Additive group. Their properties,
    ''' ADDITIVES_BMD through ADDITIVES_Ractopamine, come right after ADDITIVES_Zilpaterol.
    ''' </summary>
    Private Shared miAdditive_BMD As Integer = 0
    Private Shared miAdditive_Sulfamethazine As Integer = 0
    Private Shared miAdditive_Laidlomycin As Integer = 0
    Private Shared miAdditive_Poloxalene As Integer = 0
    Private Shared miAdditive_Ractopamine As Integer = 0
    ''' <summary>
    ''' These Vit fields extend the earlier Vit group. Their properties follow Vit_Natural_Vit_E and
    ''' behave exactly like the earlier ones.
    ''' </summary>
    Private Shared miVit_Menadione As Integer = 0
    Private Shared miVit_Vit_C As Integer = 0
    Private Shared miVit_Riboflavin As Integer = 0
    Private Shared miVit_PantothenicAcid As Integer = 0
    Private Shared miVit_Pyridoxine As Integer = 0
    Private Shared miVit_FolicAcid As Integer = 0
    Private Shared miVit_Vit_B12 As Integer = 0
    ''' <summary>
    ''' The second Optimize run covers LS, DS, GS, LG, DG and GG, with the same five values per code
    ''' as the first run. The fields are grouped by kind, but the properties below are grouped by
    ''' code, five consecutive properties per code.
    ''' </summary>
    Private Shared miOptimize_LS_default As Integer = 0
    Private Shared miOptimize_DS_default As Integer = 0
    Private Shared miOptimize_GS_default As Integer = 0
    Private Shared miOptimize_LG_default As Integer = 0
    Private Shared miOptimize_DG_default As Integer = 0
    Private Shared miOptimize_GG_default As Integer = 0
    Private Shared miOptimize_LS_Min As Integer = 0
    Private Shared miOptimize_DS_Min As Integer = 0
    Private Shared miOptimize_GS_Min As Integer = 0
    Private Shared miOptimize_LG_Min As Integer = 0
    Private Shared miOptimize_DG_Min As Integer = 0
    Private Shared miOptimize_GG_Min As Integer = 0
    Private Shared miOptimize_LS_Max As Integer = 0
    Private Shared miOptimize_DS_Max As Integer = 0
    Private Shared miOptimize_GS_Max As Integer = 0
    Private Shared miOptimize_LG_Max As Integer = 0
    Private Shared miOptimize_DG_Max As Integer = 0
    Private Shared miOptimize_GG_Max As Integer = 0
    Private Shared miOptimize_LS_Safe_Min As Integer = 0
    Private Shared miOptimize_DS_Safe_Min As Integer = 0
    Private Shared miOptimize_GS_Safe_Min As Integer = 0
    Private Shared miOptimize_LG_Safe_Min As Integer = 0
    Private Shared miOptimize_DG_Safe_Min As Integer = 0
    Private Shared miOptimize_GG_Safe_Min As Integer = 0
    Private Shared miOptimize_LS_Safe_Max As Integer = 0
    Private Shared miOptimize_DS_Safe_Max As Integer = 0
    Private Shared miOptimize_GS_Safe_Max As Integer = 0
    Private Shared miOptimize_LG_Safe_Max As Integer = 0
    Private Shared miOptimize_DG_Safe_Max As Integer = 0
    Private Shared miOptimize_GG_Safe_Max As Integer = 0
    ''' <summary>
    ''' The getter returns the current miGeneral_DM and the setter replaces it without checks, so
    ''' General_DM = -1 is stored and read back as -1. Every General_* property below follows the
    ''' same pattern on its own field.
    ''' </summary>
    Public Shared Property General_DM() As Integer
        Get
            ' This returns the stored value directly, with no lazy computation or caching, so two
            ' reads with no assignment in between give the same number.
            Return miGeneral_DM
        End Get
        Set(ByVal value As Integer)
            ' This is a single 32-bit store. The CLI makes aligned Int32 writes atomic, so a
            ' concurrent reader sees either the old value or the new one, never a mixture of their
            ' bits.
            miGeneral_DM = value
        End Set
    End Property
    ''' <summary>
    ''' General_Density is declared before General_Conc, although its field comes fourth. Property
    ''' order has no effect because no property reads another property's field.
    ''' </summary>
    Public Shared Property General_Density() As Integer
        Get
            Return miGeneral_Density
        End Get
        Set(ByVal value As Integer)
            miGeneral_Density = value
        End Set
    End Property
    ''' <summary>
    ''' General_Conc and General_Forage are stored apart, so nothing keeps them summing to any
    ''' total. Setting General_Conc = 60 leaves General_Forage unchanged.
    ''' </summary>
    Public Shared Property General_Conc() As Integer
        Get
            Return miGeneral_Conc
        End Get
        Set(ByVal value As Integer)
            miGeneral_Conc = value
        End Set
    End Property
    Public Shared Property General_Forage() As Integer
        Get
            Return miGeneral_Forage
        End Get
        Set(ByVal value As Integer)
            miGeneral_Forage = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the Integer exactly as given. A Long or Double above 2147483647 never
    ''' reaches it, because converting such a value to Integer throws OverflowException in the
    ''' caller first.
    ''' </summary>
    Public Shared Property General_NEl_3X() As Integer
        Get
            Return miGeneral_NEl_3X
        End Get
        Set(ByVal value As Integer)
            miGeneral_NEl_3X = value
        End Set
    End Property
    ''' <summary>
    ''' Reading before any assignment gives the initial 0, so a reader cannot tell a value that was
    ''' never set from one explicitly set to 0.
    ''' </summary>
    Public Shared Property General_Vegetable_Fat() As Integer
        Get
            Return miGeneral_Vegetable_Fat
        End Get
        Set(ByVal value As Integer)
            miGeneral_Vegetable_Fat = value
        End Set
    End Property
    Public Shared Property General_Animal_Protein() As Integer
        Get
            Return miGeneral_Animal_Protein
        End Get
        Set(ByVal value As Integer)
            miGeneral_Animal_Protein = value
        End Set
    End Property
    ''' <summary>
    ''' Each of the three Inputted properties wraps its own field. Assigning one does not derive,
    ''' reset or validate the other two.
    ''' </summary>
    Public Shared Property General_Inputted_NEg() As Integer
        Get
            Return miGeneral_Inputted_NEg
        End Get
        Set(ByVal value As Integer)
            miGeneral_Inputted_NEg = value
        End Set
    End Property
    Public Shared Property General_Inputted_NEm() As Integer
        Get
            Return miGeneral_Inputted_NEm
        End Get
        Set(ByVal value As Integer)
            miGeneral_Inputted_NEm = value
        End Set
    End Property
    Public Shared Property General_Inputted_TDN() As Integer
        Get
            Return miGeneral_Inputted_TDN
        End Get
        Set(ByVal value As Integer)
            miGeneral_Inputted_TDN = value
        End Set
    End Property
    Public Shared Property General_Salt() As Integer
        Get
            Return miGeneral_Salt
        End Get
        Set(ByVal value As Integer)
            miGeneral_Salt = value
        End Set
    End Property
    ''' <summary>
    ''' General_TSI holds whatever Integer was last assigned. No event or notification fires on
    ''' change, so readers must re-read to see a new value.
    ''' </summary>
    Public Shared Property General_TSI() As Integer
        Get
            Return miGeneral_TSI
        End Get
        Set(ByVal value As Integer)
            miGeneral_TSI = value
        End Set
    End Property
    Public Shared Property General_Gosypol() As Integer
        Get
            Return miGeneral_Gosypol
        End Get
        Set(ByVal value As Integer)
            miGeneral_Gosypol = value
        End Set
    End Property
    ''' <summary>
    ''' General_Urea and General_CP_NPN are separate slots. After General_Urea = 2, General_CP_NPN
    ''' keeps its previous value.
    ''' </summary>
    Public Shared Property General_Urea() As Integer
        Get
            Return miGeneral_Urea
        End Get
        Set(ByVal value As Integer)
            miGeneral_Urea = value
        End Set
    End Property
    ''' <summary>
    ''' General_CP_NPN sits right after General_Urea in the property list, although its field is
    ''' declared near the end of the field list. It reads and writes miGeneral_CP_NPN only.
    ''' </summary>
    Public Shared Property General_CP_NPN() As Integer
        Get
            Return miGeneral_CP_NPN
        End Get
        Set(ByVal value As Integer)
            miGeneral_CP_NPN = value
        End Set
    End Property
    ''' <summary>
    ''' General_UNDF and General_DNDF_X are independent of Rates_uNDF_For_CHO_C and the Rates_dNDF_*
    ''' properties further down; each has its own field.
    ''' </summary>
    Public Shared Property General_UNDF() As Integer
        Get
            Return miGeneral_UNDF
        End Get
        Set(ByVal value As Integer)
            miGeneral_UNDF = value
        End Set
    End Property
    Public Shared Property General_DNDF_X() As Integer
        Get
            Return miGeneral_DNDF_X
        End Get
        Set(ByVal value As Integer)
            miGeneral_DNDF_X = value
        End Set
    End Property
    ''' <summary>
    ''' Only a whole number can be held here. A caller with 30.5 ends up storing 30, and one with
    ''' 31.5 stores 32, because VB's Integer conversion rounds halves to even.
    ''' </summary>
    Public Shared Property General_dNDF_In_Vitro_Hours() As Integer
        Get
            Return miGeneral_dNDF_In_Vitro_Hours
        End Get
        Set(ByVal value As Integer)
            miGeneral_dNDF_In_Vitro_Hours = value
        End Set
    End Property
    Public Shared Property General_dStarch2() As Integer
        Get
            Return miGeneral_dStarch2
        End Get
        Set(ByVal value As Integer)
            miGeneral_dStarch2 = value
        End Set
    End Property
    Public Shared Property General_dStarch7() As Integer
        Get
            Return miGeneral_dStarch7
        End Get
        Set(ByVal value As Integer)
            miGeneral_dStarch7 = value
        End Set
    End Property
    ''' <summary>
    ''' General_Calibrate_Starch and General_Calibrate_Fiber are plain stored integers. Nothing in
    ''' this class applies them to the dStarch or dNDF values.
    ''' </summary>
    Public Shared Property General_Calibrate_Starch() As Integer
        Get
            Return miGeneral_Calibrate_Starch
        End Get
        Set(ByVal value As Integer)
            miGeneral_Calibrate_Starch = value
        End Set
    End Property
    Public Shared Property General_Calibrate_Fiber() As Integer
        Get
            Return miGeneral_Calibrate_Fiber
        End Get
        Set(ByVal value As Integer)
            miGeneral_Calibrate_Fiber = value
        End Set
    End Property
    ''' <summary>
    ''' General_GPN and General_FPN are two separate slots with no relation enforced between them.
    ''' </summary>
    Public Shared Property General_GPN() As Integer
        Get
            Return miGeneral_GPN
        End Get
        Set(ByVal value As Integer)
            miGeneral_GPN = value
        End Set
    End Property
    Public Shared Property General_FPN() As Integer
        Get
            Return miGeneral_FPN
        End Get
        Set(ByVal value As Integer)
            miGeneral_FPN = value
        End Set
    End Property
    ''' <summary>
    ''' None of the Protine_* values is computed from the others. This class does not keep SP, NH3,
    ''' ADIP or RUP within CP.
    ''' </summary>
    Public Shared Property Protine_CP() As Integer
        Get
            Return miProtine_CP
        End Get
        Set(ByVal value As Integer)
            miProtine_CP = value
        End Set
    End Property
    Public Shared Property Protine_SP() As Integer
        Get
            Return miProtine_SP
        End Get
        Set(ByVal value As Integer)
            miProtine_SP = value
        End Set
    End Property
    Public Shared Property Protine_NH3() As Integer
        Get
            Return miProtine_NH3
        End Get
        Set(ByVal value As Integer)
            miProtine_NH3 = value
        End Set
    End Property
    Public Shared Property Protine_ADIP() As Integer
        Get
            Return miProtine_ADIP
        End Get
        Set(ByVal value As Integer)
            miProtine_ADIP = value
        End Set
    End Property
    ''' <summary>
    ''' Callers must write Protine_NDIPCP. No property named Protine_NDIP_CP exists, only the field.
    ''' </summary>
    Public Shared Property Protine_NDIPCP() As Integer
        Get
            Return miProtine_NDIP_CP
        End Get
        Set(ByVal value As Integer)
            miProtine_NDIP_CP = value
        End Set
    End Property
    Public Shared Property Protine_RUP() As Integer
        Get
            Return miProtine_RUP
        End Get
        Set(ByVal value As Integer)
            miProtine_RUP = value
        End Set
    End Property
    ''' <summary>
    ''' CHO_ADF and CHO_NDF are stored separately. An ADF larger than NDF, say 40 against 30, is
    ''' accepted because no relation between them is checked.
    ''' </summary>
    Public Shared Property CHO_ADF() As Integer
        Get
            Return miCHO_ADF
        End Get
        Set(ByVal value As Integer)
            miCHO_ADF = value
        End Set
    End Property
    Public Shared Property CHO_NDF() As Integer
        Get
            Return miCHO_NDF
        End Get
        Set(ByVal value As Integer)
            miCHO_NDF = value
        End Set
    End Property
    ''' <summary>
    ''' CHO_NFC is not derived from the other CHO values here. A caller that wants it to match a
    ''' computed difference must work out the value and assign it.
    ''' </summary>
    Public Shared Property CHO_NFC() As Integer
        Get
            Return miCHO_NFC
        End Get
        Set(ByVal value As Integer)
            miCHO_NFC = value
        End Set
    End Property
    Public Shared Property CHO_peNDF() As Integer
        Get
            Return miCHO_peNDF
        End Get
        Set(ByVal value As Integer)
            miCHO_peNDF = value
        End Set
    End Property
    Public Shared Property CHO_Lignin_DM() As Integer
        Get
            Return miCHO_Lignin_DM
        End Get
        Set(ByVal value As Integer)
            miCHO_Lignin_DM = value
        End Set
    End Property
    Public Shared Property CHO_ASH() As Integer
        Get
            Return miCHO_ASH
        End Get
        Set(ByVal value As Integer)
            miCHO_ASH = value
        End Set
    End Property
    ''' <summary>
    ''' Acetic, Propionic, Butyric, Lactic and Other_OAs are separate stored values, and nothing
    ''' here sums or normalises them.
    ''' </summary>
    Public Shared Property CHO_Acetic() As Integer
        Get
            Return miCHO_Acetic
        End Get
        Set(ByVal value As Integer)
            miCHO_Acetic = value
        End Set
    End Property
    Public Shared Property CHO_Propionic() As Integer
        Get
            Return miCHO_Propionic
        End Get
        Set(ByVal value As Integer)
            miCHO_Propionic = value
        End Set
    End Property
    Public Shared Property CHO_Butyric() As Integer
        Get
            Return miCHO_Butyric
        End Get
        Set(ByVal value As Integer)
            miCHO_Butyric = value
        End Set
    End Property
    Public Shared Property CHO_Lactic() As Integer
        Get
            Return miCHO_Lactic
        End Get
        Set(ByVal value As Integer)
            miCHO_Lactic = value
        End Set
    End Property
    Public Shared Property CHO_Other_OAs() As Integer
        Get
            Return miCHO_Other_OAs
        End Get
        Set(ByVal value As Integer)
            miCHO_Other_OAs = value
        End Set
    End Property
    ''' <summary>
    ''' CHO_Sugar, CHO_Starch and CHO_Soluble_Fiber are independent of each other and of CHO_NFC.
    ''' Raising one does not lower another.
    ''' </summary>
    Public Shared Property CHO_Sugar() As Integer
        Get
            Return miCHO_Sugar
        End Get
        Set(ByVal value As Integer)
            miCHO_Sugar = value
        End Set
    End Property
    Public Shared Property CHO_Starch() As Integer
        Get
            Return miCHO_Starch
        End Get
        Set(ByVal value As Integer)
            miCHO_Starch = value
        End Set
    End Property
    Public Shared Property CHO_Soluble_Fiber() As Integer
        Get
            Return miCHO_Soluble_Fiber
        End Get
        Set(ByVal value As Integer)
            miCHO_Soluble_Fiber = value
        End Set
    End Property
    ''' <summary>
    ''' FAT_EE does not bound the fatty-acid properties below. Setting FAT_EE = 5 and FAT_C16_0 = 9
    ''' stores both unchanged.
    ''' </summary>
    Public Shared Property FAT_EE() As Integer
        Get
            Return miFAT_EE
        End Get
        Set(ByVal value As Integer)
            miFAT_EE = value
        End Set
    End Property
    Public Shared Property FAT_TFA_EE() As Integer
        Get
            Return miFAT_TFA_EE
        End Get
        Set(ByVal value As Integer)
            miFAT_TFA_EE = value
        End Set
    End Property
    Public Shared Property FAT_TFA_DM() As Integer
        Get
            Return miFAT_TFA_DM
        End Get
        Set(ByVal value As Integer)
            miFAT_TFA_DM = value
        End Set
    End Property
    Public Shared Property FAT_Glycerol() As Integer
        Get
            Return miFAT_Glycerol
        End Get
        Set(ByVal value As Integer)
            miFAT_Glycerol = value
        End Set
    End Property
    ''' <summary>
    ''' Each FAT_Cxx property maps to the FAT field with the same suffix. The IDFA_ properties with
    ''' those suffixes use different fields, so FAT_C16_0 and IDFA_C16_0 hold independent values.
    ''' </summary>
    Public Shared Property FAT_C12_0() As Integer
        Get
            Return miFAT_C12_0
        End Get
        Set(ByVal value As Integer)
            miFAT_C12_0 = value
        End Set
    End Property
    Public Shared Property FAT_C14_0() As Integer
        Get
            Return miFAT_C14_0
        End Get
        Set(ByVal value As Integer)
            miFAT_C14_0 = value
        End Set
    End Property
    Public Shared Property FAT_C16_0() As Integer
        Get
            Return miFAT_C16_0
        End Get
        Set(ByVal value As Integer)
            miFAT_C16_0 = value
        End Set
    End Property
    Public Shared Property FAT_C16_1() As Integer
        Get
            Return miFAT_C16_1
        End Get
        Set(ByVal value As Integer)
            miFAT_C16_1 = value
        End Set
    End Property
    Public Shared Property FAT_C18_0() As Integer
        Get
            Return miFAT_C18_0
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_0 = value
        End Set
    End Property
    ''' <summary>
    ''' The Trans and Cis values for C18_1 are distinct slots, and neither property writes the
    ''' other.
    ''' </summary>
    Public Shared Property FAT_C18_1_Trans() As Integer
        Get
            Return miFAT_C18_1_Trans
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_1_Trans = value
        End Set
    End Property
    Public Shared Property FAT_C18_1_Cis() As Integer
        Get
            Return miFAT_C18_1_Cis
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_1_Cis = value
        End Set
    End Property
    Public Shared Property FAT_C18_2() As Integer
        Get
            Return miFAT_C18_2
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_2 = value
        End Set
    End Property
    Public Shared Property FAT_C18_3() As Integer
        Get
            Return miFAT_C18_3
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_3 = value
        End Set
    End Property
    Public Shared Property FAT_Other_Lipid() As Integer
        Get
            Return miFAT_Other_Lipid
        End Get
        Set(ByVal value As Integer)
            miFAT_Other_Lipid = value
        End Set
    End Property
    ''' <summary>
    ''' FAT_DHA, FAT_EPA, FAT_C18_4 and FAT_DPA are separate from IDFA_DHA_ID, IDFA_EPA_ID,
    ''' IDFA_C18_4_ID and IDFA_DPA_ID.
    ''' </summary>
    Public Shared Property FAT_DHA() As Integer
        Get
            Return miFAT_DHA
        End Get
        Set(ByVal value As Integer)
            miFAT_DHA = value
        End Set
    End Property
    Public Shared Property FAT_EPA() As Integer
        Get
            Return miFAT_EPA
        End Get
        Set(ByVal value As Integer)
            miFAT_EPA = value
        End Set
    End Property
    Public Shared Property FAT_C18_4() As Integer
        Get
            Return miFAT_C18_4
        End Get
        Set(ByVal value As Integer)
            miFAT_C18_4 = value
        End Set
    End Property
    Public Shared Property FAT_DPA() As Integer
        Get
            Return miFAT_DPA
        End Get
        Set(ByVal value As Integer)
            miFAT_DPA = value
        End Set
    End Property
    Public Shared Property AA_MET() As Integer
        Get
            Return miAA_MET
        End Get
        Set(ByVal value As Integer)
            miAA_MET = value
        End Set
    End Property
    Public Shared Property AA_LYS() As Integer
        Get
            Return miAA_LYS
        End Get
        Set(ByVal value As Integer)
            miAA_LYS = value
        End Set
    End Property
    Public Shared Property AA_ARG() As Integer
        Get
            Return miAA_ARG
        End Get
        Set(ByVal value As Integer)
            miAA_ARG = value
        End Set
    End Property
    Public Shared Property AA_THR() As Integer
        Get
            Return miAA_THR
        End Get
        Set(ByVal value As Integer)
            miAA_THR = value
        End Set
    End Property
    ''' <summary>
    ''' AA_LEU reads miAA_LEU, not miAA_Leucine; AA_Leucine below is the other slot.
    ''' </summary>
    Public Shared Property AA_LEU() As Integer
        Get
            Return miAA_LEU
        End Get
        Set(ByVal value As Integer)
            miAA_LEU = value
        End Set
    End Property
    Public Shared Property AA_ILE() As Integer
        Get
            Return miAA_ILE
        End Get
        Set(ByVal value As Integer)
            miAA_ILE = value
        End Set
    End Property
    Public Shared Property AA_VAL() As Integer
        Get
            Return miAA_VAL
        End Get
        Set(ByVal value As Integer)
            miAA_VAL = value
        End Set
    End Property
    Public Shared Property AA_HIS() As Integer
        Get
            Return miAA_HIS
        End Get
        Set(ByVal value As Integer)
            miAA_HIS = value
        End Set
    End Property
    Public Shared Property AA_PHE() As Integer
        Get
            Return miAA_PHE
        End Get
        Set(ByVal value As Integer)
            miAA_PHE = value
        End Set
    End Property
    Public Shared Property AA_TRP() As Integer
        Get
            Return miAA_TRP
        End Get
        Set(ByVal value As Integer)
            miAA_TRP = value
        End Set
    End Property
    ''' <summary>
    ''' AA_Leucine is backed by miAA_Leucine, separate from AA_LEU. If only AA_LEU has been set,
    ''' reading AA_Leucine returns its own older value, 0 if it was never assigned.
    ''' </summary>
    Public Shared Property AA_Leucine() As Integer
        Get
            Return miAA_Leucine
        End Get
        Set(ByVal value As Integer)
            miAA_Leucine = value
        End Set
    End Property
    ''' <summary>
    ''' AA_Isoleucine is kept apart from AA_ILE in the same way; assigning one leaves the other
    ''' untouched.
    ''' </summary>
    Public Shared Property AA_Isoleucine() As Integer
        Get
            Return miAA_Isoleucine
        End Get
        Set(ByVal value As Integer)
            miAA_Isoleucine = value
        End Set
    End Property

    ''' <summary>
    ''' AA_Valine is kept apart from AA_VAL in the same way; assigning one leaves the other
    ''' untouched.
    ''' </summary>
    Public Shared Property AA_Valine() As Integer
        Get
            Return miAA_Valine
        End Get
        Set(ByVal value As Integer)
            miAA_Valine = value
        End Set
    End Property
    ''' <summary>
    ''' Mineral_Calcium is independent of BioAvails_Ca further down. Setting one leaves the other at
    ''' its prior value.
    ''' </summary>
    Public Shared Property Mineral_Calcium() As Integer
        Get
            Return miMineral_Calcium
        End Get
        Set(ByVal value As Integer)
            miMineral_Calcium = value
        End Set
    End Property
    ''' <summary>
    ''' Mineral_Phosphorus reads and writes miMineral_Phosphors. The spelling difference matters
    ''' only when searching the source, since callers use the property name.
    ''' </summary>
    Public Shared Property Mineral_Phosphorus() As Integer
        Get
            Return miMineral_Phosphors
        End Get
        Set(ByVal value As Integer)
            miMineral_Phosphors = value
        End Set
    End Property
    Public Shared Property Mineral_Magnesium() As Integer
        Get
            Return miMineral_Magnesium
        End Get
        Set(ByVal value As Integer)
            miMineral_Magnesium = value
        End Set
    End Property
    Public Shared Property Mineral_Potassium() As Integer
        Get
            Return miMineral_Potassium
        End Get
        Set(ByVal value As Integer)
            miMineral_Potassium = value
        End Set
    End Property
    Public Shared Property Mineral_Sulfur() As Integer
        Get
            Return miMineral_Sulfur
        End Get
        Set(ByVal value As Integer)
            miMineral_Sulfur = value
        End Set
    End Property
    Public Shared Property Mineral_Sodium() As Integer
        Get
            Return miMineral_Sodium
        End Get
        Set(ByVal value As Integer)
            miMineral_Sodium = value
        End Set
    End Property
    Public Shared Property Mineral_Chlorine() As Integer
        Get
            Return miMineral_Chlorine
        End Get
        Set(ByVal value As Integer)
            miMineral_Chlorine = value
        End Set
    End Property
    Public Shared Property Mineral_Iron() As Integer
        Get
            Return miMineral_Iron
        End Get
        Set(ByVal value As Integer)
            miMineral_Iron = value
        End Set
    End Property
    Public Shared Property Mineral_Zinc() As Integer
        Get
            Return miMineral_Zinc
        End Get
        Set(ByVal value As Integer)
            miMineral_Zinc = value
        End Set
    End Property
    Public Shared Property Mineral_Copper() As Integer
        Get
            Return miMineral_Copper
        End Get
        Set(ByVal value As Integer)
            miMineral_Copper = value
        End Set
    End Property
    Public Shared Property Mineral_Manganese() As Integer
        Get
            Return miMineral_Manganese
        End Get
        Set(ByVal value As Integer)
            miMineral_Manganese = value
        End Set
    End Property
    Public Shared Property Mineral_Selenium() As Integer
        Get
            Return miMineral_Selenium
        End Get
        Set(ByVal value As Integer)
            miMineral_Selenium = value
        End Set
    End Property
    ''' <summary>
    ''' Mineral_Cobolt is the spelling callers must use. BioAvails_CO and Vit_Organic_Cobalt hold
    ''' their own separate values.
    ''' </summary>
    Public Shared Property Mineral_Cobolt() As Integer
        Get
            Return miMineral_Cobolt
        End Get
        Set(ByVal value As Integer)
            miMineral_Cobolt = value
        End Set
    End Property
    Public Shared Property Mineral_Iodine() As Integer
        Get
            Return miMineral_Iodine
        End Get
        Set(ByVal value As Integer)
            miMineral_Iodine = value
        End Set
    End Property
    ''' <summary>
    ''' Mineral_P_avail is a stored value, not computed from Mineral_Phosphorus or BioAvails_P.
    ''' </summary>
    Public Shared Property Mineral_P_avail() As Integer
        Get
            Return miMineral_P_avail
        End Get
        Set(ByVal value As Integer)
            miMineral_P_avail = value
        End Set
    End Property
    ''' <summary>
    ''' Mineral_Organic_Fe is the only Organic_ entry under the Mineral prefix; the other Organic_
    ''' entries are Vit_ properties.
    ''' </summary>
    Public Shared Property Mineral_Organic_Fe() As Integer
        Get
            Return miMineral_Organic_Fe
        End Get
        Set(ByVal value As Integer)
            miMineral_Organic_Fe = value
        End Set
    End Property
    Public Shared Property Mineral_Molybdenum() As Integer
        Get
            Return miMineral_Molybdenum
        End Get
        Set(ByVal value As Integer)
            miMineral_Molybdenum = value
        End Set
    End Property
    ''' <summary>
    ''' Vit_Vitamin_A is separate from BioAvails_VIT_A, and D and E are kept apart the same way. A
    ''' value set on the Vit side is not seen through BioAvails.
    ''' </summary>
    Public Shared Property Vit_Vitamin_A() As Integer
        Get
            Return miVit_Vitamin_A
        End Get
        Set(ByVal value As Integer)
            miVit_Vitamin_A = value
        End Set
    End Property
    Public Shared Property Vit_Vitamin_D() As Integer
        Get
            Return miVit_Vitamin_D
        End Get
        Set(ByVal value As Integer)
            miVit_Vitamin_D = value
        End Set
    End Property
    ''' <summary>
    ''' Vit_Vitamin_E does not read or update miVit_Natural_Vit_E; the two E properties are set
    ''' independently.
    ''' </summary>
    Public Shared Property Vit_Vitamin_E() As Integer
        Get
            Return miVit_Vitamin_E
        End Get
        Set(ByVal value As Integer)
            miVit_Vitamin_E = value
        End Set
    End Property
    Public Shared Property Vit_Niacin() As Integer
        Get
            Return miVit_Niacin
        End Get
        Set(ByVal value As Integer)
            miVit_Niacin = value
        End Set
    End Property
    Public Shared Property Vit_Biotin() As Integer
        Get
            Return miVit_Biotin
        End Get
        Set(ByVal value As Integer)
            miVit_Biotin = value
        End Set
    End Property
    Public Shared Property Vit_Choline() As Integer
        Get
            Return miVit_Choline
        End Get
        Set(ByVal value As Integer)
            miVit_Choline = value
        End Set
    End Property
    ''' <summary>
    ''' Vit_Chromium and Vit_Organic_Chromium are two separate slots.
    ''' </summary>
    Public Shared Property Vit_Chromium() As Integer
        Get
            Return miVit_Chromium
        End Get
        Set(ByVal value As Integer)
            miVit_Chromium = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Chromium() As Integer
        Get
            Return miVit_Organic_Chromium
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Chromium = value
        End Set
    End Property
    ''' <summary>
    ''' The Vit_Organic_ properties are declared in the order Chromium, Copper, Manganese, Selenium,
    ''' Cobalt, Zinc. In the field list Zinc comes before Copper, and no behaviour depends on either
    ''' order.
    ''' </summary>
    Public Shared Property Vit_Organic_Copper() As Integer
        Get
            Return miVit_Organic_Copper
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Copper = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Manganese() As Integer
        Get
            Return miVit_Organic_Manganese
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Manganese = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Selenium() As Integer
        Get
            Return miVit_Organic_Selenium
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Selenium = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Cobalt() As Integer
        Get
            Return miVit_Organic_Cobalt
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Cobalt = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Zinc() As Integer
        Get
            Return miVit_Organic_Zinc
        End Get
        Set(ByVal value As Integer)
            miVit_Organic_Zinc = value
        End Set
    End Property
    Public Shared Property Vit_Carotene() As Integer
        Get
            Return miVit_Carotene
        End Get
        Set(ByVal value As Integer)
            miVit_Carotene = value
        End Set
    End Property
    Public Shared Property Vit_Beta_Carotene() As Integer
        Get
            Return miVit_Beta_Carotene
        End Get
        Set(ByVal value As Integer)
            miVit_Beta_Carotene = value
        End Set
    End Property
    Public Shared Property Vit_Thiamine() As Integer
        Get
            Return miVit_Thiamine
        End Get
        Set(ByVal value As Integer)
            miVit_Thiamine = value
        End Set
    End Property
    Public Shared Property Vit_Natural_Vit_E() As Integer
        Get
            Return miVit_Natural_Vit_E
        End Get
        Set(ByVal value As Integer)
            miVit_Natural_Vit_E = value
        End Set
    End Property
    ''' <summary>
    ''' The later Vit properties, from Vit_Menadione to Vit_Vit_B12, start at 0 and are read and
    ''' overwritten the same way as the earlier ones.
    ''' </summary>
    Public Shared Property Vit_Menadione() As Integer
        Get
            Return miVit_Menadione
        End Get
        Set(ByVal value As Integer)
            miVit_Menadione = value
        End Set
    End Property
    Public Shared Property Vit_Vit_C() As Integer
        Get
            Return miVit_Vit_C
        End Get
        Set(ByVal value As Integer)
            miVit_Vit_C = value
        End Set
    End Property
    Public Shared Property Vit_Riboflavin() As Integer
        Get
            Return miVit_Riboflavin
        End Get
        Set(ByVal value As Integer)
            miVit_Riboflavin = value
        End Set
    End Property
    Public Shared Property Vit_PantothenicAcid() As Integer
        Get
            Return miVit_PantothenicAcid
        End Get
        Set(ByVal value As Integer)
            miVit_PantothenicAcid = value
        End Set
    End Property
    Public Shared Property Vit_Pyridoxine() As Integer
        Get
            Return miVit_Pyridoxine
        End Get
        Set(ByVal value As Integer)
            miVit_Pyridoxine = value
        End Set
    End Property
    Public Shared Property Vit_FolicAcid() As Integer
        Get
            Return miVit_FolicAcid
        End Get
        Set(ByVal value As Integer)
            miVit_FolicAcid = value
        End Set
    End Property
    Public Shared Property Vit_Vit_B12() As Integer
        Get
            Return miVit_Vit_B12
        End Get
        Set(ByVal value As Integer)
            miVit_Vit_B12 = value
        End Set
    End Property
    ''' <summary>
    ''' Each kd property is an Integer, so a rate with a fractional part cannot be stored as it is.
    ''' A caller must scale or round it first, and VB's conversion sends 0.5 to 0 and 1.5 to 2.
    ''' </summary>
    Public Shared Property Rates_CHO_A1_kd() As Integer
        Get
            Return miRates_CHO_A1_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_A1_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_A2_kd() As Integer
        Get
            Return miRates_CHO_A2_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_A2_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_A3_kd() As Integer
        Get
            Return miRates_CHO_A3_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_A3_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_A4_kd() As Integer
        Get
            Return miRates_CHO_A4_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_A4_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_B1_kd() As Integer
        Get
            Return miRates_CHO_B1_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_B1_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_B2_kd() As Integer
        Get
            Return miRates_CHO_B2_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_B2_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_B3_kd() As Integer
        Get
            Return miRates_CHO_B3_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_B3_kd = value
        End Set
    End Property
    Public Shared Property Rates_CHO_C_kd() As Integer
        Get
            Return miRates_CHO_C_kd
        End Get
        Set(ByVal value As Integer)
            miRates_CHO_C_kd = value
        End Set
    End Property
    ''' <summary>
    ''' This property is named PRT for callers while its field uses PROT. The PRT/PROT split runs
    ''' through all five protein kd properties.
    ''' </summary>
    Public Shared Property Rates_PRT_A_kd() As Integer
        Get
            Return miRates_PROT_A_kd
        End Get
        Set(ByVal value As Integer)
            miRates_PROT_A_kd = value
        End Set
    End Property
    Public Shared Property Rates_PRT_B1_kd() As Integer
        Get
            Return miRates_PROT_B1_kd
        End Get
        Set(ByVal value As Integer)
            miRates_PROT_B1_kd = value
        End Set
    End Property
    Public Shared Property Rates_PRT_B2_kd() As Integer
        Get
            Return miRates_PROT_B2_kd
        End Get
        Set(ByVal value As Integer)
            miRates_PROT_B2_kd = value
        End Set
    End Property
    Public Shared Property Rates_PRT_B3_kd() As Integer
        Get
            Return miRates_PROT_B3_kd
        End Get
        Set(ByVal value As Integer)
            miRates_PROT_B3_kd = value
        End Set
    End Property
    Public Shared Property Rates_PRT_C_kd() As Integer
        Get
            Return miRates_PROT_C_kd
        End Get
        Set(ByVal value As Integer)
            miRates_PROT_C_kd = value
        End Set
    End Property
    ''' <summary>
    ''' IDS_CHO_A1_ID holds its own value, whatever Rates_CHO_A1_kd holds.
    ''' </summary>
    Public Shared Property IDS_CHO_A1_ID() As Integer
        Get
            Return miIDS_CHO_A1_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_A1_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_A2_ID() As Integer
        Get
            Return miIDS_CHO_A2_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_A2_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_A3_ID() As Integer
        Get
            Return miIDS_CHO_A3_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_A3_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_A4_ID() As Integer
        Get
            Return miIDS_CHO_A4_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_A4_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_B1_ID() As Integer
        Get
            Return miIDS_CHO_B1_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_B1_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_B2_ID() As Integer
        Get
            Return miIDS_CHO_B2_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_B2_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_B3_ID() As Integer
        Get
            Return miIDS_CHO_B3_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_B3_ID = value
        End Set
    End Property
    Public Shared Property IDS_CHO_C_ID() As Integer
        Get
            Return miIDS_CHO_C_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_CHO_C_ID = value
        End Set
    End Property
    ''' <summary>
    ''' The IDS protein properties use the PRT spelling, as the kd ones do, while their fields say
    ''' PROT.
    ''' </summary>
    Public Shared Property IDS_PRT_A_ID() As Integer
        Get
            Return miIDS_PROT_A_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_PROT_A_ID = value
        End Set
    End Property
    Public Shared Property IDS_PRT_B1_ID() As Integer
        Get
            Return miIDS_PROT_B1_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_PROT_B1_ID = value
        End Set
    End Property
    Public Shared Property IDS_PRT_B2_ID() As Integer
        Get
            Return miIDS_PROT_B2_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_PROT_B2_ID = value
        End Set
    End Property
    Public Shared Property IDS_PRT_B3_ID() As Integer
        Get
            Return miIDS_PROT_B3_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_PROT_B3_ID = value
        End Set
    End Property
    Public Shared Property IDS_PRT_C_ID() As Integer
        Get
            Return miIDS_PROT_C_ID
        End Get
        Set(ByVal value As Integer)
            miIDS_PROT_C_ID = value
        End Set
    End Property
    ''' <summary>
    ''' IDFA_FAT reads miIDFAT_Fat_ID without the field's _ID suffix. Most IDFA_ names also lack the
    ''' suffix, while IDFA_OtherLipid_ID and the C18_4, DHA, EPA and DPA properties keep it.
    ''' </summary>
    Public Shared Property IDFA_FAT() As Integer
        Get
            Return miIDFAT_Fat_ID
        End Get
        Set(ByVal value As Integer)
            miIDFAT_Fat_ID = value
        End Set
    End Property
    Public Shared Property IDFA_C12_0() As Integer
        Get
            Return miIDFAT_C12_0
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C12_0 = value
        End Set
    End Property
    Public Shared Property IDFA_C14_0() As Integer
        Get
            Return miIDFAT_C14_0
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C14_0 = value
        End Set
    End Property
    Public Shared Property IDFA_C16_0() As Integer
        Get
            Return miIDFAT_C16_0
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C16_0 = value
        End Set
    End Property
    Public Shared Property IDFA_C16_1() As Integer
        Get
            Return miIDFAT_C16_1
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C16_1 = value
        End Set
    End Property
    Public Shared Property IDFA_C18_0() As Integer
        Get
            Return miIDFAT_C18_0
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_0 = value
        End Set
    End Property
    Public Shared Property IDFA_C18_1_Trans() As Integer
        Get
            Return miIDFAT_C18_1_Trans
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_1_Trans = value
        End Set
    End Property
    Public Shared Property IDFA_C18_1_Cis() As Integer
        Get
            Return miIDFAT_C18_1_Cis
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_1_Cis = value
        End Set
    End Property
    Public Shared Property IDFA_C18_2() As Integer
        Get
            Return miIDFAT_C18_2
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_2 = value
        End Set
    End Property
    Public Shared Property IDFA_C18_3() As Integer
        Get
            Return miIDFAT_C18_3
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_3 = value
        End Set
    End Property
    ''' <summary>
    ''' IDFA_OtherLipid_ID is backed by miIDFAT_Other_Lipid, which has no _ID suffix and keeps the
    ''' underscore the property name drops.
    ''' </summary>
    Public Shared Property IDFA_OtherLipid_ID() As Integer
        Get
            Return miIDFAT_Other_Lipid
        End Get
        Set(ByVal value As Integer)
            miIDFAT_Other_Lipid = value
        End Set
    End Property
    ''' <summary>
    ''' The setter receives an already converted Integer, so any rounding of a fractional rate has
    ''' happened in the caller before this code runs.
    ''' </summary>
    Public Shared Property IDFA_Lipolysis_Rate() As Integer
        Get
            Return miIDFAT_Lipolysis_Rate
        End Get
        Set(ByVal value As Integer)
            miIDFAT_Lipolysis_Rate = value
        End Set
    End Property
    Public Shared Property IDFA_Adj_Factor() As Integer
        Get
            Return miIDFAT_Adj_Factor
        End Get
        Set(ByVal value As Integer)
            miIDFAT_Adj_Factor = value
        End Set
    End Property
    ''' <summary>
    ''' IDFA_Ash is separate from CHO_ASH; the two never share a value through this class.
    ''' </summary>
    Public Shared Property IDFA_Ash() As Integer
        Get
            Return miIDFAT_Ash
        End Get
        Set(ByVal value As Integer)
            miIDFAT_Ash = value
        End Set
    End Property
    Public Shared Property IDFA_C18_4_ID() As Integer
        Get
            Return miIDFAT_C18_4_ID
        End Get
        Set(ByVal value As Integer)
            miIDFAT_C18_4_ID = value
        End Set
    End Property
    Public Shared Property IDFA_DHA_ID() As Integer
        Get
            Return miIDFAT_DHA_ID
        End Get
        Set(ByVal value As Integer)
            miIDFAT_DHA_ID = value
        End Set
    End Property
    Public Shared Property IDFA_EPA_ID() As Integer
        Get
            Return miIDFAT_EPA_ID
        End Get
        Set(ByVal value As Integer)
            miIDFAT_EPA_ID = value
        End Set
    End Property
    Public Shared Property IDFA_DPA_ID() As Integer
        Get
            Return miIDFAT_DPA_ID
        End Get
        Set(ByVal value As Integer)
            miIDFAT_DPA_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Like every ADDITIVES_ property, ADDITIVES_Monensin has no on/off state apart from its
    ''' number. Zero and never-set look the same to a reader.
    ''' </summary>
    Public Shared Property ADDITIVES_Monensin() As Integer
        Get
            Return miAdditive_Monensin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Monensin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Lasalocid() As Integer
        Get
            Return miAdditive_Lasalocid
        End Get
        Set(ByVal value As Integer)
            miAdditive_Lasalocid = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Decoquinate() As Integer
        Get
            Return miAdditive_Decoquinate
        End Get
        Set(ByVal value As Integer)
            miAdditive_Decoquinate = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Yeast() As Integer
        Get
            Return miAdditive_Yeast
        End Get
        Set(ByVal value As Integer)
            miAdditive_Yeast = value
        End Set
    End Property
    ''' <summary>
    ''' ADDITIVES_Beta_Agonist, ADDITIVES_Zilpaterol and ADDITIVES_Ractopamine are three independent
    ''' slots, and no property here links them.
    ''' </summary>
    Public Shared Property ADDITIVES_Beta_Agonist() As Integer
        Get
            Return miAdditive_Beta_Agonist
        End Get
        Set(ByVal value As Integer)
            miAdditive_Beta_Agonist = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Virginiamycin() As Integer
        Get
            Return miAdditive_Virginiamycin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Virginiamycin = value
        End Set
    End Property
    ''' <summary>
    ''' ADDITIVES_Aureomycin and ADDITIVES_Chlortetracycline read different fields, so assigning one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Shared Property ADDITIVES_Aureomycin() As Integer
        Get
            Return miAdditive_Aureomycin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Aureomycin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Chlortetracycline() As Integer
        Get
            Return miAdditive_Chlortetracycline
        End Get
        Set(ByVal value As Integer)
            miAdditive_Chlortetracycline = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Oxytetracycline() As Integer
        Get
            Return miAdditive_Oxytetracycline
        End Get
        Set(ByVal value As Integer)
            miAdditive_Oxytetracycline = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Salinomycin() As Integer
        Get
            Return miAdditive_Salinomycin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Salinomycin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Zinc_Bacitracin() As Integer
        Get
            Return miAdditive_Zinc_Bacitracin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Zinc_Bacitracin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Enzymes() As Integer
        Get
            Return miAdditive_Enzymes
        End Get
        Set(ByVal value As Integer)
            miAdditive_Enzymes = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Toxin_Binders() As Integer
        Get
            Return miAdditive_Toxin_Binders
        End Get
        Set(ByVal value As Integer)
            miAdditive_Toxin_Binders = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Flavor() As Integer
        Get
            Return miAdditive_Flavor
        End Get
        Set(ByVal value As Integer)
            miAdditive_Flavor = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Pigment() As Integer
        Get
            Return miAdditive_Pigment
        End Get
        Set(ByVal value As Integer)
            miAdditive_Pigment = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Amprolium() As Integer
        Get
            Return miAdditive_Amprolium
        End Get
        Set(ByVal value As Integer)
            miAdditive_Amprolium = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Bambermycin() As Integer
        Get
            Return miAdditive_Bambermycin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Bambermycin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Fenbendazole() As Integer
        Get
            Return miAdditive_Fenbendazole
        End Get
        Set(ByVal value As Integer)
            miAdditive_Fenbendazole = value
        End Set
    End Property
    Public Shared Property ADDITIVES_MGA() As Integer
        Get
            Return miAdditive_MGA
        End Get
        Set(ByVal value As Integer)
            miAdditive_MGA = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Neomycin_Base() As Integer
        Get
            Return miAdditive_Neomycin_Base
        End Get
        Set(ByVal value As Integer)
            miAdditive_Neomycin_Base = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Rabon() As Integer
        Get
            Return miAdditive_Rabon
        End Get
        Set(ByVal value As Integer)
            miAdditive_Rabon = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Rumatel() As Integer
        Get
            Return miAdditive_Rumatel
        End Get
        Set(ByVal value As Integer)
            miAdditive_Rumatel = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Tylosin() As Integer
        Get
            Return miAdditive_Tylosin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Tylosin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Tilmicosin() As Integer
        Get
            Return miAdditive_Tilmicosin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Tilmicosin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_EDDI() As Integer
        Get
            Return miAdditive_EDDI
        End Get
        Set(ByVal value As Integer)
            miAdditive_EDDI = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Altosid() As Integer
        Get
            Return miAdditive_Altosid
        End Get
        Set(ByVal value As Integer)
            miAdditive_Altosid = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Clarifly() As Integer
        Get
            Return miAdditive_Clarifly
        End Get
        Set(ByVal value As Integer)
            miAdditive_Clarifly = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Zilpaterol() As Integer
        Get
            Return miAdditive_Zilpaterol
        End Get
        Set(ByVal value As Integer)
            miAdditive_Zilpaterol = value
        End Set
    End Property
    ''' <summary>
    ''' The later additive properties, from ADDITIVES_BMD to ADDITIVES_Ractopamine, follow the same
    ''' read and overwrite pattern as the earlier ADDITIVES_ ones.
    ''' </summary>
    Public Shared Property ADDITIVES_BMD() As Integer
        Get
            Return miAdditive_BMD
        End Get
        Set(ByVal value As Integer)
            miAdditive_BMD = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Sulfamethazine() As Integer
        Get
            Return miAdditive_Sulfamethazine
        End Get
        Set(ByVal value As Integer)
            miAdditive_Sulfamethazine = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Laidlomycin() As Integer
        Get
            Return miAdditive_Laidlomycin
        End Get
        Set(ByVal value As Integer)
            miAdditive_Laidlomycin = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Poloxalene() As Integer
        Get
            Return miAdditive_Poloxalene
        End Get
        Set(ByVal value As Integer)
            miAdditive_Poloxalene = value
        End Set
    End Property
    Public Shared Property ADDITIVES_Ractopamine() As Integer
        Get
            Return miAdditive_Ractopamine
        End Get
        Set(ByVal value As Integer)
            miAdditive_Ractopamine = value
        End Set
    End Property

    ''' <summary>
    ''' BioAvails_Ca holds its own number, with no link to Mineral_Calcium.
    ''' </summary>
    Public Shared Property BioAvails_Ca() As Integer
        Get
            Return miBioAvails_Ca
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Ca = value
        End Set
    End Property
    Public Shared Property BioAvails_P() As Integer
        Get
            Return miBioAvails_P
        End Get
        Set(ByVal value As Integer)
            miBioAvails_P = value
        End Set
    End Property
    Public Shared Property BioAvails_Mg() As Integer
        Get
            Return miBioAvails_Mg
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Mg = value
        End Set
    End Property
    Public Shared Property BioAvails_K() As Integer
        Get
            Return miBioAvails_K
        End Get
        Set(ByVal value As Integer)
            miBioAvails_K = value
        End Set
    End Property
    Public Shared Property BioAvails_S() As Integer
        Get
            Return miBioAvails_S
        End Get
        Set(ByVal value As Integer)
            miBioAvails_S = value
        End Set
    End Property
    Public Shared Property BioAvails_Na() As Integer
        Get
            Return miBioAvails_Na
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Na = value
        End Set
    End Property
    ''' <summary>
    ''' The property is declared as BioAvails_CL while its field ends in Cl. Callers may write
    ''' either case, but reflection with default binding flags is case-sensitive and only finds the
    ''' upper-case name.
    ''' </summary>
    Public Shared Property BioAvails_CL() As Integer
        Get
            Return miBioAvails_Cl
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Cl = value
        End Set
    End Property
    Public Shared Property BioAvails_FE() As Integer
        Get
            Return miBioAvails_Fe
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Fe = value
        End Set
    End Property
    Public Shared Property BioAvails_ZN() As Integer
        Get
            Return miBioAvails_Zn
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Zn = value
        End Set
    End Property
    Public Shared Property BioAvails_CU() As Integer
        Get
            Return miBioAvails_Cu
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Cu = value
        End Set
    End Property
    ''' <summary>
    ''' BioAvails_mi reads and writes miBioAvails_mi and nothing else.
    ''' </summary>
    Public Shared Property BioAvails_mi() As Integer
        Get
            Return miBioAvails_mi
        End Get
        Set(ByVal value As Integer)
            miBioAvails_mi = value
        End Set
    End Property
    Public Shared Property BioAvails_SE() As Integer
        Get
            Return miBioAvails_Se
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Se = value
        End Set
    End Property
    Public Shared Property BioAvails_CO() As Integer
        Get
            Return miBioAvails_Co
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Co = value
        End Set
    End Property
    Public Shared Property BioAvails_I() As Integer
        Get
            Return miBioAvails_I
        End Get
        Set(ByVal value As Integer)
            miBioAvails_I = value
        End Set
    End Property
    ''' <summary>
    ''' BioAvails_VIT_A, VIT_D and VIT_E read fields spelled VitA, VitD and VitE, without the inner
    ''' underscore.
    ''' </summary>
    Public Shared Property BioAvails_VIT_A() As Integer
        Get
            Return miBioAvails_VitA
        End Get
        Set(ByVal value As Integer)
            miBioAvails_VitA = value
        End Set
    End Property
    Public Shared Property BioAvails_VIT_D() As Integer
        Get
            Return miBioAvails_VitD
        End Get
        Set(ByVal value As Integer)
            miBioAvails_VitD = value
        End Set
    End Property
    Public Shared Property BioAvails_VIT_E() As Integer
        Get
            Return miBioAvails_VitE
        End Get
        Set(ByVal value As Integer)
            miBioAvails_VitE = value
        End Set
    End Property
    ''' <summary>
    ''' BioAvails_INOUTTED_DCAD1 and DCAD2 are separate slots. Setting DCAD1 = 250 leaves DCAD2 at
    ''' its previous value.
    ''' </summary>
    Public Shared Property BioAvails_INOUTTED_DCAD1() As Integer
        Get
            Return miBioAvails_Inputted_DCAD1
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Inputted_DCAD1 = value
        End Set
    End Property
    Public Shared Property BioAvails_INOUTTED_DCAD2() As Integer
        Get
            Return miBioAvails_Inputted_DCAD2
        End Get
        Set(ByVal value As Integer)
            miBioAvails_Inputted_DCAD2 = value
        End Set
    End Property
    ''' <summary>
    ''' Callers read a code's default and four bounds through five separate properties. Each read is
    ''' independent, so a reader can see a new Min together with an old Max while another part of
    ''' the program is still assigning them one by one.
    ''' </summary>
    Public Shared Property Optimize_LDC_Default() As Integer
        Get
            Return miOptimize_LDC_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_LDC_default = value
        End Set
    End Property
    Public Shared Property Optimize_LBC_Default() As Integer
        Get
            Return miOptimize_LBC_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_LBC_default = value
        End Set
    End Property
    Public Shared Property Optimize_DC_Default() As Integer
        Get
            Return miOptimize_DC_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_DC_default = value
        End Set
    End Property
    Public Shared Property Optimize_RH_Default() As Integer
        Get
            Return miOptimize_RH_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_RH_default = value
        End Set
    End Property
    Public Shared Property Optimize_GF_Default() As Integer
        Get
            Return miOptimize_GF_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_GF_default = value
        End Set
    End Property
    Public Shared Property Optimize_DP_Default() As Integer
        Get
            Return miOptimize_DP_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_DP_default = value
        End Set
    End Property
    ''' <summary>
    ''' The Min properties are not compared against anything on assignment. Optimize_LDC_Min = 50 is
    ''' kept even if Optimize_LDC_Default is 20.
    ''' </summary>
    Public Shared Property Optimize_LDC_Min() As Integer
        Get
            Return miOptimize_LDC_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LDC_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LBC_Min() As Integer
        Get
            Return miOptimize_LBC_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LBC_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DC_Min() As Integer
        Get
            Return miOptimize_DC_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DC_Min = value
        End Set
    End Property
    Public Shared Property Optimize_RH_Min() As Integer
        Get
            Return miOptimize_RH_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_RH_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GF_Min() As Integer
        Get
            Return miOptimize_GF_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GF_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DP_Min() As Integer
        Get
            Return miOptimize_DP_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DP_Min = value
        End Set
    End Property
    ''' <summary>
    ''' The Max is stored as given. A Max below the Min is returned just as it was set, and any
    ''' ordering rule must be applied by the caller.
    ''' </summary>
    Public Shared Property Optimize_LDC_Max() As Integer
        Get
            Return miOptimize_LDC_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LDC_Max = value
        End Set
    End Property
    Public Shared Property Optimize_LBC_Max() As Integer
        Get
            Return miOptimize_LBC_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LBC_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DC_Max() As Integer
        Get
            Return miOptimize_DC_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DC_Max = value
        End Set
    End Property
    Public Shared Property Optimize_RH_Max() As Integer
        Get
            Return miOptimize_RH_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_RH_Max = value
        End Set
    End Property
    Public Shared Property Optimize_GF_Max() As Integer
        Get
            Return miOptimize_GF_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GF_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DP_Max() As Integer
        Get
            Return miOptimize_DP_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DP_Max = value
        End Set
    End Property
    ''' <summary>
    ''' If Optimize_LDC_Min is 20 and Optimize_LDC_Safe_Min is 30, both read back as 20 and 30.
    ''' Which one a consumer honours is decided outside this class.
    ''' </summary>
    Public Shared Property Optimize_LDC_Safe_Min() As Integer
        Get
            Return miOptimize_LDC_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LDC_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LBC_Safe_Min() As Integer
        Get
            Return miOptimize_LBC_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LBC_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DC_Safe_Min() As Integer
        Get
            Return miOptimize_DC_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DC_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_RH_Safe_Min() As Integer
        Get
            Return miOptimize_RH_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_RH_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GF_Safe_Min() As Integer
        Get
            Return miOptimize_GF_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GF_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DP_Safe_Min() As Integer
        Get
            Return miOptimize_DP_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DP_Safe_Min = value
        End Set
    End Property
    ''' <summary>
    ''' The Safe_Max is independent of the Max. A Safe_Max of 90 beside a Max of 80 is stored
    ''' without complaint.
    ''' </summary>
    Public Shared Property Optimize_LDC_Safe_Max() As Integer
        Get
            Return miOptimize_LDC_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LDC_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_LBC_Safe_Max() As Integer
        Get
            Return miOptimize_LBC_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LBC_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DC_Safe_Max() As Integer
        Get
            Return miOptimize_DC_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DC_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_RH_Safe_Max() As Integer
        Get
            Return miOptimize_RH_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_RH_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_GF_Safe_Max() As Integer
        Get
            Return miOptimize_GF_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GF_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DP_Safe_Max() As Integer
        Get
            Return miOptimize_DP_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DP_Safe_Max = value
        End Set
    End Property
    ''' <summary>
    ''' Each aflatoxin property reads one field, and no combined aflatoxin property exists here.
    ''' </summary>
    Public Shared Property Mycotoxin_Aflatoxin_B1() As Integer
        Get
            Return miMycotoxin_Aflatoxin_B1
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Aflatoxin_B1 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Aflatoxin_B2() As Integer
        Get
            Return miMycotoxin_Aflatoxin_B2
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Aflatoxin_B2 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Aflatoxin_G1() As Integer
        Get
            Return miMycotoxin_Aflatoxin_G1
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Aflatoxin_G1 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Aflatoxin_G2() As Integer
        Get
            Return miMycotoxin_Aflatoxin_G2
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Aflatoxin_G2 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Vomitoxin() As Integer
        Get
            Return miMycotoxin_Vomitoxin
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Vomitoxin = value
        End Set
    End Property
    ''' <summary>
    ''' Mycotoxin_DON_3_Acetyl and Mycotoxin_DON_15_Acetyl are two slots, separate from
    ''' Mycotoxin_Vomitoxin.
    ''' </summary>
    Public Shared Property Mycotoxin_DON_3_Acetyl() As Integer
        Get
            Return miMycotoxin_DON_3_Acetyl
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_DON_3_Acetyl = value
        End Set
    End Property
    Public Shared Property Mycotoxin_DON_15_Acetyl() As Integer
        Get
            Return miMycotoxin_DON_15_Acetyl
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_DON_15_Acetyl = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Zearalenone() As Integer
        Get
            Return miMycotoxin_Zearalenone
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Zearalenone = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Ochratoxin() As Integer
        Get
            Return miMycotoxin_Ochratoxin
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Ochratoxin = value
        End Set
    End Property
    Public Shared Property Mycotoxin_T2() As Integer
        Get
            Return miMycotoxin_T2
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_T2 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Fumonisin_B1() As Integer
        Get
            Return miMycotoxin_Fumonisin_B1
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Fumonisin_B1 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Fumonisin_B2() As Integer
        Get
            Return miMycotoxin_Fumonisin_B2
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Fumonisin_B2 = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Fumonisin_B3() As Integer
        Get
            Return miMycotoxin_Fumonisin_B3
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Fumonisin_B3 = value
        End Set
    End Property
    ''' <summary>
    ''' Mycotoxin_Mold, Ergot, Slaframine, Patulin and Citrinin are independent values that start at
    ''' 0.
    ''' </summary>
    Public Shared Property Mycotoxin_Mold() As Integer
        Get
            Return miMycotoxin_Mold
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Mold = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Ergot() As Integer
        Get
            Return miMycotoxin_Ergot
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Ergot = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Slaframine() As Integer
        Get
            Return miMycotoxin_Slaframine
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Slaframine = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Patulin() As Integer
        Get
            Return miMycotoxin_Patulin
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Patulin = value
        End Set
    End Property
    Public Shared Property Mycotoxin_Citrinin() As Integer
        Get
            Return miMycotoxin_Citrinin
        End Get
        Set(ByVal value As Integer)
            miMycotoxin_Citrinin = value
        End Set
    End Property
    ''' <summary>
    ''' Rates_uNDF_For_CHO_C is independent of Rates_CHO_C_kd and IDS_CHO_C_ID despite the shared
    ''' CHO_C suffix.
    ''' </summary>
    Public Shared Property Rates_uNDF_For_CHO_C() As Integer
        Get
            Return miRates_uNDF_For_CHO_C
        End Get
        Set(ByVal value As Integer)
            miRates_uNDF_For_CHO_C = value
        End Set
    End Property
    ''' <summary>
    ''' The dNDF hour properties for 12, 30, 72, 120 and 240 are separate. Nothing checks that later
    ''' hours hold larger values, so 30HR = 50 with 12HR = 60 is stored as given.
    ''' </summary>
    Public Shared Property Rates_dNDF_12HR() As Integer
        Get
            Return miRates_dNDF_12HR
        End Get
        Set(ByVal value As Integer)
            miRates_dNDF_12HR = value
        End Set
    End Property
    Public Shared Property Rates_dNDF_30HR() As Integer
        Get
            Return miRates_dNDF_30HR
        End Get
        Set(ByVal value As Integer)
            miRates_dNDF_30HR = value
        End Set
    End Property
    Public Shared Property Rates_dNDF_120HR() As Integer
        Get
            Return miRates_dNDF_120HR
        End Get
        Set(ByVal value As Integer)
            miRates_dNDF_120HR = value
        End Set
    End Property
    Public Shared Property Rates_dNDF_240HR() As Integer
        Get
            Return miRates_dNDF_240HR
        End Get
        Set(ByVal value As Integer)
            miRates_dNDF_240HR = value
        End Set
    End Property
    ''' <summary>
    ''' Rates_Use_UN_Ross is stored and returned as a number only. Reading Rates_RUN_Ross or
    ''' Rates_IUN_Ross gives their own fields whatever this one holds.
    ''' </summary>
    Public Shared Property Rates_Use_UN_Ross() As Integer
        Get
            Return miRates_Use_UN_Ross
        End Get
        Set(ByVal value As Integer)
            miRates_Use_UN_Ross = value
        End Set
    End Property
    Public Shared Property Rates_RUN_Ross() As Integer
        Get
            Return miRates_RUN_Ross
        End Get
        Set(ByVal value As Integer)
            miRates_RUN_Ross = value
        End Set
    End Property
    Public Shared Property Rates_IUN_Ross() As Integer
        Get
            Return miRates_IUN_Ross
        End Get
        Set(ByVal value As Integer)
            miRates_IUN_Ross = value
        End Set
    End Property
    ''' <summary>
    ''' Rates_dNDF_72HR is declared last among the Rates properties but behaves like the other hour
    ''' properties.
    ''' </summary>
    Public Shared Property Rates_dNDF_72HR() As Integer
        Get
            Return miRates_dNDF_72HR
        End Get
        Set(ByVal value As Integer)
            miRates_dNDF_72HR = value
        End Set
    End Property
    ''' <summary>
    ''' From here the Optimize properties are grouped by code: default, Min, Max, Safe_Min and
    ''' Safe_Max for LS, then the same five for DS, GS, LG, DG and GG.
    ''' </summary>
    Public Shared Property Optimize_LS_Default() As Integer
        Get
            Return miOptimize_LS_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_LS_default = value
        End Set
    End Property
    Public Shared Property Optimize_LS_Min() As Integer
        Get
            Return miOptimize_LS_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LS_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LS_Max() As Integer
        Get
            Return miOptimize_LS_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LS_Max = value
        End Set
    End Property
    Public Shared Property Optimize_LS_Safe_Min() As Integer
        Get
            Return miOptimize_LS_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LS_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LS_Safe_Max() As Integer
        Get
            Return miOptimize_LS_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LS_Safe_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DS_Default() As Integer
        Get
            Return miOptimize_DS_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_DS_default = value
        End Set
    End Property
    ''' <summary>
    ''' This property is declared as Optimize_Ds_Min. Since VB is case-insensitive, callers writing
    ''' Optimize_DS_Min reach it, but reflection with default binding flags needs the mixed-case
    ''' name.
    ''' </summary>
    Public Shared Property Optimize_Ds_Min() As Integer
        Get
            Return miOptimize_DS_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DS_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DS_Max() As Integer
        Get
            Return miOptimize_DS_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DS_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DS_Safe_Min() As Integer
        Get
            Return miOptimize_DS_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DS_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DS_Safe_Max() As Integer
        Get
            Return miOptimize_DS_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DS_Safe_Max = value
        End Set
    End Property
    ''' <summary>
    ''' The GS values follow the same five-property pattern. Nothing ties them to the GF values in
    ''' the first Optimize run.
    ''' </summary>
    Public Shared Property Optimize_GS_Default() As Integer
        Get
            Return miOptimize_GS_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_GS_default = value
        End Set
    End Property
    Public Shared Property Optimize_GS_Min() As Integer
        Get
            Return miOptimize_GS_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GS_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GS_Max() As Integer
        Get
            Return miOptimize_GS_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GS_Max = value
        End Set
    End Property
    Public Shared Property Optimize_GS_Safe_Min() As Integer
        Get
            Return miOptimize_GS_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GS_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GS_Safe_Max() As Integer
        Get
            Return miOptimize_GS_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GS_Safe_Max = value
        End Set
    End Property
    ''' <summary>
    ''' The LG values are independent of LS and LDC; each code's five values live in their own
    ''' fields.
    ''' </summary>
    Public Shared Property Optimize_LG_Default() As Integer
        Get
            Return miOptimize_LG_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_LG_default = value
        End Set
    End Property
    Public Shared Property Optimize_LG_Min() As Integer
        Get
            Return miOptimize_LG_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LG_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LG_Max() As Integer
        Get
            Return miOptimize_LG_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LG_Max = value
        End Set
    End Property
    Public Shared Property Optimize_LG_Safe_Min() As Integer
        Get
            Return miOptimize_LG_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_LG_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_LG_Safe_Max() As Integer
        Get
            Return miOptimize_LG_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_LG_Safe_Max = value
        End Set
    End Property
    ''' <summary>
    ''' The DG default and bounds accept any Integer and are returned unchanged.
    ''' </summary>
    Public Shared Property Optimize_DG_Default() As Integer
        Get
            Return miOptimize_DG_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_DG_default = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Min() As Integer
        Get
            Return miOptimize_DG_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DG_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Max() As Integer
        Get
            Return miOptimize_DG_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DG_Max = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Safe_Min() As Integer
        Get
            Return miOptimize_DG_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_DG_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Safe_Max() As Integer
        Get
            Return miOptimize_DG_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_DG_Safe_Max = value
        End Set
    End Property
    ''' <summary>
    ''' The GG values are the last Optimize set; like the others, they begin at 0 until assigned.
    ''' </summary>
    Public Shared Property Optimize_GG_Default() As Integer
        Get
            Return miOptimize_GG_default
        End Get
        Set(ByVal value As Integer)
            miOptimize_GG_default = value
        End Set
    End Property
    Public Shared Property Optimize_GG_Min() As Integer
        Get
            Return miOptimize_GG_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GG_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GG_Max() As Integer
        Get
            Return miOptimize_GG_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GG_Max = value
        End Set
    End Property
    Public Shared Property Optimize_GG_Safe_Min() As Integer
        Get
            Return miOptimize_GG_Safe_Min
        End Get
        Set(ByVal value As Integer)
            miOptimize_GG_Safe_Min = value
        End Set
    End Property
    ''' <summary>
    ''' Optimize_GG_Safe_Max is the last property in the class. Like every other one, it reads and
    ''' overwrites a single shared field.
    ''' </summary>
    Public Shared Property Optimize_GG_Safe_Max() As Integer
        Get
            Return miOptimize_GG_Safe_Max
        End Get
        Set(ByVal value As Integer)
            miOptimize_GG_Safe_Max = value
        End Set
    End Property
End Class
