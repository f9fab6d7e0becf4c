' Holds one feed's composition and feeding values as plain numbers, grouped by prefix into
' general, protein, carbohydrate, fat, amino acid, mineral, vitamin, rate, digestibility,
' additive, availability, optimizer bound and mycotoxin values. Data enters through a property's
' Set, which overwrites one private field, and leaves through its Get, which returns that same
' field. No member reads or changes any other field, so nothing is derived, checked or kept
' consistent here, and no call order is required. Until set, Single fields read 0 and Boolean
' fields read False. Option Strict Off lets callers assign Doubles, Integers or numeric strings,
' which are narrowed to Single on entry.
Option Strict Off
Option Explicit On
''' <summary>
''' Class-level Dim declares Private fields, so outside code reaches the values only through the
''' properties below. An instance is a reference object: two variables holding the same instance see
''' each other's writes, so a caller that wants an independent copy must create a new instance and
''' set every property on it. The default constructor leaves every field at its type default, and
''' that cannot be told apart from a feed whose value really is 0.
''' </summary>
Public Class cFeedChemicalComponent

    'Holds the values for a feed's chemical components
    Dim mnGeneral_DM As Single

    ''' <summary>
    ''' Kept apart from mnGeneral_Forage with no link between them. Setting one never changes the
    ''' other, so any rule that the two make up a whole is left to whoever sets them.
    ''' </summary>
    Dim mnGeneral_Conc As Single

    ''' <summary>
    ''' Stored on whatever scale the caller uses. Nothing bounds it, so 0.45 and 45 are both
    ''' accepted and returned unchanged.
    ''' </summary>
    Dim mnGeneral_Forage As Single 'forage, non-cereal grain
    ''' <summary>
    ''' Independent of mnGeneral_DM. No value in this class is ever scaled by density or by dry
    ''' matter, so setting either leaves every other field as it was.
    ''' </summary>
    Dim mnGeneral_Density As Single

    ''' <summary>
    ''' Only the General_NEl_3X setter writes this field, so the calculated value named in the note
    ''' has to arrive from outside. Until a caller stores it, the getter returns 0.
    ''' </summary>
    Dim mnGeneral_NEl_3X As Single 'Holds the calculated NEl @ 3X input
    Dim mnGeneral_Vegetable_Fat As Single 'Holds the plant material that creates fat
    Dim mnGeneral_Animal_Protein As Single 'Animal based protein
    ''' <summary>
    ''' The three inputted energy values sit beside the calculated NEl field, and no flag says which
    ''' one applies. An input of 0 and an input never made both read back as 0.
    ''' </summary>
    Dim mnGeneral_Inputted_NEg As Single
    Dim mnGeneral_Inputted_NEm As Single
    Dim mnGeneral_Inputted_TDN As Single
    ''' <summary>
    ''' Separate from mnMineral_Sodium and mnMineral_Chlorine. Setting salt adds nothing to either
    ''' of those mineral fields.
    ''' </summary>
    Dim mnGeneral_Salt As Single
    Dim mnGeneral_TSI As Single 'tissue starch or tissue sugars
    Dim mnGeneral_Gosypol As Single
    ''' <summary>
    ''' Urea, the NPN share of protein and mnProtine_CP are three separate fields. None is derived
    ''' from the others, so changing urea leaves CP_NPN and CP exactly as they were.
    ''' </summary>
    Dim mnGeneral_Urea As Single
    Dim mnGeneral_CP_NPN As Single
    ''' <summary>
    ''' Not tied to mbRates_uNDF_For_CHO_C or to the dNDF hour readings. The switch and the readings
    ''' are stored near it but never change it.
    ''' </summary>
    Dim mnGeneral_UNDF As Single
    ''' <summary>
    ''' Written only by its own setter and not computed from the dNDF rate readings or from
    ''' mnCHO_NDF.
    ''' </summary>
    Dim mnGeneral_DNDF_X As Single
    ''' <summary>
    ''' Two separate starch readings. Nothing orders or interpolates them, so dStarch7 may be stored
    ''' below dStarch2 without any error.
    ''' </summary>
    Dim mnGeneral_dStarch2 As Single
    Dim mnGeneral_dStarch7 As Single
    ''' <summary>
    ''' Stored apart from the fixed-hour readings mnRates_dNDF_12HR through mnRates_dNDF_240HR.
    ''' Setting an hour count here neither selects nor changes any of them.
    ''' </summary>
    Dim mnGeneral_dNDF_In_Vitro_Hours As Single 'hours the material was incubated in the in vitro studies

    ''' <summary>
    ''' These factors are only stored. No starch or fiber value in this class is multiplied by them,
    ''' so setting a factor leaves CHO_Starch and CHO_NDF untouched.
    ''' </summary>
    Dim mnGeneral_Calibrate_Starch As Single
    Dim mnGeneral_Calibrate_Fiber As Single

    Dim mnGeneral_GPN As Single 'ME_PN from BELVATECD
    Dim mnGeneral_FPN As Single 'ME_PN from BELVATECD

    ''' <summary>
    ''' The protein values are exposed through properties spelled Protine_*, matching these field
    ''' names. mnProtine_CP does not cap SP, NH3, ADIP, NDIP or RUP, so a part larger than CP is
    ''' stored as given.
    ''' </summary>
    Dim mnProtine_CP As Single
    Dim mnProtine_SP As Single
    Dim mnProtine_NH3 As Single
    Dim mnProtine_ADIP As Single
    ''' <summary>
    ''' Reached through the property Protine_NDIPCP, which has no underscore, so a search for this
    ''' field's name will not find its property.
    ''' </summary>
    Dim mnProtine_NDIP_CP As Single
    Dim mnProtine_RUP As Single

    ''' <summary>
    ''' The fermentation acid fields are five independent values. No total is kept, and none is
    ''' checked against mnCHO_NFC or mnCHO_Sugar.
    ''' </summary>
    Dim mnCHO_Acetic As Single
    Dim mnCHO_Propionic As Single
    Dim mnCHO_Butyric As Single
    Dim mnCHO_Lactic As Single
    Dim mnCHO_Other_OAs As Single
    Dim mnCHO_Sugar As Single
    Dim mnCHO_Starch As Single
    Dim mnCHO_Soluble_Fiber As Single
    ''' <summary>
    ''' ADF and NDF are stored separately. Nothing compares them, so an ADF above NDF is accepted
    ''' and returned as is.
    ''' </summary>
    Dim mnCHO_ADF As Single
    Dim mnCHO_NDF As Single
    ''' <summary>
    ''' Not limited by mnCHO_NDF. A peNDF larger than NDF is kept as given.
    ''' </summary>
    Dim mnCHO_peNDF As Single
    Dim mnCHO_Lignin_NDF As Single
    Dim mnCHO_Lignin_DM As Single
    Dim mnCHO_ASH As Single
    ''' <summary>
    ''' NFC is an input, not a result. No other field here feeds it, so changing NDF, ash, fat or
    ''' protein leaves it at its last stored value until a caller sets it again.
    ''' </summary>
    Dim mnCHO_NFC As Single

    ''' <summary>
    ''' EE, TFA as a share of EE, and TFA on a DM basis are three stored inputs. Setting one never
    ''' recomputes another, so a caller who needs them consistent must set each one.
    ''' </summary>
    Dim mnFAT_EE As Single
    Dim mnFAT_TFA_EE As Single
    Dim mnFAT_TFA_DM As Single
    ''' <summary>
    ''' Glycerol is stored beside the fatty acid profile but is not added to or subtracted from any
    ''' fat total here.
    ''' </summary>
    Dim mnFAT_Glycerol As Single
    ''' <summary>
    ''' The fatty acid profile fields are independent. No sum is kept or compared with mnFAT_TFA_EE,
    ''' so a profile that adds up past 100 is stored as given.
    ''' </summary>
    Dim mnFAT_C12_0 As Single
    Dim mnFAT_C14_0 As Single
    Dim mnFAT_C16_0 As Single
    Dim mnFAT_C16_1 As Single
    Dim mnFAT_C18_0 As Single
    Dim mnFAT_C18_1_Trans As Single
    Dim mnFAT_C18_1_Cis As Single
    Dim mnFAT_C18_2 As Single
    Dim mnFAT_C18_3 As Single
    Dim mnFAT_Other_Lipid As Single
    ''' <summary>
    ''' DHA, EPA, C18:4 and DPA each have a digestibility field further down, such as
    ''' mnIDFAT_DHA_ID. Those are not linked to these amounts, and setting one leaves the other
    ''' alone.
    ''' </summary>
    Dim mnFAT_DHA As Single
    Dim mnFAT_EPA As Single
    Dim mnFAT_C18_4 As Single
    Dim mnFAT_DPA As Single
    ''' <summary>
    ''' Each amino acid field holds one number with no reference to mnProtine_CP. An amino acid
    ''' value larger than CP is stored without complaint, and changing CP does not rescale any of
    ''' them.
    ''' </summary>
    Dim mnAA_MET As Single
    Dim mnAA_LYS As Single
    Dim mnAA_ARG As Single
    Dim mnAA_THR As Single '<--- these are the ones where there are user-defined digestion %'s
    Dim mnAA_LEU As Single
    Dim mnAA_ILE As Single
    Dim mnAA_VAL As Single
    Dim mnAA_HIS As Single
    Dim mnAA_PHE As Single
    Dim mnAA_TRP As Single

    ''' <summary>
    ''' Separate from mnAA_LEU, because the AA_LEU and AA_Leucine properties each write their own
    ''' field. Setting one leaves the other at its old value. The same holds for mnAA_Isoleucine
    ''' with mnAA_ILE and for mnAA_Valine with mnAA_VAL.
    ''' </summary>
    Dim mnAA_Leucine As Single 'Fraction Leucine by total DM
    Dim mnAA_Isoleucine As Single 'Fraction Isoleucine by total DM
    Dim mnAA_Valine As Single 'Fraction Valine by total DM
    ''' <summary>
    ''' The mineral fields carry no unit of their own and are not scaled by the mnBioAvails_*
    ''' coefficients. Any available amount has to be worked out by the caller from both values.
    ''' </summary>
    Dim mnMineral_Calcium As Single
    ''' <summary>
    ''' Reached through the property Mineral_Phosphorus. The field is spelled mnMineral_Phosphors,
    ''' so the two names differ when searching for uses.
    ''' </summary>
    Dim mnMineral_Phosphors As Single
    Dim mnMineral_Magnesium As Single
    Dim mnMineral_Potassium As Single
    Dim mnMineral_Sulfur As Single
    Dim mnMineral_Sodium As Single
    Dim mnMineral_Chlorine As Single
    Dim mnMineral_Iron As Single
    Dim mnMineral_Zinc As Single
    Dim mnMineral_Copper As Single
    Dim mnMineral_Manganese As Single
    Dim mnMineral_Selenium As Single
    Dim mnMineral_Cobolt As Single
    Dim mnMineral_Iodine As Single
    ''' <summary>
    ''' Not computed from mnMineral_Phosphors and mnBioAvails_P. It is an independent input like the
    ''' rest, and setting it changes neither of them.
    ''' </summary>
    Dim mnMineral_P_avail As Single 'Mineral_P_avail used for optimizer only
    ''' <summary>
    ''' Separate from mnMineral_Iron and from the organic trace-mineral fields in the vitamin group.
    ''' Setting it changes neither.
    ''' </summary>
    Dim mnMineral_Organic_Fe As Single 'still from another vars
    Dim mnMineral_Molybdenum As Single

    ''' <summary>
    ''' The unit notes on the vitamin fields are not enforced. A value given in another unit is
    ''' stored as is, with no conversion and no error.
    ''' </summary>
    Dim mnVit_Vitamin_A As Single 'IU/kg
    Dim mnVit_Vitamin_D As Single 'IU/kg
    Dim mnVit_Vitamin_E As Single 'IU/kg
    Dim mnVit_Niacin As Single 'mg/kg
    Dim mnVit_Biotin As Single 'mg/kg
    Dim mnVit_Choline As Single 'mg/kg
    ''' <summary>
    ''' Chromium and the organic trace-mineral forms are held in this vitamin group and exposed as
    ''' Vit_* properties, apart from the Mineral_* fields. Vit_Organic_Zinc and Mineral_Zinc
    ''' therefore never affect each other.
    ''' </summary>
    Dim mnVit_Chromium As Single 'mg/kg
    Dim mnVit_Organic_Chromium As Single 'mg/kg
    Dim mnVit_Organic_Zinc As Single 'mg/kg
    Dim mnVit_Organic_Copper As Single 'mg/kg
    Dim mnVit_Organic_Manganese As Single 'mg/kg
    Dim mnVit_Organic_Selenium As Single 'mg/kg
    Dim mnVit_Organic_Cobalt As Single 'mg/kg
    Dim mnVit_Carotene As Single 'mg/kg
    ''' <summary>
    ''' Separate from mnVit_Carotene and from mnVit_Vitamin_A. This class converts neither carotene
    ''' value into vitamin A.
    ''' </summary>
    Dim mnVit_Beta_Carotene As Single 'IU/kg
    Dim mnVit_Thiamine As Single 'units?
    ''' <summary>
    ''' Separate from mnVit_Vitamin_E. The two vitamin E values are not added together anywhere in
    ''' this class.
    ''' </summary>
    Dim mnVit_Natural_Vit_E As Single 'ppm
    Dim mnVit_Menadione As Single 'mg/kg
    Dim mnVit_Vit_C As Single 'ppm
    Dim mnVit_Riboflavin As Single 'ppm
    Dim mnVit_PantothenicAcid As Single 'ppm
    Dim mnVit_Pyridoxine As Single 'ppm
    Dim mnVit_FolicAcid As Single 'ppm
    Dim mnVit_Vit_B12 As Single 'ppm

    ''' <summary>
    ''' The carbohydrate fraction rates A1 through C have one field each and are reached through
    ''' Rates_CHO_*_kd properties of the same names. Nothing bounds a rate, so 0 or a negative value
    ''' is stored unchanged.
    ''' </summary>
    Dim mnRates_CHO_A1_kd As Single
    Dim mnRates_CHO_A2_kd As Single
    Dim mnRates_CHO_A3_kd As Single
    Dim mnRates_CHO_A4_kd As Single
    Dim mnRates_CHO_B1_kd As Single
    Dim mnRates_CHO_B2_kd As Single
    Dim mnRates_CHO_B3_kd As Single
    Dim mnRates_CHO_C_kd As Single
    ''' <summary>
    ''' The protein fraction rates are named mnRates_PROT_* here but are reached through properties
    ''' named Rates_PRT_*_kd, so a search for one name will not find the other.
    ''' </summary>
    Dim mnRates_PROT_A_kd As Single
    Dim mnRates_PROT_B1_kd As Single
    Dim mnRates_PROT_B2_kd As Single
    Dim mnRates_PROT_B3_kd As Single
    Dim mnRates_PROT_C_kd As Single

    ''' <summary>
    ''' The digestibility fields parallel the rate fields above, one per fraction. No rate is read
    ''' when a digestibility is set, and no digestibility is read when a rate is set.
    ''' </summary>
    Dim mnIDS_CHO_A1_ID As Single
    Dim mnIDS_CHO_A2_ID As Single
    Dim mnIDS_CHO_A3_ID As Single
    Dim mnIDS_CHO_A4_ID As Single
    Dim mnIDS_CHO_B1_ID As Single
    Dim mnIDS_CHO_B2_ID As Single
    Dim mnIDS_CHO_B3_ID As Single
    ''' <summary>
    ''' Not summed from the A1 through B3 values. It is an independent input that has to be set on
    ''' its own.
    ''' </summary>
    Dim mnIDS_CHO_C_ID As Single '<-- this is total dig NFC
    ''' <summary>
    ''' As with the rates, the protein digestibility fields are reached through properties named
    ''' IDS_PRT_*_ID rather than IDS_PROT_*.
    ''' </summary>
    Dim mnIDS_PROT_A_ID As Single
    Dim mnIDS_PROT_B1_ID As Single
    Dim mnIDS_PROT_B2_ID As Single
    Dim mnIDS_PROT_B3_ID As Single
    Dim mnIDS_PROT_C_ID As Single

    ''' <summary>
    ''' That default is not applied by this class. The field starts at 0 and only the IDFA_FAT
    ''' setter writes it, so copying mnFAT_TFA_EE into it is left to the caller.
    ''' </summary>
    Dim mnIDFAT_Fat_ID As Single 'default total fat IDFA = TFA_EE
    Dim mnIDFAT_C12_0 As Single 'IDFA_C12
    Dim mnIDFAT_C14_0 As Single 'IDFA_C14
    Dim mnIDFAT_C16_0 As Single 'IDFA_C16
    Dim mnIDFAT_C16_1 As Single 'IDFA_16:1
    Dim mnIDFAT_C18_0 As Single 'IDFA_18:0
    Dim mnIDFAT_C18_1_Trans As Single 'IDFA_18:1 Trans
    Dim mnIDFAT_C18_1_Cis As Single 'IDFA_18:1 Cis
    Dim mnIDFAT_C18_2 As Single 'IDFA_18:2
    Dim mnIDFAT_C18_3 As Single 'IDFA_18:3
    ''' <summary>
    ''' Reached through the property IDFA_OtherLipid_ID, whose name differs from this field's.
    ''' </summary>
    Dim mnIDFAT_Other_Lipid As Single 'IDFA_Other_Lipid
    ''' <summary>
    ''' The lipolysis rate and the adjustment factor are stored values only. No fatty acid
    ''' digestibility in this class is scaled by them.
    ''' </summary>
    Dim mnIDFAT_Lipolysis_Rate As Single
    Dim mnIDFAT_Adj_Factor As Single
    ''' <summary>
    ''' Independent of mnCHO_ASH. Setting one has no effect on the other.
    ''' </summary>
    Dim mnIDFAT_Ash As Single 'Idfa_Ash (Ash-R) (Type II Fatty Acids)
    ''' <summary>
    ''' These four end in _ID both here and in their properties IDFA_C18_4_ID, IDFA_DHA_ID,
    ''' IDFA_EPA_ID and IDFA_DPA_ID. The fatty acid digestibility fields above have no such suffix.
    ''' </summary>
    Dim mnIDFAT_C18_4_ID As Single
    Dim mnIDFAT_DHA_ID As Single
    Dim mnIDFAT_EPA_ID As Single
    Dim mnIDFAT_DPA_ID As Single

    Dim mnAdditive_Monensin As Single 'ADDITIVES_MONENSIN units?
    Dim mnAdditive_Lasalocid As Single 'units?
    Dim mnAdditive_Decoquinate As Single 'units?
    ''' <summary>
    ''' Additives marked as not used still have a getter and a setter. They are stored and returned
    ''' exactly like the others.
    ''' </summary>
    Dim mnAdditive_Yeast As Single 'units? not used in the additives
    Dim mnAdditive_Beta_Agonist As Single 'units? not used in the additives
    Dim mnAdditive_Virginiamycin As Single 'units?
    Dim mnAdditive_Aureomycin As Single 'units?
    Dim mnAdditive_Chlortetracycline As Single 'units?
    Dim mnAdditive_Oxytetracycline As Single 'units?
    Dim mnAdditive_Salinomycin As Single 'units?
    Dim mnAdditive_Zinc_Bacitracin As Single 'units? not used in additives
    Dim mnAdditive_Enzymes As Single 'units? not used in additives
    Dim mnAdditive_Toxin_Binders As Single 'units? not used in additives
    Dim mnAdditive_Flavor As Single 'units? not used in additives
    Dim mnAdditive_Pigment As Single 'units? not used in additives
    ''' <summary>
    ''' From here down, the additive fields carry mg/kg notes. Nothing checks that unit, and the
    ''' earlier fields marked units? are stored in the same way.
    ''' </summary>
    Dim mnAdditive_Amprolium As Single 'mg/kg
    Dim mnAdditive_Bambermycin As Single 'mg/kg
    Dim mnAdditive_Fenbendazole As Single 'mg/kg
    Dim mnAdditive_MGA As Single 'mg/kg
    Dim mnAdditive_Neomycin_Base As Single 'mg/kg
    Dim mnAdditive_Rabon As Single 'mg/kg
    Dim mnAdditive_Rumatel As Single 'mg/kg
    Dim mnAdditive_Tylosin As Single 'mg/kg
    Dim mnAdditive_Tilmicosin As Single 'mg/kg
    ''' <summary>
    ''' Separate from mnMineral_Iodine. Setting EDDI adds nothing to the iodine field.
    ''' </summary>
    Dim mnAdditive_EDDI As Single 'mg/kg
    Dim mnAdditive_Altosid As Single 'mg/kg
    Dim mnAdditive_Clarifly As Single 'mg/kg
    Dim mnAdditive_Zilpaterol As Single 'mg/kg
    Dim mnAdditive_BMD As Single 'mg/kg
    Dim mnAdditive_Sulfamethazine As Single 'mg/kg
    Dim mnAdditive_Laidlomycin As Single 'mg/kg
    Dim mnAdditive_Poloxalene As Single 'mg/kg
    Dim mnAdditive_Ractopamine As Single 'mg/kg

    ''' <summary>
    ''' These are availability coefficients, one per mineral and vitamin. This class never
    ''' multiplies them into the Mineral_* or Vit_* values, and nothing bounds them, so 1.2 or -0.1
    ''' is stored as given.
    ''' </summary>
    Dim mnBioAvails_Ca As Single
    Dim mnBioAvails_P As Single
    Dim mnBioAvails_Mg As Single
    Dim mnBioAvails_K As Single
    Dim mnBioAvails_S As Single
    Dim mnBioAvails_Na As Single
    Dim mnBioAvails_Cl As Single
    Dim mnBioAvails_Fe As Single
    Dim mnBioAvails_Zn As Single
    Dim mnBioAvails_Cu As Single
    Dim mnBioAvails_Mn As Single
    Dim mnBioAvails_Se As Single
    Dim mnBioAvails_Co As Single
    Dim mnBioAvails_I As Single
    Dim mnBioAvails_VitA As Single
    Dim mnBioAvails_VitD As Single
    Dim mnBioAvails_VitE As Single
    ''' <summary>
    ''' Reached through properties named BioAvails_INOUTTED_DCAD1 and BioAvails_INOUTTED_DCAD2,
    ''' whose spelling differs from these field names. The two values are independent of each other
    ''' and of the mineral fields.
    ''' </summary>
    Dim mnBioAvails_Inputted_DCAD1 As Single
    Dim mnBioAvails_Inputted_DCAD2 As Single

    ''' <summary>
    ''' Each of the prefixes LDC, LBC, DC, RH, GF and DP has a default, a Min, a Max, a Safe_Min and
    ''' a Safe_Max. Nothing orders them: a Min of 5 with a Max of 2, or a default of 10 outside
    ''' both, is stored without complaint. Callers must keep their own ordering.
    ''' </summary>
    Dim mnOptimize_LDC_default As Single
    Dim mnOptimize_LBC_default As Single
    Dim mnOptimize_DC_default As Single
    Dim mnOptimize_RH_default As Single
    Dim mnOptimize_GF_default As Single
    Dim mnOptimize_DP_default As Single
    Dim mnOptimize_LDC_Min As Single
    Dim mnOptimize_LBC_Min As Single
    Dim mnOptimize_DC_Min As Single
    Dim mnOptimize_RH_Min As Single
    Dim mnOptimize_GF_Min As Single
    Dim mnOptimize_DP_Min As Single
    Dim mnOptimize_LDC_Max As Single
    Dim mnOptimize_LBC_Max As Single
    Dim mnOptimize_DC_Max As Single
    Dim mnOptimize_RH_Max As Single
    Dim mnOptimize_GF_Max As Single
    Dim mnOptimize_DP_Max As Single

    ''' <summary>
    ''' Held apart from the plain Min and Max. The class requires neither Safe_Min &lt;= Min nor Max
    ''' &lt;= Safe_Max, nor the reverse.
    ''' </summary>
    Dim mnOptimize_LDC_Safe_Min As Single
    Dim mnOptimize_LBC_Safe_Min As Single
    Dim mnOptimize_DC_Safe_Min As Single
    Dim mnOptimize_RH_Safe_Min As Single
    Dim mnOptimize_GF_Safe_Min As Single
    Dim mnOptimize_DP_Safe_Min As Single
    Dim mnOptimize_LDC_Safe_Max As Single
    Dim mnOptimize_LBC_Safe_Max As Single
    Dim mnOptimize_DC_Safe_Max As Single
    Dim mnOptimize_RH_Safe_Max As Single
    Dim mnOptimize_GF_Safe_Max As Single
    Dim mnOptimize_DP_Safe_Max As Single

    ''' <summary>
    ''' Each toxin has its own field and no total is kept. Aflatoxins B1, B2, G1 and G2, or
    ''' fumonisins B1 to B3, must be added by the caller if a total is wanted.
    ''' </summary>
    Dim mnMycotoxin_Aflatoxin_B1 As Single
    Dim mnMycotoxin_Aflatoxin_B2 As Single
    Dim mnMycotoxin_Aflatoxin_G1 As Single
    Dim mnMycotoxin_Aflatoxin_G2 As Single
    ''' <summary>
    ''' Vomitoxin and its two acetyl forms are stored separately and never combined here.
    ''' </summary>
    Dim mnMycotoxin_Vomitoxin As Single
    Dim mnMycotoxin_DON_3_Acetyl As Single
    Dim mnMycotoxin_DON_15_Acetyl As Single
    Dim mnMycotoxin_Zearalenone As Single
    Dim mnMycotoxin_Ochratoxin As Single
    Dim mnMycotoxin_T2 As Single
    Dim mnMycotoxin_Fumonisin_B1 As Single
    Dim mnMycotoxin_Fumonisin_B2 As Single
    Dim mnMycotoxin_Fumonisin_B3 As Single
    Dim mnMycotoxin_Mold As Single
    Dim mnMycotoxin_Ergot As Single
    Dim mnMycotoxin_Slaframine As Single
    Dim mnMycotoxin_Patulin As Single
    Dim mnMycotoxin_Citrinin As Single

    ''' <summary>
    ''' A switch that starts False. It is stored beside the uNDF and dNDF values, but no code in
    ''' this class reads it, so setting it changes no other value.
    ''' </summary>
    Dim mbRates_uNDF_For_CHO_C As Boolean
    ''' <summary>
    ''' These are readings at 12, 30, 120 and 240 hours, with the 72-hour one declared below. They
    ''' are independent, need not rise with time, and none is chosen by
    ''' mnGeneral_dNDF_In_Vitro_Hours.
    ''' </summary>
    Dim mnRates_dNDF_12HR As Single
    Dim mnRates_dNDF_30HR As Single
    Dim mnRates_dNDF_120HR As Single
    Dim mnRates_dNDF_240HR As Single
    ''' <summary>
    ''' Starts False and does not gate the two values below. mnRates_RUN_Ross and mnRates_IUN_Ross
    ''' keep whatever was stored, whichever way this switch is set.
    ''' </summary>
    Dim mbRates_Use_UN_Ross As Boolean
    Dim mnRates_RUN_Ross As Single
    Dim mnRates_IUN_Ross As Single
    Dim mnRates_dNDF_72HR As Single
    ''' <summary>
    ''' A second set of optimizer prefixes with the same five-value layout and the same lack of
    ''' ordering checks. Their properties appear below in the order LS, DS, GS, LG, DG, GG, each
    ''' with Default, Min, Max, Safe_Min and Safe_Max.
    ''' </summary>
    Dim mnOptimize_LS_default As Single
    Dim mnOptimize_LG_default As Single
    Dim mnOptimize_DS_default As Single
    Dim mnOptimize_DG_default As Single
    Dim mnOptimize_GS_default As Single
    Dim mnOptimize_GG_default As Single
    Dim mnOptimize_LS_Min As Single
    Dim mnOptimize_LG_Min As Single
    Dim mnOptimize_DS_Min As Single
    Dim mnOptimize_DG_Min As Single
    Dim mnOptimize_GS_Min As Single
    Dim mnOptimize_GG_Min As Single
    Dim mnOptimize_LS_Max As Single
    Dim mnOptimize_LG_Max As Single
    Dim mnOptimize_DS_Max As Single
    Dim mnOptimize_DG_Max As Single
    Dim mnOptimize_GS_Max As Single
    Dim mnOptimize_GG_Max As Single

    Dim mnOptimize_LS_Safe_Min As Single
    Dim mnOptimize_LG_Safe_Min As Single
    Dim mnOptimize_DS_Safe_Min As Single
    Dim mnOptimize_DG_Safe_Min As Single
    Dim mnOptimize_GS_Safe_Min As Single
    Dim mnOptimize_GG_Safe_Min As Single
    Dim mnOptimize_LS_Safe_Max As Single
    Dim mnOptimize_LG_Safe_Max As Single
    Dim mnOptimize_DS_Safe_Max As Single
    Dim mnOptimize_DG_Safe_Max As Single
    Dim mnOptimize_GS_Safe_Max As Single
    Dim mnOptimize_GG_Safe_Max As Single

    ''' <summary>
    ''' Every property in this class has this shape: the Get returns one field and the Set
    ''' overwrites it, with no check, rounding or notification. A value is read back exactly as last
    ''' stored, and adding a value means adding a matching Dim and property pair.
    ''' </summary>
    Public Property General_DM() As Single
        Get
            ' Assigning to the property's own name sets the Get's return value. If this line were
            ' removed, the Get would return 0, the default for Single, without any error.
            General_DM = mnGeneral_DM
        End Get
        Set(ByVal Value As Single)
            ' Stores Value unchanged, so a negative number, 0, NaN or an infinity is kept and
            ' later returned as is. Nothing here rejects a dry matter above 100 or below 0.
            mnGeneral_DM = Value
        End Set
    End Property

    Public Property General_Density() As Single
        Get
            General_Density = mnGeneral_Density
        End Get
        Set(ByVal Value As Single)
            ' The field is a Single, so a Double such as 0.123456789 assigned under Option Strict
            ' Off is narrowed to about seven significant digits and reads back as roughly
            ' 0.1234568. Likewise 0.1 comes back as 0.100000001490116 when widened to Double, so
            ' comparing it for equality with the Double 0.1 gives False.
            mnGeneral_Density = Value
        End Set
    End Property
    ''' <summary>
    ''' With Option Strict Off a String can be assigned here. "12.5" becomes 12.5, while text such
    ''' as "n/a" throws InvalidCastException at the assignment, before the field is touched.
    ''' </summary>
    Public Property General_Conc() As Single
        Get
            General_Conc = mnGeneral_Conc
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Conc = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer such as 45 is widened to 45.0 with no loss. Only Doubles and Decimals with more
    ''' digits than a Single holds are rounded on the way in.
    ''' </summary>
    Public Property General_Forage() As Single
        Get
            General_Forage = mnGeneral_Forage
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Forage = Value
        End Set
    End Property
    'was single type
    Public Property General_NEl_3X() As Single
        Get
            ' Returns whatever was last stored and calculates nothing. A reading of 0 means either
            ' that no value was set or that 0 was stored.
            General_NEl_3X = mnGeneral_NEl_3X
        End Get
        Set(ByVal Value As Single)
            mnGeneral_NEl_3X = Value
        End Set
    End Property
    'was single type
    Public Property General_Vegetable_Fat() As Single
        Get
            General_Vegetable_Fat = mnGeneral_Vegetable_Fat
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Vegetable_Fat = Value
        End Set
    End Property
    'was single type
    Public Property General_Animal_Protein() As Single
        Get
            General_Animal_Protein = mnGeneral_Animal_Protein
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Animal_Protein = Value
        End Set
    End Property
    'was single type
    Public Property General_Inputted_NEg() As Single
        Get
            ' Storing NEg here does not clear or override General_NEl_3X, and both stay readable
            ' side by side.
            General_Inputted_NEg = mnGeneral_Inputted_NEg
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Inputted_NEg = Value
        End Set
    End Property
    'was single type
    Public Property General_Inputted_NEm() As Single
        Get
            General_Inputted_NEm = mnGeneral_Inputted_NEm
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Inputted_NEm = Value
        End Set
    End Property
    'was single type
    Public Property General_Inputted_TDN() As Single
        Get
            ' TDN is stored as given. No energy value in this class is derived from it, and no
            ' getter reads it besides this one.
            General_Inputted_TDN = mnGeneral_Inputted_TDN
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Inputted_TDN = Value
        End Set
    End Property
    'was single type
    Public Property General_Salt() As Single
        Get
            ' Salt set here is not split into sodium and chlorine. Mineral_Sodium and
            ' Mineral_Chlorine keep their own values whatever is stored.
            General_Salt = mnGeneral_Salt
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Salt = Value
        End Set
    End Property
    'was single type
    Public Property General_TSI() As Single
        Get
            General_TSI = mnGeneral_TSI
        End Get
        Set(ByVal Value As Single)
            mnGeneral_TSI = Value
        End Set
    End Property
    'was single type
    Public Property General_Gosypol() As Single
        Get
            General_Gosypol = mnGeneral_Gosypol
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Gosypol = Value
        End Set
    End Property
    'was single type
    Public Property General_Urea() As Single
        Get
            ' Changing urea does not update General_CP_NPN or Protine_CP. Each of the three has to
            ' be set through its own property.
            General_Urea = mnGeneral_Urea
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Urea = Value
        End Set
    End Property
    'was single type
    Public Property General_CP_NPN() As Single
        Get
            General_CP_NPN = mnGeneral_CP_NPN
        End Get
        Set(ByVal Value As Single)
            mnGeneral_CP_NPN = Value
        End Set
    End Property

    'was single type
    Public Property General_UNDF() As Single
        Get
            ' Unaffected by Rates_uNDF_For_CHO_C. That switch is stored beside this value but
            ' never copies into it or out of it.
            General_UNDF = mnGeneral_UNDF
        End Get
        Set(ByVal Value As Single)
            mnGeneral_UNDF = Value
        End Set
    End Property
    'was single type
    Public Property General_DNDF_X() As Single
        Get
            General_DNDF_X = mnGeneral_DNDF_X
        End Get
        Set(ByVal Value As Single)
            mnGeneral_DNDF_X = Value
        End Set
    End Property
    'was single type
    Public Property General_dNDF_In_Vitro_Hours() As Single
        Get
            ' An hour count such as 30 stored here does not fetch or change Rates_dNDF_30HR. The
            ' two are separate fields.
            General_dNDF_In_Vitro_Hours = mnGeneral_dNDF_In_Vitro_Hours
        End Get
        Set(ByVal Value As Single)
            mnGeneral_dNDF_In_Vitro_Hours = Value
        End Set
    End Property
    'was single type
    Public Property General_dStarch2() As Single
        Get
            ' Both starch readings are returned as stored. A dStarch2 of 0.6 with a dStarch7 of
            ' 0.4 reads back unchanged, with no check that the later reading is larger.
            General_dStarch2 = mnGeneral_dStarch2
        End Get
        Set(ByVal Value As Single)
            mnGeneral_dStarch2 = Value
        End Set
    End Property
    'was single type
    Public Property General_dStarch7() As Single
        Get
            General_dStarch7 = mnGeneral_dStarch7
        End Get
        Set(ByVal Value As Single)
            mnGeneral_dStarch7 = Value
        End Set
    End Property

    'was single type
    Public Property General_Calibrate_Starch() As Single
        Get
            ' The factor is returned as stored. Reading CHO_Starch after setting it still gives
            ' the unscaled starch value.
            General_Calibrate_Starch = mnGeneral_Calibrate_Starch
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Calibrate_Starch = Value
        End Set
    End Property
    'was single type
    Public Property General_Calibrate_Fiber() As Single
        Get
            General_Calibrate_Fiber = mnGeneral_Calibrate_Fiber
        End Get
        Set(ByVal Value As Single)
            mnGeneral_Calibrate_Fiber = Value
        End Set
    End Property

    'was single type
    Public Property General_GPN() As Single
        Get
            ' GPN and FPN are independent fields. Their property names match the field names after
            ' the mn prefix.
            General_GPN = mnGeneral_GPN
        End Get
        Set(ByVal Value As Single)
            mnGeneral_GPN = Value
        End Set
    End Property
    Public Property General_FPN() As Single
        Get
            General_FPN = mnGeneral_FPN
        End Get
        Set(ByVal Value As Single)
            mnGeneral_FPN = Value
        End Set
    End Property

    'was single type
    Public Property Protine_CP() As Single
        Get
            ' Setting CP does not rescale the protein fractions, the amino acids or the NPN value,
            ' which are all held in their own fields.
            Protine_CP = mnProtine_CP
        End Get
        Set(ByVal Value As Single)
            mnProtine_CP = Value
        End Set
    End Property
    'was single type
    Public Property Protine_SP() As Single
        Get
            Protine_SP = mnProtine_SP
        End Get
        Set(ByVal Value As Single)
            mnProtine_SP = Value
        End Set
    End Property
    'was single type
    Public Property Protine_NH3() As Single
        Get
            Protine_NH3 = mnProtine_NH3
        End Get
        Set(ByVal Value As Single)
            mnProtine_NH3 = Value
        End Set
    End Property
    'was single type
    Public Property Protine_ADIP() As Single
        Get
            Protine_ADIP = mnProtine_ADIP
        End Get
        Set(ByVal Value As Single)
            mnProtine_ADIP = Value
        End Set
    End Property
    'was single type
    Public Property Protine_NDIPCP() As Single
        Get
            ' The field behind this property is mnProtine_NDIP_CP. The property name drops the
            ' underscore between NDIP and CP.
            Protine_NDIPCP = mnProtine_NDIP_CP
        End Get
        Set(ByVal Value As Single)
            mnProtine_NDIP_CP = Value
        End Set
    End Property

    ''' <summary>
    ''' RUP is independent of the protein rates and digestibilities. Setting it does not adjust any
    ''' Rates_PRT_* or IDS_PRT_* value.
    ''' </summary>
    Public Property Protine_RUP() As Single
        Get
            Protine_RUP = mnProtine_RUP
        End Get
        Set(ByVal Value As Single)
            mnProtine_RUP = Value
        End Set
    End Property

    'was single type
    Public Property CHO_ADF() As Single
        Get
            ' ADF is stored without comparison to CHO_NDF or CHO_Lignin_DM.
            CHO_ADF = mnCHO_ADF
        End Get
        Set(ByVal Value As Single)
            mnCHO_ADF = Value
        End Set
    End Property
    'was single type
    Public Property CHO_NDF() As Single
        Get
            CHO_NDF = mnCHO_NDF
        End Get
        Set(ByVal Value As Single)
            mnCHO_NDF = Value
        End Set
    End Property
    'was single type
    Public Property CHO_NFC() As Single
        Get
            ' No getter recomputes NFC. It returns the last stored value even after the values it
            ' would be made from have changed.
            CHO_NFC = mnCHO_NFC
        End Get
        Set(ByVal Value As Single)
            mnCHO_NFC = Value
        End Set
    End Property
    'was single type
    Public Property CHO_peNDF() As Single
        Get
            ' peNDF is stored without being limited to CHO_NDF.
            CHO_peNDF = mnCHO_peNDF
        End Get
        Set(ByVal Value As Single)
            mnCHO_peNDF = Value
        End Set
    End Property
    ''' <summary>
    ''' Lignin on a DM basis is the value exposed here. It is stored without comparison to CHO_ADF
    ''' or CHO_NDF.
    ''' </summary>
    Public Property CHO_Lignin_DM() As Single
        Get
            CHO_Lignin_DM = mnCHO_Lignin_DM
        End Get
        Set(ByVal Value As Single)
            mnCHO_Lignin_DM = Value
        End Set
    End Property
    'was single type
    Public Property CHO_ASH() As Single
        Get
            ' Ash stored here is independent of IDFA_Ash and of every mineral field.
            CHO_ASH = mnCHO_ASH
        End Get
        Set(ByVal Value As Single)
            mnCHO_ASH = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Acetic() As Single
        Get
            ' Each organic acid getter returns only its own field. No property reports their
            ' total.
            CHO_Acetic = mnCHO_Acetic
        End Get
        Set(ByVal Value As Single)
            mnCHO_Acetic = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Propionic() As Single
        Get
            CHO_Propionic = mnCHO_Propionic
        End Get
        Set(ByVal Value As Single)
            mnCHO_Propionic = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Butyric() As Single
        Get
            CHO_Butyric = mnCHO_Butyric
        End Get
        Set(ByVal Value As Single)
            mnCHO_Butyric = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Lactic() As Single
        Get
            CHO_Lactic = mnCHO_Lactic
        End Get
        Set(ByVal Value As Single)
            mnCHO_Lactic = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Other_OAs() As Single
        Get
            CHO_Other_OAs = mnCHO_Other_OAs
        End Get
        Set(ByVal Value As Single)
            mnCHO_Other_OAs = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Sugar() As Single
        Get
            ' Sugar, starch and soluble fiber are not checked against CHO_NFC, so nothing stops
            ' their sum from exceeding it.
            CHO_Sugar = mnCHO_Sugar
        End Get
        Set(ByVal Value As Single)
            mnCHO_Sugar = Value
        End Set
    End Property
    'was single type
    Public Property CHO_Starch() As Single
        Get
            CHO_Starch = mnCHO_Starch
        End Get
        Set(ByVal Value As Single)
            mnCHO_Starch = Value
        End Set
    End Property

    Public Property CHO_Soluble_Fiber() As Single
        Get
            ' Soluble fiber is stored on its own. It does not change CHO_NFC or CHO_NDF.
            CHO_Soluble_Fiber = mnCHO_Soluble_Fiber
        End Get
        Set(ByVal Value As Single)
            mnCHO_Soluble_Fiber = Value
        End Set
    End Property

    'was single type
    Public Property FAT_EE() As Single
        Get
            ' EE is returned as stored. It is not recomputed from TFA or glycerol.
            FAT_EE = mnFAT_EE
        End Get
        Set(ByVal Value As Single)
            mnFAT_EE = Value
        End Set
    End Property
    'was single type
    Public Property FAT_TFA_EE() As Single
        Get
            ' Setting TFA as a share of EE does not update FAT_TFA_DM. With an EE of 4 and a
            ' TFA_EE of 0.6, FAT_TFA_DM still reads its own last value, not 2.4, until a caller
            ' sets it.
            FAT_TFA_EE = mnFAT_TFA_EE
        End Get
        Set(ByVal Value As Single)
            mnFAT_TFA_EE = Value
        End Set
    End Property
    'was single type
    Public Property FAT_TFA_DM() As Single
        Get
            FAT_TFA_DM = mnFAT_TFA_DM
        End Get
        Set(ByVal Value As Single)
            mnFAT_TFA_DM = Value
        End Set
    End Property
    'was single type
    Public Property FAT_Glycerol() As Single
        Get
            ' Glycerol is returned as stored and is not subtracted from FAT_EE.
            FAT_Glycerol = mnFAT_Glycerol
        End Get
        Set(ByVal Value As Single)
            mnFAT_Glycerol = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C12_0() As Single
        Get
            ' Each fatty acid getter returns only its own field. No property sums the profile or
            ' reports it as a share of TFA.
            FAT_C12_0 = mnFAT_C12_0
        End Get
        Set(ByVal Value As Single)
            mnFAT_C12_0 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C14_0() As Single
        Get
            FAT_C14_0 = mnFAT_C14_0
        End Get
        Set(ByVal Value As Single)
            mnFAT_C14_0 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C16_0() As Single
        Get
            FAT_C16_0 = mnFAT_C16_0
        End Get
        Set(ByVal Value As Single)
            mnFAT_C16_0 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C16_1() As Single
        Get
            FAT_C16_1 = mnFAT_C16_1
        End Get
        Set(ByVal Value As Single)
            mnFAT_C16_1 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C18_0() As Single
        Get
            FAT_C18_0 = mnFAT_C18_0
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_0 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C18_1_Trans() As Single
        Get
            ' Trans and cis C18:1 are two separate fields. Setting one does not change the other.
            FAT_C18_1_Trans = mnFAT_C18_1_Trans
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_1_Trans = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C18_1_Cis() As Single
        Get
            FAT_C18_1_Cis = mnFAT_C18_1_Cis
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_1_Cis = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C18_2() As Single
        Get
            FAT_C18_2 = mnFAT_C18_2
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_2 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_C18_3() As Single
        Get
            FAT_C18_3 = mnFAT_C18_3
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_3 = Value
        End Set
    End Property
    'was single type
    Public Property FAT_Other_Lipid() As Single
        Get
            ' The other-lipid share is not computed as the remainder of the profile. It is an
            ' input like the rest, and it stays 0 if never set.
            FAT_Other_Lipid = mnFAT_Other_Lipid
        End Get
        Set(ByVal Value As Single)
            mnFAT_Other_Lipid = Value
        End Set
    End Property

    ''' <summary>
    ''' The DHA, EPA, C18:4 and DPA amounts are independent of IDFA_DHA_ID, IDFA_EPA_ID,
    ''' IDFA_C18_4_ID and IDFA_DPA_ID.
    ''' </summary>
    Public Property FAT_DHA() As Single
        Get
            FAT_DHA = mnFAT_DHA
        End Get
        Set(ByVal Value As Single)
            mnFAT_DHA = Value
        End Set
    End Property

    Public Property FAT_EPA() As Single
        Get
            FAT_EPA = mnFAT_EPA
        End Get
        Set(ByVal Value As Single)
            mnFAT_EPA = Value
        End Set
    End Property

    Public Property FAT_C18_4() As Single
        Get
            FAT_C18_4 = mnFAT_C18_4
        End Get
        Set(ByVal Value As Single)
            mnFAT_C18_4 = Value
        End Set
    End Property

    Public Property FAT_DPA() As Single
        Get
            FAT_DPA = mnFAT_DPA
        End Get
        Set(ByVal Value As Single)
            mnFAT_DPA = Value
        End Set
    End Property

    ''' <summary>
    ''' Amino acid values are not scaled by Protine_CP when either one is set.
    ''' </summary>
    Public Property AA_MET() As Single
        Get
            AA_MET = mnAA_MET
        End Get
        Set(ByVal Value As Single)
            mnAA_MET = Value
        End Set
    End Property
    'was single type
    Public Property AA_LYS() As Single
        Get
            AA_LYS = mnAA_LYS
        End Get
        Set(ByVal Value As Single)
            mnAA_LYS = Value
        End Set
    End Property
    'was single type
    Public Property AA_ARG() As Single
        Get
            AA_ARG = mnAA_ARG
        End Get
        Set(ByVal Value As Single)
            mnAA_ARG = Value
        End Set
    End Property
    'was single type
    Public Property AA_THR() As Single
        Get
            AA_THR = mnAA_THR
        End Get
        Set(ByVal Value As Single)
            mnAA_THR = Value
        End Set
    End Property
    'was single type
    Public Property AA_LEU() As Single
        Get
            ' AA_LEU reads mnAA_LEU only. AA_Leucine further down reads a different field, so the
            ' two can hold different numbers for the same feed.
            AA_LEU = mnAA_LEU
        End Get
        Set(ByVal Value As Single)
            mnAA_LEU = Value
        End Set
    End Property
    'was single type
    Public Property AA_ILE() As Single
        Get
            AA_ILE = mnAA_ILE
        End Get
        Set(ByVal Value As Single)
            mnAA_ILE = Value
        End Set
    End Property
    'was single type
    Public Property AA_VAL() As Single
        Get
            AA_VAL = mnAA_VAL
        End Get
        Set(ByVal Value As Single)
            mnAA_VAL = Value
        End Set
    End Property
    'was single type
    Public Property AA_HIS() As Single
        Get
            AA_HIS = mnAA_HIS
        End Get
        Set(ByVal Value As Single)
            mnAA_HIS = Value
        End Set
    End Property
    'was single type
    Public Property AA_PHE() As Single
        Get
            AA_PHE = mnAA_PHE
        End Get
        Set(ByVal Value As Single)
            mnAA_PHE = Value
        End Set
    End Property
    'was single type
    Public Property AA_TRP() As Single
        Get
            AA_TRP = mnAA_TRP
        End Get
        Set(ByVal Value As Single)
            mnAA_TRP = Value
        End Set
    End Property
    'was single type
    Public Property AA_Leucine() As Single
        Get
            ' Writes mnAA_Leucine, not mnAA_LEU. A caller that fills one and reads the other sees
            ' that other field's own value, which may still be 0.
            AA_Leucine = mnAA_Leucine
        End Get
        Set(ByVal Value As Single)
            mnAA_Leucine = Value
        End Set
    End Property
    'was single type
    Public Property AA_Isoleucine() As Single
        Get
            AA_Isoleucine = mnAA_Isoleucine
        End Get
        Set(ByVal Value As Single)
            mnAA_Isoleucine = Value
        End Set
    End Property
    'was single type
    Public Property AA_Valine() As Single
        Get
            AA_Valine = mnAA_Valine
        End Get
        Set(ByVal Value As Single)
            mnAA_Valine = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Calcium() As Single
        Get
            ' Calcium and the other mineral getters return the amount only. Availability is held
            ' in the BioAvails_* properties and is not applied here.
            Mineral_Calcium = mnMineral_Calcium
        End Get
        Set(ByVal Value As Single)
            mnMineral_Calcium = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Phosphorus() As Single
        Get
            ' The getter and setter both use mnMineral_Phosphors. The different spelling is
            ' internal, and callers see only Mineral_Phosphorus.
            Mineral_Phosphorus = mnMineral_Phosphors
        End Get
        Set(ByVal Value As Single)
            mnMineral_Phosphors = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Magnesium() As Single
        Get
            Mineral_Magnesium = mnMineral_Magnesium
        End Get
        Set(ByVal Value As Single)
            mnMineral_Magnesium = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Potassium() As Single
        Get
            Mineral_Potassium = mnMineral_Potassium
        End Get
        Set(ByVal Value As Single)
            mnMineral_Potassium = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Sulfur() As Single
        Get
            Mineral_Sulfur = mnMineral_Sulfur
        End Get
        Set(ByVal Value As Single)
            mnMineral_Sulfur = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Sodium() As Single
        Get
            Mineral_Sodium = mnMineral_Sodium
        End Get
        Set(ByVal Value As Single)
            mnMineral_Sodium = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Chlorine() As Single
        Get
            Mineral_Chlorine = mnMineral_Chlorine
        End Get
        Set(ByVal Value As Single)
            mnMineral_Chlorine = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Iron() As Single
        Get
            Mineral_Iron = mnMineral_Iron
        End Get
        Set(ByVal Value As Single)
            mnMineral_Iron = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Zinc() As Single
        Get
            Mineral_Zinc = mnMineral_Zinc
        End Get
        Set(ByVal Value As Single)
            mnMineral_Zinc = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Copper() As Single
        Get
            Mineral_Copper = mnMineral_Copper
        End Get
        Set(ByVal Value As Single)
            mnMineral_Copper = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Manganese() As Single
        Get
            Mineral_Manganese = mnMineral_Manganese
        End Get
        Set(ByVal Value As Single)
            mnMineral_Manganese = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Selenium() As Single
        Get
            Mineral_Selenium = mnMineral_Selenium
        End Get
        Set(ByVal Value As Single)
            mnMineral_Selenium = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Cobolt() As Single
        Get
            ' The property and its field both use the spelling Cobolt, so a search for Cobalt
            ' finds only Vit_Organic_Cobalt and its field.
            Mineral_Cobolt = mnMineral_Cobolt
        End Get
        Set(ByVal Value As Single)
            mnMineral_Cobolt = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Iodine() As Single
        Get
            Mineral_Iodine = mnMineral_Iodine
        End Get
        Set(ByVal Value As Single)
            mnMineral_Iodine = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_P_avail() As Single
        Get
            ' Returned as stored, not worked out from Mineral_Phosphorus and BioAvails_P.
            Mineral_P_avail = mnMineral_P_avail
        End Get
        Set(ByVal Value As Single)
            mnMineral_P_avail = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Organic_Fe() As Single
        Get
            ' Organic iron sits with the minerals, while the other organic trace minerals are
            ' Vit_Organic_* properties. The two groups never update each other.
            Mineral_Organic_Fe = mnMineral_Organic_Fe
        End Get
        Set(ByVal Value As Single)
            mnMineral_Organic_Fe = Value
        End Set
    End Property
    'was single type
    Public Property Mineral_Molybdenum() As Single
        Get
            Mineral_Molybdenum = mnMineral_Molybdenum
        End Get
        Set(ByVal Value As Single)
            mnMineral_Molybdenum = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Vitamin_A() As Single 'IU/kg
        Get
            ' A Single holds whole numbers exactly only up to 16,777,216. A larger count such as
            ' 16,777,217 is stored as 16,777,216, so very large unit counts lose their last
            ' digits.
            Vit_Vitamin_A = mnVit_Vitamin_A
        End Get
        Set(ByVal Value As Single)
            mnVit_Vitamin_A = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Vitamin_D() As Single 'IU/kg
        Get
            Vit_Vitamin_D = mnVit_Vitamin_D
        End Get
        Set(ByVal Value As Single)
            mnVit_Vitamin_D = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Vitamin_E() As Single 'IU/kg
        Get
            Vit_Vitamin_E = mnVit_Vitamin_E
        End Get
        Set(ByVal Value As Single)
            mnVit_Vitamin_E = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Niacin() As Single
        Get 'mg/kg
            ' Like the other vitamins, niacin is not scaled by any availability value when it is
            ' read.
            Vit_Niacin = mnVit_Niacin
        End Get
        Set(ByVal Value As Single)
            mnVit_Niacin = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Biotin() As Single 'mg/kg
        Get
            Vit_Biotin = mnVit_Biotin
        End Get
        Set(ByVal Value As Single)
            mnVit_Biotin = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Choline() As Single 'mg/kg
        Get
            Vit_Choline = mnVit_Choline
        End Get
        Set(ByVal Value As Single)
            mnVit_Choline = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Chromium() As Single 'mg/kg
        Get
            ' Vit_Chromium and Vit_Organic_Chromium are two fields. Setting one does not add to
            ' the other.
            Vit_Chromium = mnVit_Chromium
        End Get
        Set(ByVal Value As Single)
            mnVit_Chromium = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Organic_Chromium() As Single 'mg/kg
        Get
            Vit_Organic_Chromium = mnVit_Organic_Chromium
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Chromium = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Organic_Copper() As Single 'mg/kg
        Get
            Vit_Organic_Copper = mnVit_Organic_Copper
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Copper = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Organic_Manganese() As Single 'mg/kg
        Get
            Vit_Organic_Manganese = mnVit_Organic_Manganese
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Manganese = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Organic_Selenium() As Single 'mg/kg
        Get
            Vit_Organic_Selenium = mnVit_Organic_Selenium
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Selenium = Value
        End Set
    End Property
    ''' <summary>
    ''' Organic cobalt is separate from Mineral_Cobolt. The two are different fields with different
    ''' spellings, and neither updates the other.
    ''' </summary>
    Public Property Vit_Organic_Cobalt() As Single 'mg/kg
        Get
            Vit_Organic_Cobalt = mnVit_Organic_Cobalt
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Cobalt = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Organic_Zinc() As Single 'mg/kg
        Get
            Vit_Organic_Zinc = mnVit_Organic_Zinc
        End Get
        Set(ByVal Value As Single)
            mnVit_Organic_Zinc = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Carotene() As Single 'mg/kg
        Get
            Vit_Carotene = mnVit_Carotene
        End Get
        Set(ByVal Value As Single)
            mnVit_Carotene = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Beta_Carotene() As Single 'IU/kg
        Get
            ' Beta carotene is independent of Vit_Carotene and of Vit_Vitamin_A. Neither is
            ' converted into the other.
            Vit_Beta_Carotene = mnVit_Beta_Carotene
        End Get
        Set(ByVal Value As Single)
            mnVit_Beta_Carotene = Value
        End Set
    End Property
    'was single type
    Public Property Vit_Thiamine() As Single 'units?
        Get
            Vit_Thiamine = mnVit_Thiamine
        End Get
        Set(ByVal Value As Single)
            mnVit_Thiamine = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_Natural_Vit_E() As Single
        Get
            ' Natural vitamin E is separate from Vit_Vitamin_E. A caller who wants a total must
            ' add the two.
            Vit_Natural_Vit_E = mnVit_Natural_Vit_E
        End Get
        Set(ByVal Value As Single)
            mnVit_Natural_Vit_E = Value
        End Set
    End Property
    'was single type 'mg/kg
    Public Property Vit_Menadione() As Single
        Get
            Vit_Menadione = mnVit_Menadione
        End Get
        Set(ByVal Value As Single)
            mnVit_Menadione = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_Vit_C() As Single
        Get
            Vit_Vit_C = mnVit_Vit_C
        End Get
        Set(ByVal Value As Single)
            mnVit_Vit_C = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_Riboflavin() As Single
        Get
            Vit_Riboflavin = mnVit_Riboflavin
        End Get
        Set(ByVal Value As Single)
            mnVit_Riboflavin = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_PantothenicAcid() As Single
        Get
            Vit_PantothenicAcid = mnVit_PantothenicAcid
        End Get
        Set(ByVal Value As Single)
            mnVit_PantothenicAcid = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_Pyridoxine() As Single
        Get
            Vit_Pyridoxine = mnVit_Pyridoxine
        End Get
        Set(ByVal Value As Single)
            mnVit_Pyridoxine = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_FolicAcid() As Single
        Get
            Vit_FolicAcid = mnVit_FolicAcid
        End Get
        Set(ByVal Value As Single)
            mnVit_FolicAcid = Value
        End Set
    End Property
    'was single type 'ppm
    Public Property Vit_Vit_B12() As Single
        Get
            Vit_Vit_B12 = mnVit_Vit_B12
        End Get
        Set(ByVal Value As Single)
            mnVit_Vit_B12 = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_A1_kd() As Single
        Get
            ' Rates are stored as given. A rate of 0 is kept and returned as 0, with no default
            ' put in its place.
            Rates_CHO_A1_kd = mnRates_CHO_A1_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_A1_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_A2_kd() As Single
        Get
            Rates_CHO_A2_kd = mnRates_CHO_A2_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_A2_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_A3_kd() As Single
        Get
            Rates_CHO_A3_kd = mnRates_CHO_A3_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_A3_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_A4_kd() As Single
        Get
            Rates_CHO_A4_kd = mnRates_CHO_A4_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_A4_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_B1_kd() As Single
        Get
            Rates_CHO_B1_kd = mnRates_CHO_B1_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_B1_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_B2_kd() As Single
        Get
            Rates_CHO_B2_kd = mnRates_CHO_B2_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_B2_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_B3_kd() As Single
        Get
            Rates_CHO_B3_kd = mnRates_CHO_B3_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_B3_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_CHO_C_kd() As Single
        Get
            Rates_CHO_C_kd = mnRates_CHO_C_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_CHO_C_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_PRT_A_kd() As Single
        Get
            ' The property is named Rates_PRT_A_kd but reads and writes mnRates_PROT_A_kd. The
            ' same PRT-to-PROT naming holds for B1, B2, B3 and C.
            Rates_PRT_A_kd = mnRates_PROT_A_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_PROT_A_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_PRT_B1_kd() As Single
        Get
            Rates_PRT_B1_kd = mnRates_PROT_B1_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_PROT_B1_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_PRT_B2_kd() As Single
        Get
            Rates_PRT_B2_kd = mnRates_PROT_B2_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_PROT_B2_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_PRT_B3_kd() As Single
        Get
            Rates_PRT_B3_kd = mnRates_PROT_B3_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_PROT_B3_kd = Value
        End Set
    End Property
    'was single type
    Public Property Rates_PRT_C_kd() As Single
        Get
            Rates_PRT_C_kd = mnRates_PROT_C_kd
        End Get
        Set(ByVal Value As Single)
            mnRates_PROT_C_kd = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_A1_ID() As Single
        Get
            ' Digestibilities are returned as stored. No bound to 0..1 or 0..100 is applied, so
            ' either scale passes through unchanged.
            IDS_CHO_A1_ID = mnIDS_CHO_A1_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_A1_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_A2_ID() As Single
        Get
            IDS_CHO_A2_ID = mnIDS_CHO_A2_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_A2_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_A3_ID() As Single
        Get
            IDS_CHO_A3_ID = mnIDS_CHO_A3_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_A3_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_A4_ID() As Single
        Get
            IDS_CHO_A4_ID = mnIDS_CHO_A4_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_A4_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_B1_ID() As Single
        Get
            IDS_CHO_B1_ID = mnIDS_CHO_B1_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_B1_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_B2_ID() As Single
        Get
            IDS_CHO_B2_ID = mnIDS_CHO_B2_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_B2_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_B3_ID() As Single
        Get
            IDS_CHO_B3_ID = mnIDS_CHO_B3_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_B3_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_CHO_C_ID() As Single
        Get
            ' Returns the stored value only. It is not recomputed from the A1 through B3
            ' digestibilities.
            IDS_CHO_C_ID = mnIDS_CHO_C_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_CHO_C_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_PRT_A_ID() As Single
        Get
            ' As with the rates, IDS_PRT_A_ID maps to mnIDS_PROT_A_ID. The same holds for B1, B2,
            ' B3 and C.
            IDS_PRT_A_ID = mnIDS_PROT_A_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_PROT_A_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_PRT_B1_ID() As Single
        Get
            IDS_PRT_B1_ID = mnIDS_PROT_B1_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_PROT_B1_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_PRT_B2_ID() As Single
        Get
            IDS_PRT_B2_ID = mnIDS_PROT_B2_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_PROT_B2_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_PRT_B3_ID() As Single
        Get
            IDS_PRT_B3_ID = mnIDS_PROT_B3_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_PROT_B3_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDS_PRT_C_ID() As Single
        Get
            IDS_PRT_C_ID = mnIDS_PROT_C_ID
        End Get
        Set(ByVal Value As Single)
            mnIDS_PROT_C_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_FAT() As Single
        Get
            ' IDFA_FAT reads and writes mnIDFAT_Fat_ID. If nothing sets it, it reads 0, not
            ' FAT_TFA_EE.
            IDFA_FAT = mnIDFAT_Fat_ID
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_Fat_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C12_0() As Single
        Get
            ' Each fatty acid digestibility getter returns its own field. None falls back to
            ' IDFA_FAT when left at 0.
            IDFA_C12_0 = mnIDFAT_C12_0
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C12_0 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C14_0() As Single
        Get
            IDFA_C14_0 = mnIDFAT_C14_0
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C14_0 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C16_0() As Single
        Get
            IDFA_C16_0 = mnIDFAT_C16_0
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C16_0 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C16_1() As Single
        Get
            IDFA_C16_1 = mnIDFAT_C16_1
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C16_1 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C18_0() As Single
        Get
            IDFA_C18_0 = mnIDFAT_C18_0
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_0 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C18_1_Trans() As Single
        Get
            IDFA_C18_1_Trans = mnIDFAT_C18_1_Trans
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_1_Trans = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C18_1_Cis() As Single
        Get
            IDFA_C18_1_Cis = mnIDFAT_C18_1_Cis
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_1_Cis = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C18_2() As Single
        Get
            IDFA_C18_2 = mnIDFAT_C18_2
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_2 = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_C18_3() As Single
        Get
            IDFA_C18_3 = mnIDFAT_C18_3
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_3 = Value
        End Set
    End Property

    'was single type
    Public Property IDFA_OtherLipid_ID() As Single
        Get
            ' Backed by mnIDFAT_Other_Lipid. The property name adds _ID and drops the underscore
            ' in OtherLipid.
            IDFA_OtherLipid_ID = mnIDFAT_Other_Lipid
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_Other_Lipid = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_Lipolysis_Rate() As Single
        Get
            ' The lipolysis rate is returned as stored and does not alter any IDFA_* value.
            IDFA_Lipolysis_Rate = mnIDFAT_Lipolysis_Rate
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_Lipolysis_Rate = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_Adj_Factor() As Single
        Get
            ' The adjustment factor is not applied by any getter. IDFA_C16_0, for example, returns
            ' the same value whatever this one holds.
            IDFA_Adj_Factor = mnIDFAT_Adj_Factor
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_Adj_Factor = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_Ash() As Single
        Get
            ' Independent of CHO_ASH. The two properties read different fields.
            IDFA_Ash = mnIDFAT_Ash
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_Ash = Value
        End Set
    End Property
    'was single type

    Public Property IDFA_C18_4_ID() As Single
        Get
            ' Returns mnIDFAT_C18_4_ID. Setting FAT_C18_4 has no effect on it.
            IDFA_C18_4_ID = mnIDFAT_C18_4_ID
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_C18_4_ID = Value
        End Set
    End Property


    'was single type
    Public Property IDFA_DHA_ID() As Single
        Get
            IDFA_DHA_ID = mnIDFAT_DHA_ID
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_DHA_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_EPA_ID() As Single
        Get
            IDFA_EPA_ID = mnIDFAT_EPA_ID
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_EPA_ID = Value
        End Set
    End Property
    'was single type
    Public Property IDFA_DPA_ID() As Single
        Get
            IDFA_DPA_ID = mnIDFAT_DPA_ID
        End Get
        Set(ByVal Value As Single)
            mnIDFAT_DPA_ID = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Monensin() As Single
        Get
            ' Additive getters return the stored level. No additive changes any nutrient, rate or
            ' digestibility value in this class.
            ADDITIVES_Monensin = mnAdditive_Monensin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Monensin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Lasalocid() As Single
        Get
            ADDITIVES_Lasalocid = mnAdditive_Lasalocid
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Lasalocid = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Decoquinate() As Single
        Get
            ADDITIVES_Decoquinate = mnAdditive_Decoquinate
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Decoquinate = Value
        End Set
    End Property
    'was single type   not used in the additives
    Public Property ADDITIVES_Yeast() As Single
        Get
            ' Stored and returned like every other additive, whatever the note above it says.
            ADDITIVES_Yeast = mnAdditive_Yeast
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Yeast = Value
        End Set
    End Property
    'was single type   not used in the additives
    Public Property ADDITIVES_Beta_Agonist() As Single
        Get
            ADDITIVES_Beta_Agonist = mnAdditive_Beta_Agonist
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Beta_Agonist = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Virginiamycin() As Single
        Get
            ADDITIVES_Virginiamycin = mnAdditive_Virginiamycin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Virginiamycin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Aureomycin() As Single
        Get
            ADDITIVES_Aureomycin = mnAdditive_Aureomycin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Aureomycin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Chlortetracycline() As Single
        Get
            ADDITIVES_Chlortetracycline = mnAdditive_Chlortetracycline
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Chlortetracycline = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Oxytetracycline() As Single
        Get
            ADDITIVES_Oxytetracycline = mnAdditive_Oxytetracycline
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Oxytetracycline = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Salinomycin() As Single
        Get
            ADDITIVES_Salinomycin = mnAdditive_Salinomycin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Salinomycin = Value
        End Set
    End Property
    'was single type   not used in the additives
    Public Property ADDITIVES_Zinc_Bacitracin() As Single
        Get
            ADDITIVES_Zinc_Bacitracin = mnAdditive_Zinc_Bacitracin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Zinc_Bacitracin = Value
        End Set
    End Property

    'was single type   not used in the additives
    Public Property ADDITIVES_Enzymes() As Single
        Get
            ADDITIVES_Enzymes = mnAdditive_Enzymes
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Enzymes = Value
        End Set
    End Property

    'was single type   not used in the additives
    Public Property ADDITIVES_Toxin_Binders() As Single
        Get
            ADDITIVES_Toxin_Binders = mnAdditive_Toxin_Binders
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Toxin_Binders = Value
        End Set
    End Property

    'was single type   not used in the additives
    Public Property ADDITIVES_Flavor() As Single
        Get
            ADDITIVES_Flavor = mnAdditive_Flavor
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Flavor = Value
        End Set
    End Property

    'was single type   not used in the additives
    Public Property ADDITIVES_Pigment() As Single
        Get
            ADDITIVES_Pigment = mnAdditive_Pigment
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Pigment = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Amprolium() As Single 'mg/kg
        Get
            ADDITIVES_Amprolium = mnAdditive_Amprolium
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Amprolium = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Bambermycin() As Single 'mg/kg
        Get
            ADDITIVES_Bambermycin = mnAdditive_Bambermycin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Bambermycin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Fenbendazole() As Single 'mg/kg
        Get
            ADDITIVES_Fenbendazole = mnAdditive_Fenbendazole
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Fenbendazole = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_MGA() As Single 'mg/kg
        Get
            ADDITIVES_MGA = mnAdditive_MGA
        End Get
        Set(ByVal Value As Single)
            mnAdditive_MGA = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Neomycin_Base() As Single 'mg/kg
        Get
            ADDITIVES_Neomycin_Base = mnAdditive_Neomycin_Base
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Neomycin_Base = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Rabon() As Single 'mg/kg
        Get
            ADDITIVES_Rabon = mnAdditive_Rabon
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Rabon = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Rumatel() As Single 'mg/kg
        Get
            ADDITIVES_Rumatel = mnAdditive_Rumatel
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Rumatel = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Tylosin() As Single 'mg/kg
        Get
            ADDITIVES_Tylosin = mnAdditive_Tylosin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Tylosin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Tilmicosin() As Single 'mg/kg
        Get
            ADDITIVES_Tilmicosin = mnAdditive_Tilmicosin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Tilmicosin = Value
        End Set
    End Property

    Public Property ADDITIVES_EDDI() As Single 'mg/kg
        Get
            ' EDDI is stored apart from Mineral_Iodine, and the getter does not add it to iodine.
            ADDITIVES_EDDI = mnAdditive_EDDI
        End Get
        Set(ByVal Value As Single)
            mnAdditive_EDDI = Value
        End Set
    End Property

    'was single type
    Public Property ADDITIVES_Altosid() As Single 'mg/kg
        Get
            ADDITIVES_Altosid = mnAdditive_Altosid
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Altosid = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Clarifly() As Single 'mg/kg
        Get
            ADDITIVES_Clarifly = mnAdditive_Clarifly
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Clarifly = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Zilpaterol() As Single 'mg/kg
        Get
            ADDITIVES_Zilpaterol = mnAdditive_Zilpaterol
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Zilpaterol = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_BMD() As Single 'mg/kg
        Get
            ADDITIVES_BMD = mnAdditive_BMD
        End Get
        Set(ByVal Value As Single)
            mnAdditive_BMD = Value
        End Set
    End Property

    Public Property ADDITIVES_Sulfamethazine() As Single 'mg/kg
        Get
            ADDITIVES_Sulfamethazine = mnAdditive_Sulfamethazine
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Sulfamethazine = Value
        End Set
    End Property

    'was single type
    Public Property ADDITIVES_Laidlomycin() As Single 'mg/kg
        Get
            ADDITIVES_Laidlomycin = mnAdditive_Laidlomycin
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Laidlomycin = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Poloxalene() As Single 'mg/kg
        Get
            ADDITIVES_Poloxalene = mnAdditive_Poloxalene
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Poloxalene = Value
        End Set
    End Property
    'was single type
    Public Property ADDITIVES_Ractopamine() As Single 'mg/kg
        Get
            ADDITIVES_Ractopamine = mnAdditive_Ractopamine
        End Get
        Set(ByVal Value As Single)
            mnAdditive_Ractopamine = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_Ca() As Single
        Get
            ' Availability values are returned as stored. Mineral_Calcium is not multiplied by
            ' this coefficient when either one is read.
            BioAvails_Ca = mnBioAvails_Ca
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Ca = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_P() As Single
        Get
            BioAvails_P = mnBioAvails_P
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_P = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_Mg() As Single
        Get
            BioAvails_Mg = mnBioAvails_Mg
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Mg = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_K() As Single
        Get
            BioAvails_K = mnBioAvails_K
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_K = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_S() As Single
        Get
            BioAvails_S = mnBioAvails_S
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_S = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_Na() As Single
        Get
            BioAvails_Na = mnBioAvails_Na
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Na = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_CL() As Single
        Get
            ' Visual Basic names are case-insensitive, so callers may write BioAvails_Cl and still
            ' reach this property.
            BioAvails_CL = mnBioAvails_Cl
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Cl = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_FE() As Single
        Get
            BioAvails_FE = mnBioAvails_Fe
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Fe = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_ZN() As Single
        Get
            BioAvails_ZN = mnBioAvails_Zn
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Zn = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_CU() As Single
        Get
            BioAvails_CU = mnBioAvails_Cu
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Cu = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_MN() As Single
        Get
            BioAvails_MN = mnBioAvails_Mn
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Mn = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_SE() As Single
        Get
            BioAvails_SE = mnBioAvails_Se
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Se = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_CO() As Single
        Get
            BioAvails_CO = mnBioAvails_Co
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Co = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_I() As Single
        Get
            BioAvails_I = mnBioAvails_I
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_I = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_VIT_A() As Single
        Get
            BioAvails_VIT_A = mnBioAvails_VitA
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_VitA = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_VIT_D() As Single
        Get
            BioAvails_VIT_D = mnBioAvails_VitD
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_VitD = Value
        End Set
    End Property
    'was single type
    Public Property BioAvails_VIT_E() As Single
        Get
            BioAvails_VIT_E = mnBioAvails_VitE
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_VitE = Value
        End Set
    End Property
    Public Property BioAvails_INOUTTED_DCAD1() As Single
        Get
            ' The property name is spelled INOUTTED while the field says Inputted. Callers must
            ' use the property's spelling.
            BioAvails_INOUTTED_DCAD1 = mnBioAvails_Inputted_DCAD1
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Inputted_DCAD1 = Value
        End Set
    End Property
    Public Property BioAvails_INOUTTED_DCAD2() As Single
        Get
            BioAvails_INOUTTED_DCAD2 = mnBioAvails_Inputted_DCAD2
        End Get
        Set(ByVal Value As Single)
            mnBioAvails_Inputted_DCAD2 = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LDC_Default() As Single
        Get
            ' Defaults are returned as stored and are not clamped to the matching Min and Max when
            ' read.
            Optimize_LDC_Default = mnOptimize_LDC_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LDC_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LBC_Default() As Single
        Get
            Optimize_LBC_Default = mnOptimize_LBC_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LBC_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DC_Default() As Single
        Get
            Optimize_DC_Default = mnOptimize_DC_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DC_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_RH_Default() As Single
        Get
            Optimize_RH_Default = mnOptimize_RH_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_RH_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_GF_Default() As Single
        Get
            Optimize_GF_Default = mnOptimize_GF_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GF_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DP_Default() As Single
        Get
            Optimize_DP_Default = mnOptimize_DP_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DP_default = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LDC_Min() As Single
        Get
            ' Setting a Min does not move the Default or the Max. A Min of 8 with a stored Default
            ' of 5 leaves Default at 5.
            Optimize_LDC_Min = mnOptimize_LDC_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LDC_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LBC_Min() As Single
        Get
            Optimize_LBC_Min = mnOptimize_LBC_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LBC_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DC_Min() As Single
        Get
            Optimize_DC_Min = mnOptimize_DC_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DC_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_RH_Min() As Single
        Get
            Optimize_RH_Min = mnOptimize_RH_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_RH_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_GF_Min() As Single
        Get
            Optimize_GF_Min = mnOptimize_GF_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GF_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DP_Min() As Single
        Get
            Optimize_DP_Min = mnOptimize_DP_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DP_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LDC_Max() As Single
        Get
            ' Max is stored even if it is below Min. With a Min of 5 and a Max of 2, both getters
            ' return those numbers unchanged.
            Optimize_LDC_Max = mnOptimize_LDC_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LDC_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LBC_Max() As Single
        Get
            Optimize_LBC_Max = mnOptimize_LBC_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LBC_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DC_Max() As Single
        Get
            Optimize_DC_Max = mnOptimize_DC_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DC_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_RH_Max() As Single
        Get
            Optimize_RH_Max = mnOptimize_RH_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_RH_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_GF_Max() As Single
        Get
            Optimize_GF_Max = mnOptimize_GF_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GF_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DP_Max() As Single
        Get
            Optimize_DP_Max = mnOptimize_DP_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DP_Max = Value
        End Set
    End Property

    'was single type
    Public Property Optimize_LDC_Safe_Min() As Single
        Get
            ' Safe_Min and Safe_Max are independent of the plain bounds, and their getters return
            ' them as stored.
            Optimize_LDC_Safe_Min = mnOptimize_LDC_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LDC_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LBC_Safe_Min() As Single
        Get
            Optimize_LBC_Safe_Min = mnOptimize_LBC_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LBC_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DC_Safe_Min() As Single
        Get
            Optimize_DC_Safe_Min = mnOptimize_DC_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DC_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_RH_Safe_Min() As Single
        Get
            Optimize_RH_Safe_Min = mnOptimize_RH_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_RH_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_GF_Safe_Min() As Single
        Get
            Optimize_GF_Safe_Min = mnOptimize_GF_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GF_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DP_Safe_Min() As Single
        Get
            Optimize_DP_Safe_Min = mnOptimize_DP_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DP_Safe_Min = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LDC_Safe_Max() As Single
        Get
            Optimize_LDC_Safe_Max = mnOptimize_LDC_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LDC_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_LBC_Safe_Max() As Single
        Get
            Optimize_LBC_Safe_Max = mnOptimize_LBC_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LBC_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DC_Safe_Max() As Single
        Get
            Optimize_DC_Safe_Max = mnOptimize_DC_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DC_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_RH_Safe_Max() As Single
        Get
            Optimize_RH_Safe_Max = mnOptimize_RH_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_RH_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_GF_Safe_Max() As Single
        Get
            Optimize_GF_Safe_Max = mnOptimize_GF_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GF_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Optimize_DP_Safe_Max() As Single
        Get
            Optimize_DP_Safe_Max = mnOptimize_DP_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DP_Safe_Max = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Aflatoxin_B1() As Single
        Get
            ' Mycotoxin levels are returned as stored. No property reports total aflatoxin, so
            ' callers add B1, B2, G1 and G2 themselves.
            Mycotoxin_Aflatoxin_B1 = mnMycotoxin_Aflatoxin_B1
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Aflatoxin_B1 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Aflatoxin_B2() As Single
        Get
            Mycotoxin_Aflatoxin_B2 = mnMycotoxin_Aflatoxin_B2
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Aflatoxin_B2 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Aflatoxin_G1() As Single
        Get
            Mycotoxin_Aflatoxin_G1 = mnMycotoxin_Aflatoxin_G1
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Aflatoxin_G1 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Aflatoxin_G2() As Single
        Get
            Mycotoxin_Aflatoxin_G2 = mnMycotoxin_Aflatoxin_G2
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Aflatoxin_G2 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Vomitoxin() As Single
        Get
            ' Vomitoxin is not combined with the two acetyl DON fields when read.
            Mycotoxin_Vomitoxin = mnMycotoxin_Vomitoxin
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Vomitoxin = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_DON_3_Acetyl() As Single
        Get
            Mycotoxin_DON_3_Acetyl = mnMycotoxin_DON_3_Acetyl
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_DON_3_Acetyl = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_DON_15_Acetyl() As Single
        Get
            Mycotoxin_DON_15_Acetyl = mnMycotoxin_DON_15_Acetyl
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_DON_15_Acetyl = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Zearalenone() As Single
        Get
            Mycotoxin_Zearalenone = mnMycotoxin_Zearalenone
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Zearalenone = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Ochratoxin() As Single
        Get
            Mycotoxin_Ochratoxin = mnMycotoxin_Ochratoxin
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Ochratoxin = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_T2() As Single
        Get
            Mycotoxin_T2 = mnMycotoxin_T2
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_T2 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Fumonisin_B1() As Single
        Get
            Mycotoxin_Fumonisin_B1 = mnMycotoxin_Fumonisin_B1
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Fumonisin_B1 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Fumonisin_B2() As Single
        Get
            Mycotoxin_Fumonisin_B2 = mnMycotoxin_Fumonisin_B2
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Fumonisin_B2 = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Fumonisin_B3() As Single
        Get
            Mycotoxin_Fumonisin_B3 = mnMycotoxin_Fumonisin_B3
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Fumonisin_B3 = Value
        End Set
    End Property

    'was single type
    Public Property Mycotoxin_Mold() As Single
        Get
            ' The mold value is a Single like the toxins. A count above 16,777,216 loses precision
            ' in the same way as vitamin A.
            Mycotoxin_Mold = mnMycotoxin_Mold
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Mold = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Ergot() As Single
        Get
            Mycotoxin_Ergot = mnMycotoxin_Ergot
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Ergot = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Slaframine() As Single
        Get
            Mycotoxin_Slaframine = mnMycotoxin_Slaframine
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Slaframine = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Patulin() As Single
        Get
            Mycotoxin_Patulin = mnMycotoxin_Patulin
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Patulin = Value
        End Set
    End Property
    'was single type
    Public Property Mycotoxin_Citrinin() As Single
        Get
            Mycotoxin_Citrinin = mnMycotoxin_Citrinin
        End Get
        Set(ByVal Value As Single)
            mnMycotoxin_Citrinin = Value
        End Set
    End Property
    Public Property Rates_uNDF_For_CHO_C() As Boolean
        Get
            ' Returns False until set, since a Boolean field defaults to False.
            Rates_uNDF_For_CHO_C = mbRates_uNDF_For_CHO_C
        End Get
        Set(ByVal Value As Boolean)
            ' With Option Strict Off a number can be assigned here: 0 stores False and any other
            ' value, such as 2, stores True. Converting True back to an Integer gives -1, not 1.
            mbRates_uNDF_For_CHO_C = Value
        End Set
    End Property
    'was single type
    Public Property Rates_dNDF_12HR() As Single
        Get
            ' Readings are returned as stored, without interpolation. Rates_dNDF_30HR does not
            ' depend on Rates_dNDF_12HR, and a 30-hour value below the 12-hour one is accepted.
            Rates_dNDF_12HR = mnRates_dNDF_12HR
        End Get
        Set(ByVal Value As Single)
            mnRates_dNDF_12HR = Value
        End Set
    End Property
    'was single type
    Public Property Rates_dNDF_30HR() As Single
        Get
            Rates_dNDF_30HR = mnRates_dNDF_30HR
        End Get
        Set(ByVal Value As Single)
            mnRates_dNDF_30HR = Value
        End Set
    End Property
    'was single type
    Public Property Rates_dNDF_120HR() As Single
        Get
            Rates_dNDF_120HR = mnRates_dNDF_120HR
        End Get
        Set(ByVal Value As Single)
            mnRates_dNDF_120HR = Value
        End Set
    End Property
    'was single type
    Public Property Rates_dNDF_240HR() As Single
        Get
            Rates_dNDF_240HR = mnRates_dNDF_240HR
        End Get
        Set(ByVal Value As Single)
            mnRates_dNDF_240HR = Value
        End Set
    End Property
    Public Property Rates_Use_UN_Ross() As Boolean
        Get
            ' Setting this switch does not clear or change Rates_RUN_Ross or Rates_IUN_Ross. Both
            ' keep their stored values either way.
            Rates_Use_UN_Ross = mbRates_Use_UN_Ross
        End Get
        Set(ByVal Value As Boolean)
            mbRates_Use_UN_Ross = Value
        End Set
    End Property
    'was single type
    Public Property Rates_RUN_Ross() As Single
        Get
            ' Returned as stored whether Rates_Use_UN_Ross is True or False.
            Rates_RUN_Ross = mnRates_RUN_Ross
        End Get
        Set(ByVal Value As Single)
            mnRates_RUN_Ross = Value
        End Set
    End Property
    'was single type
    Public Property Rates_IUN_Ross() As Single
        Get
            Rates_IUN_Ross = mnRates_IUN_Ross
        End Get
        Set(ByVal Value As Single)
            mnRates_IUN_Ross = Value
        End Set
    End Property
    Public Property Rates_dNDF_72HR() As Single
        Get
            ' Declared apart from the other dNDF readings but behaves the same way: it is stored
            ' and returned with no link to them.
            Rates_dNDF_72HR = mnRates_dNDF_72HR
        End Get
        Set(ByVal Value As Single)
            mnRates_dNDF_72HR = Value
        End Set
    End Property
    ''' <summary>
    ''' The LS, DS, GS, LG, DG and GG groups below each have Default, Min, Max, Safe_Min and
    ''' Safe_Max properties, laid out like the earlier optimizer groups and with no ordering checks.
    ''' </summary>
    Public Property Optimize_LS_Default() As Single
        Get
            Optimize_LS_Default = mnOptimize_LS_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LS_default = Value
        End Set
    End Property


    Public Property Optimize_LS_Min() As Single
        Get
            Optimize_LS_Min = mnOptimize_LS_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LS_Min = Value
        End Set
    End Property


    Public Property Optimize_LS_Max() As Single
        Get
            Optimize_LS_Max = mnOptimize_LS_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LS_Max = Value
        End Set
    End Property


    Public Property Optimize_LS_Safe_Min() As Single
        Get
            Optimize_LS_Safe_Min = mnOptimize_LS_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LS_Safe_Min = Value
        End Set
    End Property


    ''' <summary>
    ''' Safe_Max is not compared with Optimize_LS_Max. Both read back exactly as set.
    ''' </summary>
    Public Property Optimize_LS_Safe_Max() As Single
        Get
            Optimize_LS_Safe_Max = mnOptimize_LS_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LS_Safe_Max = Value
        End Set
    End Property
    Public Property Optimize_DS_Default() As Single
        Get
            Optimize_DS_Default = mnOptimize_DS_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DS_default = Value
        End Set
    End Property


    ''' <summary>
    ''' Written Optimize_Ds_Min with a lower-case s. Visual Basic ignores case, so Optimize_DS_Min
    ''' in a caller binds to this property.
    ''' </summary>
    Public Property Optimize_Ds_Min() As Single
        Get
            Optimize_Ds_Min = mnOptimize_DS_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DS_Min = Value
        End Set
    End Property


    Public Property Optimize_DS_Max() As Single
        Get
            Optimize_DS_Max = mnOptimize_DS_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DS_Max = Value
        End Set
    End Property


    Public Property Optimize_DS_Safe_Min() As Single
        Get
            Optimize_DS_Safe_Min = mnOptimize_DS_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DS_Safe_Min = Value
        End Set
    End Property


    Public Property Optimize_DS_Safe_Max() As Single
        Get
            Optimize_DS_Safe_Max = mnOptimize_DS_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DS_Safe_Max = Value
        End Set
    End Property

    ''' <summary>
    ''' The GS group is declared before the LG group, unlike the field order. Declaration order has
    ''' no effect on behavior.
    ''' </summary>
    Public Property Optimize_GS_Default() As Single
        Get
            Optimize_GS_Default = mnOptimize_GS_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GS_default = Value
        End Set
    End Property


    Public Property Optimize_GS_Min() As Single
        Get
            Optimize_GS_Min = mnOptimize_GS_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GS_Min = Value
        End Set
    End Property


    Public Property Optimize_GS_Max() As Single
        Get
            Optimize_GS_Max = mnOptimize_GS_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GS_Max = Value
        End Set
    End Property


    Public Property Optimize_GS_Safe_Min() As Single
        Get
            Optimize_GS_Safe_Min = mnOptimize_GS_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GS_Safe_Min = Value
        End Set
    End Property


    Public Property Optimize_GS_Safe_Max() As Single
        Get
            Optimize_GS_Safe_Max = mnOptimize_GS_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GS_Safe_Max = Value
        End Set
    End Property

    ''' <summary>
    ''' In the LG group, Default, Min, Max, Safe_Min and Safe_Max map one-to-one onto the
    ''' mnOptimize_LG_* fields.
    ''' </summary>
    Public Property Optimize_LG_Default() As Single
        Get
            Optimize_LG_Default = mnOptimize_LG_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LG_default = Value
        End Set
    End Property


    Public Property Optimize_LG_Min() As Single
        Get
            Optimize_LG_Min = mnOptimize_LG_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LG_Min = Value
        End Set
    End Property


    Public Property Optimize_LG_Max() As Single
        Get
            Optimize_LG_Max = mnOptimize_LG_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LG_Max = Value
        End Set
    End Property


    Public Property Optimize_LG_Safe_Min() As Single
        Get
            Optimize_LG_Safe_Min = mnOptimize_LG_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LG_Safe_Min = Value
        End Set
    End Property


    Public Property Optimize_LG_Safe_Max() As Single
        Get
            Optimize_LG_Safe_Max = mnOptimize_LG_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_LG_Safe_Max = Value
        End Set
    End Property

    ''' <summary>
    ''' The DG group uses the same mapping onto mnOptimize_DG_* fields, with no check that Default
    ''' lies between Min and Max.
    ''' </summary>
    Public Property Optimize_DG_Default() As Single
        Get
            Optimize_DG_Default = mnOptimize_DG_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DG_default = Value
        End Set
    End Property


    Public Property Optimize_DG_Min() As Single
        Get
            Optimize_DG_Min = mnOptimize_DG_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DG_Min = Value
        End Set
    End Property


    Public Property Optimize_DG_Max() As Single
        Get
            Optimize_DG_Max = mnOptimize_DG_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DG_Max = Value
        End Set
    End Property


    Public Property Optimize_DG_Safe_Min() As Single
        Get
            Optimize_DG_Safe_Min = mnOptimize_DG_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DG_Safe_Min = Value
        End Set
    End Property


    Public Property Optimize_DG_Safe_Max() As Single
        Get
            Optimize_DG_Safe_Max = mnOptimize_DG_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_DG_Safe_Max = Value
        End Set
    End Property

    ''' <summary>
    ''' GG is the last optimizer group. As with the others, setting one bound never adjusts another.
    ''' </summary>
    Public Property Optimize_GG_Default() As Single
        Get
            Optimize_GG_Default = mnOptimize_GG_default
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GG_default = Value
        End Set
    End Property


    Public Property Optimize_GG_Min() As Single
        Get
            Optimize_GG_Min = mnOptimize_GG_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GG_Min = Value
        End Set
    End Property


    Public Property Optimize_GG_Max() As Single
        Get
            Optimize_GG_Max = mnOptimize_GG_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GG_Max = Value
        End Set
    End Property


    Public Property Optimize_GG_Safe_Min() As Single
        Get
            Optimize_GG_Safe_Min = mnOptimize_GG_Safe_Min
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GG_Safe_Min = Value
        End Set
    End Property


    Public Property Optimize_GG_Safe_Max() As Single
        Get
            ' Like every other setter, this one only stores the value, so reading
            ' Optimize_GG_Safe_Max returns exactly what was last assigned.
            Optimize_GG_Safe_Max = mnOptimize_GG_Safe_Max
        End Get
        Set(ByVal Value As Single)
            mnOptimize_GG_Safe_Max = Value
        End Set
    End Property
End Class
