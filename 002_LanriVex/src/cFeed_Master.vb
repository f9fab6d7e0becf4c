' Declares the text keys for every feed property of the feed master class. The keys are grouped by
' constant prefix: general, protein, carbohydrate, fat, fat digestibility, amino acid, mineral,
' vitamin, rate, additive, bioavailability, optimization, mycotoxin, record details and table
' names. It also declares the DataTable and collection fields that hold feed rows and selections,
' a block of native function bindings, and write-only properties whose setters only store a flag
' or index without checking or acting on it. With Option Strict Off, late binding and implicit
' narrowing conversions compile, so type mismatches in this class show up at run time instead of
' at compile time.
Option Strict Off
Imports PriroZo
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ZenroMex.SSIMsgBox
Imports TORTANO.clsExportToExcel
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Drawing

Partial Public Class cFeed_Master
    Inherits cFeed

#Region "CONSTANT FOR FEED PROPERTIES"
    ''' <summary>
    ''' Each constant's value is the exact key text, and for this group it equals the part of the
    ''' constant name after the prefix. Renaming a constant leaves the key unchanged, but editing
    ''' its quoted value changes the key every user of the constant sees.
    ''' </summary>
    Private Const msGeneral_DM As String = "DM"
    Private Const msGeneral_Conc As String = "Conc"
    Private Const msGeneral_Forage As String = "Forage"
    Private Const msGeneral_Density As String = "Density"
    ''' <summary>
    ''' The value keeps its mixed case, with a lower-case l after NE, so a case-sensitive comparison
    ''' must match it exactly.
    ''' </summary>
    Private Const msGeneral_NEl_3X As String = "NEl_3X"

    Private Const msGeneral_Vegetable_Fat As String = "Vegetable_Fat"
    Private Const msGeneral_Animal_Protein As String = "Animal_Protein"

    'added for ssi feed import
    Private Const msGeneral_Inputted_NEg As String = "Inputted_NEg"
    ''' <summary>
    ''' Inputted_NEg, Inputted_NEm and Inputted_TDN are three independent keys, and the Inputted_
    ''' prefix is part of each stored value, not just of the constant name.
    ''' </summary>
    Private Const msGeneral_Inputted_NEm As String = "Inputted_NEm"
    Private Const msGeneral_Inputted_TDN As String = "Inputted_TDN"
    Private Const msGeneral_Salt As String = "Salt"
    Private Const msGeneral_TSI As String = "TSI"
    ''' <summary>
    ''' The key is spelled Gosypol; any lookup has to use that exact text.
    ''' </summary>
    Private Const msGeneral_Gosypol As String = "Gosypol"
    Private Const msGeneral_Urea As String = "Urea"
    ''' <summary>
    ''' CP_NPN is a key of its own, separate from the protein keys CP and NPN declared below;
    ''' reading one of the three never yields the others.
    ''' </summary>
    Private Const msGeneral_CP_NPN As String = "CP_NPN"
    Private Const msGeneral_UNDF As String = "UNDF"
    ''' <summary>
    ''' dStarch2 and dStarch7 differ only in their digit, so a mistyped digit silently addresses the
    ''' other entry.
    ''' </summary>
    Private Const msGeneral_dStarch2 As String = "dStarch2"
    Private Const msGeneral_dStarch7 As String = "dStarch7"
    ''' <summary>
    ''' DNDF_X begins with an upper-case D, while dNDF_In_Vitro_Hours and the dNDF_ hour keys in the
    ''' rates group begin lower-case, so a case-sensitive search for one prefix misses the other.
    ''' </summary>
    Private Const msGeneral_DNDF_X As String = "DNDF_X"
    Private Const msGeneral_dNDF_In_Vitro_Hours As String = "dNDF_In_Vitro_Hours"
    ''' <summary>
    ''' The two calibration keys are independent, so one can be set without the other.
    ''' </summary>
    Private Const msGeneral_Calibrate_Starch As String = "Calibrate_Starch"
    Private Const msGeneral_Calibrate_Fiber As String = "Calibrate_Fiber"
    'added for ssi feed import

    Private Const msGeneral_GPN As String = "GPN"
    ''' <summary>
    ''' GPN and FPN form a pair of separate keys with the same shape.
    ''' </summary>
    Private Const msGeneral_FPN As String = "FPN"

    ''' <summary>
    ''' The group prefix is spelled msProtine_ in the constant names; the values are the bare
    ''' abbreviations without any prefix.
    ''' </summary>
    Private Const msProtine_CP As String = "CP"
    Private Const msProtine_SP As String = "SP"
    Private Const msProtine_NPN As String = "NPN"
    Private Const msProtine_ADIP As String = "ADIP"
    Private Const msProtine_NDIP As String = "NDIP"
    'ssi feed import
    Private Const msProtine_NDIP_CP As String = "NDIP_CP"
    Private Const msProtine_NDIP_DM As String = "NDIP_DM"
    'ssi feed import
    Private Const msProtine_RUP As String = "RUP"

    ''' <summary>
    ''' In most carbohydrate keys the value equals the name suffix. Other_OAs is stored as OtherOAs
    ''' and Soluble_Fiber as SolFiber, so search by the quoted value rather than by the constant
    ''' name.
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
    ''' Lignin_NDF, Lignin_DM and Lignin are three separate keys; none is derived from another here.
    ''' </summary>
    Private Const msCHO_Lignin_NDF As String = "Lignin_NDF"
    Private Const msCHO_Lignin_DM As String = "Lignin_DM"
    Private Const msCHO_Lignin As String = "Lignin"
    ''' <summary>
    ''' ASH is all upper-case here, while the fat-digestibility group uses Ash_ID; the two are
    ''' unrelated keys despite the shared word.
    ''' </summary>
    Private Const msCHO_ASH As String = "ASH"
    Private Const msCHO_NFC As String = "NFC"

    ''' <summary>
    ''' EE, TFA_EE and TFA_DM are three keys. Together with Glycerol they are the only fat keys that
    ''' have no matching _ID key in the fat-digestibility group.
    ''' </summary>
    Private Const msFAT_EE As String = "EE"
    Private Const msFAT_TFA_EE As String = "TFA_EE"
    Private Const msFAT_TFA_DM As String = "TFA_DM"
    Private Const msFAT_Glycerol As String = "Glycerol"
    ''' <summary>
    ''' Fatty-acid keys keep the C-number form with underscores. Each of them has a partner in the
    ''' fat-digestibility group formed by appending _ID, for example C14_0 pairs with C14_0_ID.
    ''' </summary>
    Private Const msFAT_C12_0 As String = "C12_0"
    Private Const msFAT_C14_0 As String = "C14_0"
    Private Const msFAT_C16_0 As String = "C16_0"
    Private Const msFAT_C16_1 As String = "C16_1"

    Private Const msFAT_C18_0 As String = "C18_0"
    ''' <summary>
    ''' C18_1_Trans and C18_1_Cis differ only in the last segment, so both must be carried wherever
    ''' one of them is.
    ''' </summary>
    Private Const msFAT_C18_1_Trans As String = "C18_1_Trans"
    Private Const msFAT_C18_1_Cis As String = "C18_1_Cis"
    Private Const msFAT_C18_2 As String = "C18_2"
    Private Const msFAT_C18_3 As String = "C18_3"
    ''' <summary>
    ''' The value drops the underscore of the name, so it is OtherLipid; its partner key is
    ''' OtherLipid_ID.
    ''' </summary>
    Private Const msFAT_Other_Lipid As String = "OtherLipid"

    ''' <summary>
    ''' DHA, EPA, C18_4 and DPA each have an _ID partner, declared at the end of the
    ''' fat-digestibility group in a different order.
    ''' </summary>
    Private Const msFAT_DHA As String = "DHA"
    Private Const msFAT_EPA As String = "EPA"
    Private Const msFAT_C18_4 As String = "C18_4"
    Private Const msFAT_DPA As String = "DPA"

    ''' <summary>
    ''' Fat_ID, LipolysisRate, AdjFactor and Ash_ID have no partner in the fat group. Every other
    ''' key in this group is a fat-group key with _ID appended.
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
    ''' <summary>
    ''' These two values are written in camel case with no underscore, unlike the rest of the group.
    ''' </summary>
    Private Const msIDFAT_Lipolysis_Rate As String = "LipolysisRate"
    Private Const msIDFAT_Adj_Factor As String = "AdjFactor"
    Private Const msIDFAT_Ash As String = "Ash_ID"
    Private Const msIDFAT_C18_4_ID As String = "C18_4_ID"
    Private Const msIDFAT_DHA_ID As String = "DHA_ID"
    Private Const msIDFAT_EPA_ID As String = "EPA_ID"
    Private Const msIDFAT_DPA_ID As String = "DPA_ID"

    ''' <summary>
    ''' The three-letter amino-acid keys are upper-case and equal to their name suffixes.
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
    Private Const msAA_TRP As String = "TRP" 'feed import 	
    ''' <summary>
    ''' Leucine, Isoleucine and Valine are distinct keys from LEU, ILE and VAL, so code reading one
    ''' spelling does not see values stored under the other.
    ''' </summary>
    Private Const msAA_Leucine As String = "Leucine"
    Private Const msAA_Isoleucine As String = "Isoleucine"
    Private Const msAA_Valine As String = "Valine"

    ''' <summary>
    ''' Mineral keys are element symbols rather than the words in the constant names, so Phosphors
    ''' gives P and Cobolt gives Co. Several keys are single letters (P, K, S, I), so search by the
    ''' quoted value.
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
    ''' <summary>
    ''' P_avail, Organic_Fe and Molybdenum break the symbol pattern. Molybdenum is spelled out, and
    ''' only iron's organic key lives in this group with an Organic_ prefix.
    ''' </summary>
    Private Const msMineral_P_avail As String = "P_avail"
    Private Const msMineral_Organic_Fe As String = "Organic_Fe"
    Private Const msMineral_Molybdenum As String = "Molybdenum"

    ''' <summary>
    ''' VitA, VitD and VitE carry no underscore, while Vit_C and Vit_B12 do. Natural_Vit_E is a key
    ''' separate from VitE.
    ''' </summary>
    Private Const msVit_Vitamin_A As String = "VitA"
    Private Const msVit_Vitamin_D As String = "VitD"
    Private Const msVit_Vitamin_E As String = "VitE"
    Private Const msVit_Niacin As String = "Niacin"
    Private Const msVit_Biotin As String = "Biotin"
    Private Const msVit_Choline As String = "Choline"
    ''' <summary>
    ''' The organic mineral keys in this group use the short Org_ prefix, unlike Organic_Fe in the
    ''' mineral group.
    ''' </summary>
    Private Const msVit_Chromium As String = "Chromium"
    Private Const msVit_Organic_Chromium As String = "Org_Chromium"
    Private Const msVit_Organic_Zinc As String = "Org_Zinc"
    Private Const msVit_Organic_Copper As String = "Org_Copper"
    Private Const msVit_Organic_Manganese As String = "Org_Manganese"
    Private Const msVit_Organic_Selenium As String = "Org_Selenium"
    Private Const msVit_Organic_Cobalt As String = "Org_Cobalt"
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
    ''' The rate keys cover eight carbohydrate fractions (A1 to A4, B1 to B3 and C) and five protein
    ''' fractions (A, B1 to B3 and C), each ending in _kd.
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
    ''' These thirteen keys match the rate keys one to one, with _kd replaced by _ID. For example,
    ''' CHO_B2_kd pairs with CHO_B2_ID and PROT_C_kd with PROT_C_ID.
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
    ''' Every additive key's value equals its name suffix, and each additive is a separate entry
    ''' even where two names could refer to related products.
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
    ''' Each value is a mineral or vitamin key followed by _BioAvail; for example, Ca becomes
    ''' Ca_BioAvail and VitE becomes VitE_BioAvail. This covers the fourteen symbol minerals and
    ''' vitamins A, D and E.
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
    Private Const msBioAvails_VitA As String = "VitA_BioAvail"
    Private Const msBioAvails_VitD As String = "VitD_BioAvail"
    Private Const msBioAvails_VitE As String = "VitE_BioAvail"
    ''' <summary>
    ''' The two DCAD keys do not follow the _BioAvail suffix pattern even though they sit in this
    ''' group.
    ''' </summary>
    Private Const msBioAvails_Inputted_DCAD1 As String = "Inputted_DCAD1"
    Private Const msBioAvails_Inputted_DCAD2 As String = "Inputted_DCAD2"

    ''' <summary>
    ''' Six codes (LDC, LBC, DC, RH, GF, DP) each get a default key here, plus a min and a max key
    ''' below. LDC's value is spelled DefaultAmt with an upper-case D, while the other five use
    ''' defaultAmt, so a case-sensitive match must use each text exactly.
    ''' </summary>
    Private Const msOptimize_LDC_default As String = "LDC_DefaultAmt"
    Private Const msOptimize_LBC_default As String = "LBC_defaultAmt"
    Private Const msOptimize_DC_default As String = "DC_defaultAmt"
    Private Const msOptimize_RH_default As String = "RH_defaultAmt"
    Private Const msOptimize_GF_default As String = "GF_defaultAmt"
    Private Const msOptimize_DP_default As String = "DP_defaultAmt"

    ''' <summary>
    ''' Min keys end in _Opt_Min for the same six codes. For RH, the full triple is RH_defaultAmt,
    ''' RH_Opt_Min and RH_Opt_Max.
    ''' </summary>
    Private Const msOptimize_LDC_Min As String = "LDC_Opt_Min"
    Private Const msOptimize_LBC_Min As String = "LBC_Opt_Min"
    Private Const msOptimize_DC_Min As String = "DC_Opt_Min"
    Private Const msOptimize_RH_Min As String = "RH_Opt_Min"
    Private Const msOptimize_GF_Min As String = "GF_Opt_Min"
    Private Const msOptimize_DP_Min As String = "DP_Opt_Min"

    ''' <summary>
    ''' Max keys complete the triple for each code, so adding a new code means adding all three
    ''' constants.
    ''' </summary>
    Private Const msOptimize_LDC_Max As String = "LDC_Opt_Max"
    Private Const msOptimize_LBC_Max As String = "LBC_Opt_Max"
    Private Const msOptimize_DC_Max As String = "DC_Opt_Max"
    Private Const msOptimize_RH_Max As String = "RH_Opt_Max"
    Private Const msOptimize_GF_Max As String = "GF_Opt_Max"
    Private Const msOptimize_DP_Max As String = "DP_Opt_Max"

    ''' <summary>
    ''' Name, SourceID and Mill_ID are record-detail keys rather than nutrient keys.
    ''' </summary>
    Private Const msFeedName As String = "Name"
    Private Const msSourceID As String = "SourceID"
    Private Const msMill_ID As String = "Mill_ID"

    ''' <summary>
    ''' Source and SourceID are two separate keys that differ only by the ID suffix.
    ''' </summary>
    Private Const msSource As String = "Source"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msEditedBy As String = "EditedBy"
    ''' <summary>
    ''' Price has its own date key, Price_LastUpdateDate, kept separate from the record-wide
    ''' LastUpdateDate key.
    ''' </summary>
    Private Const msFeedPrice As String = "Price"
    Private Const msFeedIWP As String = "IWP"
    Private Const msFeedUnlockable As String = "Unlockable"
    Private Const msFeedPWD As String = "PWD"
    ''' <summary>
    ''' The value is plural, Notes, while the constant name is singular.
    ''' </summary>
    Private Const msFeedNote As String = "Notes"
    ''' <summary>
    ''' The value "JALNENEX_SourceID" differs from the constant name, so search by this text.
    ''' </summary>
    Private Const msFeedJALNENEX_ID As String = "JALNENEX_SourceID"
    Private Const msPriceLastUpdateDate As String = "Price_LastUpdateDate"
    ''' <summary>
    ''' The value IsPurchased differs from the constant name's wording.
    ''' </summary>
    Private Const msFeedPurchased As String = "IsPurchased"
    Private Const msFeedLab As String = "Lab"
    Private Const msFeedLabSampleID As String = "LabSampleID"
    ''' <summary>
    ''' The value is LabSubmissionDate, which does not match the constant name, so search by the
    ''' value.
    ''' </summary>
    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"
    Private Const msTAG_ID As String = "TAG_ID"
    ''' <summary>
    ''' Four numbered alternate-ID keys run from ALT_ID_1 to ALT_ID_4.
    ''' </summary>
    Private Const msALT_ID_1 As String = "ALT_ID_1"
    Private Const msALT_ID_2 As String = "ALT_ID_2"
    Private Const msALT_ID_3 As String = "ALT_ID_3"
    Private Const msALT_ID_4 As String = "ALT_ID_4"
    Private Const msProduct_Type As String = "Product_Type"
    Private Const msJALNENEX_Name As String = "JALNENEX_Name"
    Private Const msJALNENEX_CreateDate As String = "JALNENEX_CreateDate"
    ''' <summary>
    ''' The value is Display_Formula, which shares no wording with the constant name.
    ''' </summary>
    Private Const msDisplayNutrientSpecs As String = "Display_Formula"
    ''' <summary>
    ''' Both defaults hold the same text, NONE, so comparing a stored value against it cannot tell
    ''' whether the name default or the source-ID default was used.
    ''' </summary>
    Private Const msDefaultJALNENEXName As String = "NONE"
    Private Const msDefaultJALNENEXSourceID As String = "NONE"

    ''' <summary>
    ''' The msTable_ constants give the four numbered or plain Feeds names plus Default_Jalnenex.
    ''' The third data table's constant comes after the default-amounts one.
    ''' </summary>
    Private Const msTable_Feeds As String = "Feeds"
    Private Const msTable_Feeds_Data1 As String = "Feeds_Data_1"
    Private Const msTable_Feeds_Data2 As String = "Feeds_Data_2"
    ''' <summary>
    ''' The table name "Default_Jalnenex" does not follow the constant name; search by this text.
    ''' </summary>
    Private Const msTable_Feeds_DefAmounts As String = "Default_Jalnenex"
    Private Const msTable_Feeds_Data3 As String = "Feeds_Data_3" 'v2.2.3

    ''' <summary>
    ''' Mycotoxin key values equal their name suffixes. Aflatoxins B1, B2, G1 and G2, the three
    ''' fumonisins, and the DON variants are each separate keys.
    ''' </summary>
    Private Const msMycotoxin_Aflatoxin_B1 As String = "Aflatoxin_B1" 'v2.2.3
    Private Const msMycotoxin_Aflatoxin_B2 As String = "Aflatoxin_B2" 'v2.2.3
    Private Const msMycotoxin_Aflatoxin_G1 As String = "Aflatoxin_G1" 'v2.2.3
    Private Const msMycotoxin_Aflatoxin_G2 As String = "Aflatoxin_G2" 'v2.2.3
    Private Const msMycotoxin_Vomitoxin As String = "Vomitoxin" 'v2.2.3
    Private Const msMycotoxin_DON_3_Acetyl As String = "DON_3_Acetyl" 'v2.2.3
    Private Const msMycotoxin_DON_15_Acetyl As String = "DON_15_Acetyl" 'v2.2.3
    Private Const msMycotoxin_Zearalenone As String = "Zearalenone" 'v2.2.3
    Private Const msMycotoxin_Ochratoxin As String = "Ochratoxin" 'v2.2.3
    Private Const msMycotoxin_T2 As String = "T2" 'v2.2.3
    Private Const msMycotoxin_Fumonisin_B1 As String = "Fumonisin_B1" 'v2.2.3
    Private Const msMycotoxin_Fumonisin_B2 As String = "Fumonisin_B2" 'v2.2.3
    Private Const msMycotoxin_Fumonisin_B3 As String = "Fumonisin_B3" 'v2.2.3
    Private Const msMycotoxin_Mold As String = "Mold" 'v2.2.3
    Private Const msMycotoxin_Ergot As String = "Ergot" 'v2.2.3
    Private Const msMycotoxin_Slaframine As String = "Slaframine" 'v2.2.3
    Private Const msMycotoxin_Patulin As String = "Patulin" 'v2.2.3
    Private Const msMycotoxin_Citrinin As String = "Citrinin" 'v2.2.3

    'Default lab type value
    Private Const msLabType_DairyOne As String = "DairyOne"
    ''' <summary>
    ''' Lab-type values mostly equal the name suffix. The last one is all lower-case and starts with
    ''' a digit, and one value contains a space, so compare against these constants rather than
    ''' retyped text.
    ''' </summary>
    Private Const msLabType_DairyLand As String = "DairyLand"
    Private Const msLabType_CVAS As String = "CVAS"
    Private Const msLabType_Rock_River As String = "Rock River"
    Private Const msLabType_Other As String = "Other"
    Private Const msLabType_3RLab As String = "3rlab"

    'Default quality value
    Private Const mnValue_DairyOne As Single = 4.9
    ''' <summary>
    ''' Each mnValue_ constant pairs by suffix with a msLabType_ key. These values are Single: 2.5,
    ''' 3.0 and 4.0 are exact, but 4.9 has no exact Single form, so widened to Double it becomes
    ''' about 4.9000000954 and does not equal the Double 4.9.
    ''' </summary>
    Private Const mnValue_DairyLand As Single = 2.5
    Private Const mnValue_CVAS As Single = 2.5
    Private Const mnValue_Rock_River As Single = 3.0
    Private Const mnValue_Other As Single = 4.0
    Private Const mnValue_3RLab As Single = 3.0 'v2.4.0

    ''' <summary>
    ''' The dNDF keys cover 12, 30, 120 and 240 hours here, with 72 hours declared further down.
    ''' uNDF_For_CHO_C and Use_UN_Ross are keys of their own.
    ''' </summary>
    Private Const msRates_uNDF_For_CHO_C As String = "uNDF_For_CHO_C"
    Private Const msRates_dNDF_12HR As String = "dNDF_12HR"
    Private Const msRates_dNDF_30HR As String = "dNDF_30HR"
    Private Const msRates_dNDF_120HR As String = "dNDF_120HR"
    Private Const msRates_dNDF_240HR As String = "dNDF_240HR"
    Private Const msRates_Use_UN_Ross As String = "Use_UN_Ross"
    'v2.1.0
    'these 3 Rates constain will be saved in Composite_data2 table of JALNENEX database and Composite_Full_data2,Composite_Short_Data2 table in Fed.txn file 
    Private Const msRates_RUN_Ross As String = "RUN_Ross"
    Private Const msRates_IUN_Ross As String = "IUN_Ross"
    Private Const msRates_dNDF_72HR As String = "dNDF_72HR"


    ''' <summary>
    ''' This second optimization set uses six more codes (LS, LG, DS, DG, GS, GG). All six default
    ''' values use the lower-case defaultAmt spelling.
    ''' </summary>
    Private Const msOptimize_LS_default As String = "LS_DefaultAmt"
    Private Const msOptimize_LG_default As String = "LG_defaultAmt"
    Private Const msOptimize_DS_default As String = "DS_defaultAmt"
    Private Const msOptimize_DG_default As String = "DG_defaultAmt"
    Private Const msOptimize_GS_default As String = "GS_defaultAmt"
    Private Const msOptimize_GG_default As String = "GG_defaultAmt"
    'v2.4.0
    Private Const msOptimize_LS_Min As String = "LS_Opt_Min"
    ''' <summary>
    ''' The min keys for the second set follow the _Opt_Min pattern of the first set, code for code.
    ''' </summary>
    Private Const msOptimize_LG_Min As String = "LG_Opt_Min"
    Private Const msOptimize_DS_Min As String = "DS_Opt_Min"
    Private Const msOptimize_DG_Min As String = "DG_Opt_Min"
    Private Const msOptimize_GS_Min As String = "GS_Opt_Min"
    Private Const msOptimize_GG_Min As String = "GG_Opt_Min"
    ''' <summary>
    ''' The max keys close each triple of the second set, matching the default and min keys by code.
    ''' </summary>
    Private Const msOptimize_LS_Max As String = "LS_Opt_Max"
    Private Const msOptimize_LG_Max As String = "LG_Opt_Max"
    Private Const msOptimize_DS_Max As String = "DS_Opt_Max"
    Private Const msOptimize_DG_Max As String = "DG_Opt_Max"
    Private Const msOptimize_GS_Max As String = "GS_Opt_Max"
    Private Const msOptimize_GG_Max As String = "GG_Opt_Max"
#End Region
#Region "PROPERTIES"
    ''' <summary>
    ''' These reference-type fields start as Nothing and stay that way until assigned, so any member
    ''' use before assignment throws a NullReferenceException. Whatever is stored persists on the
    ''' instance across calls.
    ''' </summary>
    Private moMillIDsToGetFeed As DataTable
    Private moFeedTypesToGetFeed As DataTable
    Private moGroupIdsToGetFeedChemaiclComponent As DataTable
    Private muSourceToGetFeeds As SourceForFeed
    ''' <summary>
    ''' Long here is the 64-bit VB.NET integer.
    ''' </summary>
    Private mlNoOfFeedsInMasterFeedBank As Long
    Private moSelectedFeedsToSaveInList As DataTable
    Private msDataabsePath As String

    ''' <summary>
    ''' moFeed_Data1 to moFeed_Data3 and moFeed_DefaultJalnenex parallel, by name, the Feeds_Data_1
    ''' to Feeds_Data_3 and Default_Jalnenex table constants.
    ''' </summary>
    Private moFeed_Header As DataTable
    Private moFeed_Data1 As DataTable
    Private moFeed_Data2 As DataTable
    Private moFeed_Data3 As DataTable
    Private moFeed_DefaultJalnenex As DataTable


    'added on 17th dec 2014
    Private moFeedsTobeDeleted As DataTable
    'added for feed import
    Private muSearchInColumn As SearchInColumn

    Private moFeedsToGet As DataTable
    ''' <summary>
    ''' This is a Collection(Of MasterFeeds) from System.Collections.ObjectModel and is Nothing
    ''' until a collection is assigned.
    ''' </summary>
    Private mColDeletedFeeds As Collection(Of MasterFeeds) 'v2.4.0

    Private moCompositeAsFeed As DataTable
    Private moCompositeToUpdate As DataTable
    'Field Boolean to check if the duplicate feed is added from the class
    Private moMasterComposites As cComposite_Master 'v2.3.0
    ''' <summary>
    ''' Like the other DataTable fields, it starts as Nothing.
    ''' </summary>
    Private moMasterFeedChanged As DataTable 'v2.3.0
    'for v2.3.1


    'Added for review comments

    'for v2.4.0
#End Region

    ''' <summary>
    ''' Until assigned, this holds 0, the default for a Single field.
    ''' </summary>
    Private mnFBVersion As Single 'v2.5.0 Used to import feeds based on FB version 'v2.6 68

    ''' <summary>
    ''' These Declare statements bind to native entry points by name. Without an Ansi, Unicode or
    ''' Auto modifier, String arguments are marshaled as ANSI.
    ''' </summary>
    Private Declare Function vensim_be_quiet Lib "vendlx32.dll" (ByVal quietflag As Long) As Long
    Private Declare Function vensim_check_status Lib "vendlx32.dll" () As Long
    Private Declare Function vensim_command Lib "vendlx32.dll" (ByVal Vcommand As String) As Long
    Private Declare Function vensim_continue_simulation Lib "vendlx32.dll" (ByVal number_time_step As Long) As Long
    Private Declare Function vensim_finish_simulation Lib "vendlx32.dll" () As Long
    ''' <summary>
    ''' varvals and timevals are passed ByRef, so the native side receives addresses and can write
    ''' into the caller's variables. The numeric arguments in the other declarations are ByVal and
    ''' carry nothing back.
    ''' </summary>
    Private Declare Function vensim_get_data Lib "vendlx32.dll" (ByVal filename As String, ByVal varname As String, ByVal timename As String, ByRef varvals As Single, ByRef timevals As Single, ByVal maxpoints As Integer) As Long
    Private Declare Function vensim_get_dpval Lib "vendlx32.dll" (ByVal varname As String, ByVal varval As Double) As Long
    Private Declare Function vensim_get_dpvecvals Lib "vendlx32.dll" (ByVal vecoff As Long, ByVal varvals As Double, ByVal veclen As Long) As Long
    Private Declare Function vensim_get_info Lib "vendlx32.dll" (ByVal infowanted As Long, ByVal buf As String, ByVal maxbuflen As Long) As Long
    Private Declare Function vensim_get_sens_at_time Lib "vendlx32.dll" (ByVal filename As String, ByVal varname As String, ByVal timename As String, ByVal attime As Single, ByVal vals As Single, ByVal maxpoint As Long) As Long
    Private Declare Function vensim_get_substring Lib "vendlx32.dll" (ByVal fullstring As String, ByVal frompos As Long, ByVal buf As String, ByVal maxbuflen As Long) As Long
    Private Declare Function vensim_get_val Lib "vendlx32.dll" (ByVal varname As String, ByVal varval As Single) As Integer
    Private Declare Function vensim_get_varattrib Lib "vendlx32.dll" (ByVal varname As String, ByVal attrib As Long, ByVal buf As String, ByVal maxbuflen As Long) As Long
    Private Declare Function vensim_get_varnames Lib "vendlx32.dll" (ByVal filter As String, ByVal vartype As Long, ByVal buf As String, ByVal maxbuflen As Long) As Long
    Private Declare Function vensim_get_varoff Lib "vendlx32.dll" (ByVal varname As String) As Long
    Private Declare Function vensim_get_vecvals Lib "vendlx32.dll" (ByVal vecoff As Long, ByVal varvals As Single, ByVal nelm As Long) As Long
    ''' <summary>
    ''' This is the one binding that takes an IntPtr, used for a window handle, and it returns
    ''' Integer.
    ''' </summary>
    Private Declare Function vensim_set_parent_window Lib "vendlx32.dll" (ByVal vwidnow As IntPtr, ByVal r1 As Integer, ByVal r2 As Integer) As Integer
    Private Declare Function vensim_show_sketch Lib "vendlx32.dll" (ByVal viewnum As Long, ByVal wantscroll As Long, ByVal zoompercent As Long, ByVal Vwindow As Long) As Long
    Private Declare Function vensim_start_simulation Lib "vendlx32.dll" (ByVal loadfirst As Integer, ByVal game As Long, ByVal overwrite As Long) As Long
    Private Declare Function vensim_tool_command Lib "vendlx32.dll" (ByVal Vcommand As String, ByVal Vwindow As Long, ByVal iswip As Long) As Long


    ''' <summary>
    ''' Write-only, so reading the property is a compile error; assignment only stores the value in
    ''' mbSkipUnitConversion.
    ''' </summary>
    Public WriteOnly Property SkipUnitConversion() As Boolean 'v2.5.0
        Set(ByVal Value As Boolean)
            mbSkipUnitConversion = Value
        End Set
    End Property


    ''' <summary>
    ''' The backing field is mbImportOnlyFeedPrices, whose name differs from the property's, so
    ''' search by the field name.
    ''' </summary>
    Public WriteOnly Property ImportOnlyPrices() As Boolean 'v2.5.0
        Set(ByVal Value As Boolean)
            mbImportOnlyFeedPrices = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the value in mbUpdateCompositeForanyFeedChange, which has a lower-case "any".
    ''' </summary>
    Public WriteOnly Property UpdateCompositeForAnyFeedChange() As Boolean 'v2.3.0
        Set(ByVal Value As Boolean)
            mbUpdateCompositeForanyFeedChange = Value
        End Set
    End Property

    'Added for v2.3.1
    Public WriteOnly Property CopiedFeedIndex(ByVal iFeedIndex As Integer) As Integer
        Set(ByVal Value As Integer)
            ' The entry is read into a local, its iCopiedFeedIndex is set, and it is stored back
            ' at the same index, so the change reaches the collection whether MasterFeeds is a
            ' value or reference type. Called as CopiedFeedIndex(2) = 5, it sets entry 2's copied
            ' index to 5.
            Dim uMasterFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            uMasterFeed.iCopiedFeedIndex = Value
            muaMasterFeeds.Item(iFeedIndex) = uMasterFeed
        End Set
    End Property

    ''' <summary>
    ''' Friend limits this property to the same assembly. It stores the value in
    ''' mbIsFeedAddedFromClass, whose name differs from the property's.
    ''' </summary>
    Friend WriteOnly Property CheckDuplicateFeed() As Boolean
        Set(ByVal value As Boolean)
            mbIsFeedAddedFromClass = value
        End Set
    End Property

    ''' <summary>
    ''' Also Friend and write-only; assignment stores the value in mbSaveFeedAsComposite and does
    ''' nothing else.
    ''' </summary>
    Friend WriteOnly Property SaveFeedAsComposite() As Boolean
        'Used to save feed as a composite v2.5.0
        Set(ByVal value As Boolean)
            mbSaveFeedAsComposite = value
        End Set
    End Property

End Class
