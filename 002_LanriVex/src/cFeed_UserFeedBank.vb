' Holds the private name strings for the user feed bank's columns and tables, the fields that
' select which feeds to fetch, and a list of per-feed flags kept alongside the feed list in cFeed.
' The write-only properties only store what callers pass in, so callers set them before the
' operations that use those fields. AddFeed first asks the base class to add the feed. Only when
' that succeeds does it append a UserFeedbankFeeds entry with its flags set to True. The indexed
' properties read and write those flags by zero-based position in that list.
Imports System.Collections.ObjectModel
Imports System.Data.Sql
Imports System.Data.SqlClient

Imports System.Data.OleDb
Imports PriroZo
Imports TORTANO
Imports ZenroMex

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

    ''' <summary>
    ''' Name strings for the general group. Anything that looks a value up uses only the quoted
    ''' text, so editing a string changes what is matched. All constants are Private, so renaming
    ''' one affects only this class and its partial parts.
    ''' </summary>
    Private Const msGeneral_DM As String = "DM"
    Private Const msGeneral_Conc As String = "Conc"
    Private Const msGeneral_Forage As String = "Forage"
    ''' <summary>
    ''' This has the same text as msDensity further down, so both constants match the same name.
    ''' </summary>
    Private Const msGeneral_Density As String = "Density"
    ''' <summary>
    ''' The constant name is spelled msGeenral_ here and must be used with that spelling.
    ''' </summary>
    Private Const msGeenral_NEl_3X As String = "NEl_3X"
    Private Const msGeneral_Vegetable_Fat As String = "Vegetable_Fat"
    Private Const msGeneral_Animal_Protein As String = "Animal_Protein"
    Private Const msGeneral_Inputted_NEg As String = "Inputted_NEg"
    Private Const msGeneral_Inputted_NEm As String = "Inputted_NEm"
    Private Const msGeneral_Inputted_TDN As String = "Inputted_TDN"
    Private Const msGeneral_Salt As String = "Salt"
    Private Const msGeneral_TSI As String = "TSI"
    Private Const msGeneral_Gosypol As String = "Gosypol"
    Private Const msGeneral_Urea As String = "Urea"
    Private Const msGeneral_UNDF As String = "UNDF"
    Private Const msGeneral_dStarch2 As String = "dStarch2"
    Private Const msGeneral_dStarch7 As String = "dStarch7"
    Private Const msGeneral_DNDF_X As String = "DNDF_X"
    Private Const msGeneral_NDF_In_Vitro_Hours As String = "dNDF_In_Vitro_Hours"
    Private Const msGeneral_CP_NPN As String = "CP_NPN"
    Private Const msGeneral_Calibrate_Starch As String = "Calibrate_Starch"
    Private Const msGeneral_Calibrate_Fiber As String = "Calibrate_Fiber"
    Private Const msGeneral_GPN As String = "GPN"
    Private Const msGeneral_FPN As String = "FPN"

    ''' <summary>
    ''' Name strings for the protein group. The msProtine_ prefix is spelled that way throughout.
    ''' </summary>
    Private Const msProtine_CP As String = "CP"
    Private Const msProtine_SP As String = "SP"
    Private Const msProtine_NPN As String = "NPN"
    Private Const msProtine_ADIP As String = "ADIP"
    Private Const msProtine_NDIP As String = "NDIP"
    Private Const msProtine_NDIP_CP As String = "NDIP_CP"
    Private Const msProtine_NDIP_DM As String = "NDIP_DM"
    Private Const msProtine_RUP As String = "RUP"

    ''' <summary>
    ''' Name strings for the CHO group, matched by their text in the same way as the general group.
    ''' </summary>
    Private Const msCHO_Acetic As String = "Acetic"
    Private Const msCHO_Propionic As String = "Propionic"
    Private Const msCHO_Butyric As String = "Butyric"
    Private Const msCHO_Lactic As String = "Lactic"
    Private Const msCHO_Other_OAs As String = "OtherOAs"
    Private Const msCHO_Sugar As String = "Sugar"
    Private Const msCHO_Starch As String = "Starch"
    Private Const msCHO_Soluble_Fiber As String = "SolFiber"
    Private Const msCHO_ADF As String = "ADF"
    Private Const msCHO_NDF As String = "NDF"
    Private Const msCHO_peNDF As String = "peNDF"
    ''' <summary>
    ''' Lignin_NDF, Lignin_DM and Lignin are three separate strings, so each matches a different
    ''' name even though they share a stem.
    ''' </summary>
    Private Const msCHO_Lignin_NDF As String = "Lignin_NDF"
    Private Const msCHO_Lignin_DM As String = "Lignin_DM"
    Private Const msCHO_Lignin As String = "Lignin"
    Private Const msCHO_ASH As String = "ASH"
    Private Const msCHO_NFC As String = "NFC"

    ''' <summary>
    ''' Name strings for the FAT group. The fatty-acid entries here share their text with the
    ''' msIDFAT_ group minus its _ID suffix.
    ''' </summary>
    Private Const msFAT_EE As String = "EE"
    Private Const msFAT_TFA_EE As String = "TFA_EE"
    Private Const msFAT_TFA_DM As String = "TFA_DM"
    Private Const msFAT_Glycerol As String = "Glycerol"
    Private Const msFAT_C12_0 As String = "C12_0"
    Private Const msFAT_C14_0 As String = "C14_0"
    Private Const msFAT_C16_0 As String = "C16_0"
    Private Const msFAT_C16_1 As String = "C16_1"
    Private Const msFAT_C18_0 As String = "C18_0"
    Private Const msFAT_C18_1_Trans As String = "C18_1_Trans"
    Private Const msFAT_C18_1_Cis As String = "C18_1_Cis"
    Private Const msFAT_C18_2 As String = "C18_2"
    Private Const msFAT_C18_3 As String = "C18_3"
    Private Const msFAT_Other_Lipid As String = "OtherLipid"
    Private Const msFAT_DHA As String = "DHA"
    Private Const msFAT_EPA As String = "EPA"
    Private Const msFAT_C18_4 As String = "C18_4"
    Private Const msFAT_DPA As String = "DPA"

    ''' <summary>
    ''' Name strings for the amino-acid group. Leucine, IsoLeucine and Valine are different strings
    ''' from LEU, ILE and VAL, so the two sets match different names.
    ''' </summary>
    Private Const msAA_MET As String = "MET"
    Private Const msAA_LYS As String = "LYS"
    Private Const msAA_ARG As String = "ARG"
    Private Const msAA_THR As String = "THR"
    Private Const msAA_LEU As String = "LEU"
    Private Const msAA_ILE As String = "ILE"
    Private Const msAA_VAL As String = "VAL"
    Private Const msAA_HIS As String = "HIS"
    Private Const msAA_PHE As String = "PHE"
    Private Const msAA_TRP As String = "TRP"
    Private Const msAA_Leucine As String = "Leucine"
    Private Const msAA_IsoLeucine As String = "IsoLeucine"
    Private Const msAA_Valine As String = "Valine"

    ''' <summary>
    ''' Mineral name strings, mostly element symbols. P_avail, Organic_Fe and Molybdenum are written
    ''' out in full.
    ''' </summary>
    Private Const msMineral_Calcium As String = "Ca"
    Private Const msMineral_Phosphors As String = "P"
    Private Const msMineral_Magnesium As String = "Mg"
    Private Const msMineral_Potassium As String = "K"
    Private Const msMineral_Sulfur As String = "S"
    Private Const msMineral_Sodium As String = "Na"
    Private Const msMineral_Chlorine As String = "Cl"
    Private Const msMineral_Iron As String = "Fe"
    Private Const msMineral_Zinc As String = "Zn"
    Private Const msMineral_Copper As String = "Cu"
    Private Const msMineral_Manganese As String = "Mn"
    Private Const msMineral_Selenium As String = "Se"
    Private Const msMineral_Cobolt As String = "Co"
    Private Const msMineral_Iodine As String = "I"
    Private Const msMineral_P_avail As String = "P_avail"
    Private Const msMineral_Organic_Fe As String = "Organic_Fe"
    Private Const msMineral_Molybdenum As String = "Molybdenum"

    ''' <summary>
    ''' Name strings for vitamins and organic trace minerals. Chromium and the Organic_ entries sit
    ''' in this group rather than with the minerals above.
    ''' </summary>
    Private Const msVit_Vitamin_A As String = "VitA"
    Private Const msVit_Vitamin_D As String = "VitD"
    Private Const msVit_Vitamin_E As String = "VitE"
    Private Const msVit_Niacin As String = "Niacin"
    Private Const msVit_Biotin As String = "Biotin"
    Private Const msVit_Choline As String = "Choline"
    Private Const msVit_Chromium As String = "Chromium"
    Private Const msVit_Organic_Chromium As String = "Organic_Chromium"
    Private Const msVit_Organic_Zinc As String = "Organic_Zinc"
    Private Const msVit_Organic_Copper As String = "Organic_Copper"
    Private Const msVit_Organic_Manganese As String = "Organic_Manganese"
    Private Const msVit_Organic_Selenium As String = "Organic_Selenium"
    Private Const msVit_Organic_Cobalt As String = "Organic_Cobalt"
    Private Const msVit_Carotene As String = "Carotene"
    Private Const msVit_Beta_Carotene As String = "Beta_Carotene"
    Private Const msVit_Thiamine As String = "Thiamine"
    Private Const msVit_Natural_Vit_E As String = "Natural_Vit_E"
    Private Const msVit_Menadione As String = "Menadione"
    Private Const msVit_Vit_C As String = "Vit_C"
    Private Const msVit_Riboflavin As String = "Riboflavin"
    Private Const msVit_PantothenicAcid As String = "PantothenicAcid"
    Private Const msVit_Pyridoxine As String = "Pyridoxine"
    Private Const msVit_FolicAcid As String = "FolicAcid"
    Private Const msVit_Vit_B12 As String = "Vit_B12"

    ''' <summary>
    ''' Name strings for the rate values. Each has a _kd suffix and the same CHO_ or PROT_ prefixes
    ''' as the _ID group that follows.
    ''' </summary>
    Private Const msRates_CHO_A1_kd As String = "CHO_A1_kd"
    Private Const msRates_CHO_A2_kd As String = "CHO_A2_kd"
    Private Const msRates_CHO_A3_kd As String = "CHO_A3_kd"
    Private Const msRates_CHO_A4_kd As String = "CHO_A4_kd"
    Private Const msRates_CHO_B1_kd As String = "CHO_B1_kd"
    Private Const msRates_CHO_B2_kd As String = "CHO_B2_kd"
    Private Const msRates_CHO_B3_kd As String = "CHO_B3_kd"
    Private Const msRates_CHO_C_kd As String = "CHO_C_kd"
    Private Const msRates_PROT_A_kd As String = "PROT_A_kd"
    Private Const msRates_PROT_B1_kd As String = "PROT_B1_kd"
    Private Const msRates_PROT_B2_kd As String = "PROT_B2_kd"
    Private Const msRates_PROT_B3_kd As String = "PROT_B3_kd"
    Private Const msRates_PROT_C_kd As String = "PROT_C_kd"

    ''' <summary>
    ''' Name strings for the _ID values. They pair with the rate group above by prefix, for example
    ''' CHO_A1_kd and CHO_A1_ID.
    ''' </summary>
    Private Const msIDS_CHO_A1_ID As String = "CHO_A1_ID"
    Private Const msIDS_CHO_A2_ID As String = "CHO_A2_ID"
    Private Const msIDS_CHO_A3_ID As String = "CHO_A3_ID"
    Private Const msIDS_CHO_A4_ID As String = "CHO_A4_ID"
    Private Const msIDS_CHO_B1_ID As String = "CHO_B1_ID"
    Private Const msIDS_CHO_B2_ID As String = "CHO_B2_ID"
    Private Const msIDS_CHO_B3_ID As String = "CHO_B3_ID"
    Private Const msIDS_CHO_C_ID As String = "CHO_C_ID"
    Private Const msIDS_PROT_A_ID As String = "PROT_A_ID"
    Private Const msIDS_PROT_B1_ID As String = "PROT_B1_ID"
    Private Const msIDS_PROT_B2_ID As String = "PROT_B2_ID"
    Private Const msIDS_PROT_B3_ID As String = "PROT_B3_ID"
    Private Const msIDS_PROT_C_ID As String = "PROT_C_ID"

    ''' <summary>
    ''' Name strings for the fat _ID values. Most are a FAT group string plus _ID. LipolysisRate and
    ''' AdjFactor have no counterpart in that group.
    ''' </summary>
    Private Const msIDFAT_Fat_ID As String = "Fat_ID"
    Private Const msIDFAT_C12_0 As String = "C12_0_ID"
    Private Const msIDFAT_C14_0 As String = "C14_0_ID"
    Private Const msIDFAT_C16_0 As String = "C16_0_ID"
    Private Const msIDFAT_C16_1 As String = "C16_1_ID"
    Private Const msIDFAT_C18_0 As String = "C18_0_ID"
    Private Const msIDFAT_C18_1_Trans As String = "C18_1_Trans_ID"
    Private Const msIDFAT_C18_1_Cis As String = "C18_1_Cis_ID"
    Private Const msIDFAT_C18_2 As String = "C18_2_ID"
    Private Const msIDFAT_C18_3 As String = "C18_3_ID"
    Private Const msIDFAT_Other_Lipid As String = "OtherLipid_ID"
    Private Const msIDFAT_Lipolysis_Rate As String = "LipolysisRate"
    Private Const msIDFAT_Adj_Factor As String = "AdjFactor"
    Private Const msIDFAT_C18_4_ID As String = "C18_4_ID"
    Private Const msIDFAT_DHA_ID As String = "DHA_ID"
    Private Const msIDFAT_EPA_ID As String = "EPA_ID"
    Private Const msIDFAT_DPA_ID As String = "DPA_ID"

    ''' <summary>
    ''' Name strings for the additive group. Each string equals the constant's suffix after
    ''' msAdditive_.
    ''' </summary>
    Private Const msAdditive_Monensin As String = "Monensin"
    Private Const msAdditive_Lasalocid As String = "Lasalocid"
    Private Const msAdditive_Decoquinate As String = "Decoquinate"
    Private Const msAdditive_Yeast As String = "Yeast"
    Private Const msAdditive_Beta_Agonist As String = "Beta_Agonist"
    Private Const msAdditive_Virginiamycin As String = "Virginiamycin"
    Private Const msAdditive_Aureomycin As String = "Aureomycin"
    Private Const msAdditive_Chlortetracycline As String = "Chlortetracycline"
    Private Const msAdditive_Oxytetracycline As String = "Oxytetracycline"
    Private Const msAdditive_Salinomycin As String = "Salinomycin"
    Private Const msAdditive_Zinc_Bacitracin As String = "Zinc_Bacitracin"
    Private Const msAdditive_Enzymes As String = "Enzymes"
    Private Const msAdditive_Toxin_Binders As String = "Toxin_Binders"
    Private Const msAdditive_Flavor As String = "Flavor"
    Private Const msAdditive_Pigment As String = "Pigment"
    Private Const msAdditive_Amprolium As String = "Amprolium"
    Private Const msAdditive_Bambermycin As String = "Bambermycin"
    Private Const msAdditive_Fenbendazole As String = "Fenbendazole"
    Private Const msAdditive_MGA As String = "MGA"
    Private Const msAdditive_Neomycin_Base As String = "Neomycin_Base"
    Private Const msAdditive_Rabon As String = "Rabon"
    Private Const msAdditive_Rumatel As String = "Rumatel"
    Private Const msAdditive_Tylosin As String = "Tylosin"
    Private Const msAdditive_Tilmicosin As String = "Tilmicosin"
    Private Const msAdditive_EDDI As String = "EDDI"
    Private Const msAdditive_Altosid As String = "Altosid"
    Private Const msAdditive_Clarifly As String = "Clarifly"
    Private Const msAdditive_Zilpaterol As String = "Zilpaterol"
    Private Const msAdditive_BMD As String = "BMD"
    Private Const msAdditive_Sulfamethazine As String = "Sulfamethazine"
    Private Const msAdditive_Laidlomycin As String = "Laidlomycin"
    Private Const msAdditive_Poloxalene As String = "Poloxalene"
    Private Const msAdditive_Ractopamine As String = "Ractopamine"

    ''' <summary>
    ''' Bio-availability name strings, built as the mineral symbol plus _BioAvail.
    ''' </summary>
    Private Const msBioAvails_Ca As String = "Ca_BioAvail"
    Private Const msBioAvails_P As String = "P_BioAvail"
    Private Const msBioAvails_Mg As String = "Mg_BioAvail"
    Private Const msBioAvails_K As String = "K_BioAvail"
    Private Const msBioAvails_S As String = "S_BioAvail"
    Private Const msBioAvails_Na As String = "Na_BioAvail"
    Private Const msBioAvails_Cl As String = "Cl_BioAvail"
    Private Const msBioAvails_Fe As String = "Fe_BioAvail"
    Private Const msBioAvails_Zn As String = "Zn_BioAvail"
    Private Const msBioAvails_Cu As String = "Cu_BioAvail"
    Private Const msBioAvails_Mn As String = "Mn_BioAvail"
    Private Const msBioAvails_Se As String = "Se_BioAvail"
    Private Const msBioAvails_Co As String = "Co_BioAvail"
    Private Const msBioAvails_I As String = "I_BioAvail"

    ''' <summary>
    ''' Vitamin bio-availability strings plus two DCAD entries. The DCAD entries carry no _BioAvail
    ''' suffix, so they do not follow the pattern above.
    ''' </summary>
    Private Const msBioAvails_VitA As String = "VitA_BioAvail"
    Private Const msBioAvails_VitD As String = "VitD_BioAvail"
    Private Const msBioAvails_VitE As String = "VitE_BioAvail"
    Private Const msBioAvails_Inputted_DCAD1 As String = "Inputted_DCAD1"
    Private Const msBioAvails_Inputted_DCAD2 As String = "Inputted_DCAD2"


    ''' <summary>
    ''' Default-amount name strings for six prefixes. The LDC entry ends in DefaultAmt while the
    ''' others end in defaultAmt, so any case-sensitive comparison must match that exact casing.
    ''' </summary>
    Private Const msOptimize_LDC_default As String = "LDC_DefaultAmt"
    Private Const msOptimize_LBC_default As String = "LBC_defaultAmt"
    Private Const msOptimize_DC_default As String = "DC_defaultAmt"
    Private Const msOptimize_RH_default As String = "RH_defaultAmt"
    Private Const msOptimize_GF_default As String = "GF_defaultAmt"
    Private Const msOptimize_DP_default As String = "DP_defaultAmt"

    ''' <summary>
    ''' Minimum-limit strings for the same six prefixes. The maximum and SafeMin/SafeMax groups
    ''' below repeat all six, giving each prefix five entries.
    ''' </summary>
    Private Const msOptimize_LDC_Min As String = "LDC_Opt_Min"
    Private Const msOptimize_LBC_Min As String = "LBC_Opt_Min"
    Private Const msOptimize_DC_Min As String = "DC_Opt_Min"
    Private Const msOptimize_RH_Min As String = "RH_Opt_Min"
    Private Const msOptimize_GF_Min As String = "GF_Opt_Min"
    Private Const msOptimize_DP_Min As String = "DP_Opt_Min"

    Private Const msOptimize_LDC_Max As String = "LDC_Opt_Max"
    Private Const msOptimize_LBC_Max As String = "LBC_Opt_Max"
    Private Const msOptimize_DC_Max As String = "DC_Opt_Max"
    Private Const msOptimize_RH_Max As String = "RH_Opt_Max"
    Private Const msOptimize_GF_Max As String = "GF_Opt_Max"
    Private Const msOptimize_DP_Max As String = "DP_Opt_Max"

    ''' <summary>
    ''' Two component-amount limits that carry no prefix, unlike the six-prefix groups around them.
    ''' </summary>
    Private Const msOptimize_MaxCompAmt As String = "MaxCompAmt"
    Private Const msOptimize_MinCompAmt As String = "MinCompAmt"

    ''' <summary>
    ''' Safe-limit strings for each prefix, kept as separate names from the _Opt_Min and _Opt_Max
    ''' strings.
    ''' </summary>
    Private Const msOptimize_LDC_Opt_SafeMin As String = "LDC_Opt_SafeMin"
    Private Const msOptimize_LDC_Opt_SafeMax As String = "LDC_Opt_SafeMax"

    Private Const msOptimize_LBC_Opt_SafeMin As String = "LBC_Opt_SafeMin"
    Private Const msOptimize_LBC_Opt_SafeMax As String = "LBC_Opt_SafeMax"

    Private Const msOptimize_DC_Opt_SafeMin As String = "DC_Opt_SafeMin"
    Private Const msOptimize_DC_Opt_SafeMax As String = "DC_Opt_SafeMax"

    Private Const msOptimize_RH_Opt_SafeMin As String = "RH_Opt_SafeMin"
    Private Const msOptimize_RH_Opt_SafeMax As String = "RH_Opt_SafeMax"

    Private Const msOptimize_GF_Opt_SafeMin As String = "GF_Opt_SafeMin"
    Private Const msOptimize_GF_Opt_SafeMax As String = "GF_Opt_SafeMax"

    Private Const msOptimize_DP_Opt_SafeMin As String = "DP_Opt_SafeMin"
    Private Const msOptimize_DP_Opt_SafeMax As String = "DP_Opt_SafeMax"

    ''' <summary>
    ''' Header name strings. Several texts differ from their constant names, such as msFeedPrice
    ''' matching BasePrice and msFeedIWP matching IndependentWorkingPrice.
    ''' </summary>
    Private Const msFeedName As String = "FeedName"
    Private Const msSourceID As String = "SourceID"
    Private Const msSource As String = "Source"
    Private Const msMill_ID As String = "Mill_ID"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msEditedBy As String = "EditedBy"
    Private Const msFeedPrice As String = "BasePrice"
    Private Const msFeedWorkingPrice As String = "WorkingPrice"
    Private Const msFeedIWP As String = "IndependentWorkingPrice"
    Private Const msFeedAvailableInMill As String = "AvailableInMill"
    ''' <summary>
    ''' This is the same text as msGeneral_Density, so both match one name.
    ''' </summary>
    Private Const msDensity As String = "Density"
    Private Const msFeedUnlockable As String = "Unlockable"
    Private Const msFeedDataSource As String = "FeedDataSource"
    Private Const msPurchased As String = "Purchased"
    Private Const msFeedPWD As String = "PWD"
    ''' <summary>
    ''' These are table names, not column names. The default-amount table is named
    ''' Feeds_DefaultJalnenex.
    ''' </summary>
    Private Const msTable_Feeds As String = "Feeds"
    ''' <summary>
    ''' Each table constant's text is exactly what is matched. msTable_Feeds_DefAmounts holds the
    ''' DefaultJalnenex text, not a DefAmounts one.
    ''' </summary>
    Private Const msTable_Feeds_Chemical As String = "Feeds_Chemical"
    Private Const msTable_Feeds_DefAmounts As String = "Feeds_DefaultJalnenex"
    Private Const msTable_Feeds_Chemical_II As String = "Feeds_Chemical_II"
    ''' <summary>
    ''' This repeats the text of msSource, so either constant matches the same name.
    ''' </summary>
    Private Const msFeed_source As String = "Source"

    ''' <summary>
    ''' Name strings for the mycotoxin group. Each string equals the constant's suffix after
    ''' msMycotoxin_.
    ''' </summary>
    Private Const msMycotoxin_Aflatoxin_B1 As String = "Aflatoxin_B1"
    Private Const msMycotoxin_Aflatoxin_B2 As String = "Aflatoxin_B2"
    Private Const msMycotoxin_Aflatoxin_G1 As String = "Aflatoxin_G1"
    Private Const msMycotoxin_Aflatoxin_G2 As String = "Aflatoxin_G2"
    Private Const msMycotoxin_Vomitoxin As String = "Vomitoxin"
    Private Const msMycotoxin_DON_3_Acetyl As String = "DON_3_Acetyl"
    Private Const msMycotoxin_DON_15_Acetyl As String = "DON_15_Acetyl"
    Private Const msMycotoxin_Zearalenone As String = "Zearalenone"
    Private Const msMycotoxin_Ochratoxin As String = "Ochratoxin"
    Private Const msMycotoxin_T2 As String = "T2"
    Private Const msMycotoxin_Fumonisin_B1 As String = "Fumonisin_B1"
    Private Const msMycotoxin_Fumonisin_B2 As String = "Fumonisin_B2"
    Private Const msMycotoxin_Fumonisin_B3 As String = "Fumonisin_B3"
    Private Const msMycotoxin_Mold As String = "Mold"
    Private Const msMycotoxin_Ergot As String = "Ergot"
    Private Const msMycotoxin_Slaframine As String = "Slaframine"
    Private Const msMycotoxin_Patulin As String = "Patulin"
    Private Const msMycotoxin_Citrinin As String = "Citrinin"

    ''' <summary>
    ''' Rate strings for hour-based values and the Ross entries. dNDF_72HR comes last in the list
    ''' but is a separate string from the other hour values.
    ''' </summary>
    Private Const msRates_uNDF_For_CHO_C As String = "uNDF_For_CHO_C"
    Private Const msRates_dNDF_12HR As String = "dNDF_12HR"
    Private Const msRates_dNDF_30HR As String = "dNDF_30HR"
    Private Const msRates_dNDF_120HR As String = "dNDF_120HR"
    Private Const msRates_dNDF_240HR As String = "dNDF_240HR"
    Private Const msRates_Use_UN_Ross As String = "Use_UN_Ross"
    Private Const msRates_RUN_Ross As String = "RUN_Ross"
    Private Const msRates_IUN_Ross As String = "IUN_Ross"
    Private Const msRates_dNDF_72HR As String = "dNDF_72HR"
    ''' <summary>
    ''' Lab and sample identifiers plus the TAG_ID and ALT_ID strings. Each text is matched exactly,
    ''' as with the groups above.
    ''' </summary>
    Private Const msFeedLab As String = "Lab"
    Private Const msFeedLabSampleID As String = "LabSampleID"
    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"
    Private Const msTAG_ID As String = "TAG_ID"
    Private Const msALT_ID_1 As String = "ALT_ID_1"
    Private Const msALT_ID_2 As String = "ALT_ID_2"
    Private Const msALT_ID_3 As String = "ALT_ID_3"
    Private Const msALT_ID_4 As String = "ALT_ID_4"
    Private Const msProduct_Type As String = "Product_Type"
    ''' <summary>
    ''' These are the JALNENEX source columns, kept apart from the general Source and SourceID
    ''' columns.
    ''' </summary>
    Private Const msJALNENEX_SourceID As String = "JALNENEX_SourceID"
    Private Const msJALNENEX_Name As String = "JALNENEX_Name"
    Private Const msJALNENEX_CreateDate As String = "JALNENEX_CreateDate"
    ''' <summary>
    ''' The text is Display_Formula even though the constant is named msDisplayNutrientSpecs.
    ''' </summary>
    Private Const msDisplayNutrientSpecs As String = "Display_Formula"

    ''' <summary>
    ''' AddFeed's Catch passes errors to this object, so it has to be assigned before AddFeed can
    ''' report a failure.
    ''' </summary>
    Private moException As cException
    Private moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Filters stored by the FeedbanksToGetFeeds, FeedTypesToGetFeed and related setters. The
    ''' setters keep the caller's DataTable reference, not a copy.
    ''' </summary>
    Private moFeedBanksToGetFeeds As DataTable
    Private moFeedTypesToGetFeed As DataTable
    Private muSourceToGetFeeds As mGlobal.SourceForFeed
    ''' <summary>
    ''' Declared as Long, like NoOfFeedsInUserFeedBank, which widens the Integer Count of the feed
    ''' list.
    ''' </summary>
    Private mlNoOfFeedsInMasterFeedBank As Long
    ''' <summary>
    ''' The field name is spelled msDataabsePath and must be used that way.
    ''' </summary>
    Private msDataabsePath As String
    Private moFeed_Header As DataTable
    Private moFeed_ChemicalComponents As DataTable
    Private moFeed_DefaultJalnenex As DataTable
    Private moFeed_ChemicalComponents_II As DataTable

    Private mlMaxCounter As Long
    Private moCompositesToGet As DataTable
    Private moCompositeToGetDetail As DataTable
    ''' <summary>
    ''' Raised through RaiseEvent. Only handlers attached with AddHandler or WithEvents receive it.
    ''' </summary>
    Public Event DisplayMessage As DisplayMessageEventHandler
    Private moUserFeedbankDatabase As cDatabase
    Private moLogDetls As cLogDetails
    ''' <summary>
    ''' Friend limits this setter to the same assembly. Being write-only, it can only overwrite
    ''' mbSaveFeedAsComposite and never read it back.
    ''' </summary>
    Friend WriteOnly Property SaveFeedAsComposite() As Boolean
        Set(ByVal value As Boolean)
            mbSaveFeedAsComposite = value
        End Set
    End Property

    ''' <summary>
    ''' As the Default property, instance(i) reads or sets this flag. The index is a zero-based
    ''' position in the feed list, and an index outside 0 to Count - 1 makes Collection(Of T) throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property IsFeedHasIndependentWkgPrice(ByVal iFeedIndex As Integer) As Boolean
        Get
            Return muaUserFeedbanksFeeds(iFeedIndex).bIdFeedHasIndependentWkgPrice
        End Get
        Set(ByVal value As Boolean)
            ' The entry is read out, changed and stored back at the same position. Item returns a
            ' copy when UserFeedbankFeeds is a value type, so without the write-back the change
            ' would be lost.
            Dim lTempFeedHasIndeptWkgPrice As UserFeedbankFeeds
            lTempFeedHasIndeptWkgPrice = muaUserFeedbanksFeeds.Item(iFeedIndex)
            lTempFeedHasIndeptWkgPrice.bIdFeedHasIndependentWkgPrice = value
            muaUserFeedbanksFeeds.Item(iFeedIndex) = lTempFeedHasIndeptWkgPrice
        End Set
    End Property
    ''' <summary>
    ''' Only stores the flag in mbSaveFromFeedList. Nothing here validates or reads it.
    ''' </summary>
    Public WriteOnly Property SaveFeedFromFeedList() As Boolean
        Set(ByVal value As Boolean)
            mbSaveFromFeedList = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the text as given, including Nothing or an empty string.
    ''' </summary>
    Public WriteOnly Property FeedSearchString() As String
        Set(ByVal value As String)
            msFeedSearchString = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the caller's DataTable reference, so later changes the caller makes to that table are
    ''' seen through moFeedBanksToGetFeeds.
    ''' </summary>
    Public WriteOnly Property FeedbanksToGetFeeds() As DataTable
        Set(ByVal value As DataTable)
            moFeedBanksToGetFeeds = value
        End Set
    End Property
    ''' <summary>
    ''' Counts only entries added to the per-feed list, for example by AddFeed, which creates the
    ''' list on its first successful call.
    ''' </summary>
    Public ReadOnly Property NoOfFeedsInUserFeedBank() As Long
        Get
            Return muaUserFeedbanksFeeds.Count
        End Get
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Uses the same copy, change and store-back steps as the independent-price setter, with the
    ''' same zero-based index and range rule.
    ''' </summary>
    Public WriteOnly Property IsFeedEdited(ByVal iFeedIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            Dim lTempFeedEdited As UserFeedbankFeeds
            lTempFeedEdited = muaUserFeedbanksFeeds.Item(iFeedIndex)
            lTempFeedEdited.bIsFeedEdited = value
            muaUserFeedbanksFeeds.Item(iFeedIndex) = lTempFeedEdited
        End Set
    End Property
    Friend WriteOnly Property OnlyWriteFeedHeader() As Boolean
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Stores the caller's DataTable reference in moFeedTypesToGetFeed, as FeedbanksToGetFeeds
    ''' does.
    ''' </summary>
    Public WriteOnly Property FeedTypesToGetFeed() As DataTable
        Set(ByVal value As DataTable)
            moFeedTypesToGetFeed = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the current value of msFeedListSavedMessage unchanged.
    ''' </summary>
    Public ReadOnly Property FeedListSavedMessage() As String
        Get
            Return msFeedListSavedMessage
        End Get
    End Property
    ''' <summary>
    ''' Overloads with the same parameters as the base call below. iFeedIndex is ByRef and is handed
    ''' straight to the base AddFeed, so any value the base writes there reaches the caller.
    ''' </summary>
    Public Overloads Function AddFeed(ByRef iFeedIndex As Integer, sFeedName As String, sSourceID As String,
                            sMillID As String, sSource As String) As Boolean

        ' Stays False unless the base add succeeds. The Finally block returns this value, so a
        ' thrown exception also yields False.
        Dim bReturnVal As Boolean = False

        Try
            ' The flag entry is appended only when the base class reports success, which keeps the
            ' flag list from growing for feeds the base rejected.
            If MyBase.AddFeed(iFeedIndex, sFeedName, sSourceID, sMillID,
                              sSource) = True Then
                bReturnVal = True

                ' Creates the list on the first successful add, so the indexed properties and
                ' NoOfFeedsInUserFeedBank depend on a list that exists.
                If muaUserFeedbanksFeeds Is Nothing Then
                    muaUserFeedbanksFeeds = New Collection(Of UserFeedbankFeeds)()
                End If
                ' Every new entry starts with the feed marked available in the mill, priced
                ' independently and edited. Callers clear these flags later through the indexed
                ' setters.
                Dim laTempFeedHeaderDetails As New UserFeedbankFeeds()
                laTempFeedHeaderDetails.sFeedSource = sSource
                laTempFeedHeaderDetails.bIdFeedAvailableInMill = True
                laTempFeedHeaderDetails.bIdFeedHasIndependentWkgPrice = True
                laTempFeedHeaderDetails.bIsFeedEdited = True

                ' Stores a one-based number taken before Add. For an empty list, Count is 0, so
                ' the first entry gets iFeedIndex 1 but sits at position 0, the index the indexed
                ' properties use.
                laTempFeedHeaderDetails.iFeedIndex = muaUserFeedbanksFeeds.Count + 1
                muaUserFeedbanksFeeds.Add(laTempFeedHeaderDetails)

            Else

            End If


        Catch ex As Exception
            ' The error goes to moException instead of being rethrown, so callers see only a False
            ' result.
            moException.HandleException(ex)
        Finally
            ' Setting the result in Finally returns bReturnVal on every path, including after an
            ' exception has been handled.
            AddFeed = bReturnVal
        End Try

    End Function
End Class
