''' <summary>
''' This class holds every feed-data key the ration model looks up by name. Each key has one Private
''' Shared field with a Public Shared property over it. The names read like constants, but every
''' property has a public setter. Any code in the process can rename a key, and every reader after
''' that sees the new text. Nothing here saves a change, so a new process starts again from the
''' field initializers below.
''' </summary>
Public Class cConstantsChemcalComponents
    ''' <summary>
    ''' The fields have no lock. Each assignment swaps one string reference, so a reader on another
    ''' thread sees the old key or the new one, never a mix. Renaming two keys takes two separate
    ''' writes, though, and a reader that runs between them sees one changed and one unchanged. No
    ''' initializer reads another field, so reordering these declarations does not change any
    ''' starting value.
    ''' </summary>
    Private Shared msGeneral_DM As String = "DM"
    ''' <summary>
    ''' Conc, Forage and Density, like DM above, are single words with no space, hyphen or
    ''' underscore, so they can go into a lookup or an expression without quoting. The General_
    ''' prefix is part of the field and property names only. No key text in this class starts with
    ''' General.
    ''' </summary>
    Private Shared msGeneral_Conc As String = "Conc"
    Private Shared msGeneral_Forage As String = "Forage"
    Private Shared msGeneral_Density As String = "Density"
    ''' <summary>
    ''' NEl_3X mixes case: NE is upper case, the l after it is lower case, and the X at the end is
    ''' upper case again. A lookup that compares case must use exactly this casing. The three
    ''' Inputted keys below also contain NE but begin with the word Inputted and a space, so none of
    ''' them can be reached from this key.
    ''' </summary>
    Private Shared msGeneral_NEl_3X As String = "NEl_3X"
    ''' <summary>
    ''' This is the first key with a space inside it; many below also have spaces or hyphens. If one
    ''' is placed in SQL text or a DataColumn expression, it has to be bracketed there.
    ''' </summary>
    Private Shared msGeneral_Vegetable_Fat As String = "Vegetable Fat"
    ''' <summary>
    ''' Animal Protein is declared in the general group, not with the Protine_ keys, and is reached
    ''' only through General_Animal_Protein. A search among the protein properties will not find it,
    ''' and renaming Protine_CP or any other protein key leaves it unchanged.
    ''' </summary>
    Private Shared msGeneral_Animal_Protein As String = "Animal Protein"
    ''' <summary>
    ''' The three Inputted keys are the word Inputted, a space, then a short code. For example,
    ''' Inputted plus a space plus TDN gives Inputted TDN, 12 characters. The two DCAD keys in the
    ''' bioavailability group also start with Inputted, but they join it with an underscore, as in
    ''' Inputted_DCAD1, so the two groups cannot share a separator.
    ''' </summary>
    Private Shared msGeneral_Inputted_NEg As String = "Inputted NEg"
    Private Shared msGeneral_Inputted_NEm As String = "Inputted NEm"
    Private Shared msGeneral_Inputted_TDN As String = "Inputted TDN"
    ''' <summary>
    ''' Salt is a general key of its own. It is separate from the Na and Cl keys in the mineral
    ''' group and from their Na_BioAvail and Cl_BioAvail keys, and renaming any one of these leaves
    ''' the others as they were.
    ''' </summary>
    Private Shared msGeneral_Salt As String = "Salt"
    ''' <summary>
    ''' TSI is three capitals with no separator. Like DM, it is matched as written, and a lookup
    ''' that compares case needs all three letters in upper case.
    ''' </summary>
    Private Shared msGeneral_TSI As String = "TSI"
    ''' <summary>
    ''' The key text and the property name General_Gosypol use the same spelling, Gosypol. Data
    ''' keyed under any other spelling is not matched through this property, so search for Gosypol
    ''' exactly as written when tracing it.
    ''' </summary>
    Private Shared msGeneral_Gosypol As String = "Gosypol"
    ''' <summary>
    ''' Urea and CP_NPN are separate keys. Renaming one has no effect on the other.
    ''' </summary>
    Private Shared msGeneral_Urea As String = "Urea"
    ''' <summary>
    ''' CP_NPN begins with the same two letters as the protein key CP, but it is a general key read
    ''' through General_CP_NPN. A lookup that matched by prefix would find both CP and CP_NPN for
    ''' the text CP, so keys have to be compared whole.
    ''' </summary>
    Private Shared msGeneral_CP_NPN As String = "CP_NPN"
    ''' <summary>
    ''' UNDF here and uNDF-For-CHO-C in the rates group are different keys with different text.
    ''' </summary>
    Private Shared msGeneral_UNDF As String = "UNDF"
    ''' <summary>
    ''' dStarch2 and dStarch7 differ only in their final digit, and both begin with a lower-case d.
    ''' They are separate from the CHO key Starch and from Calibrate_Starch, although all four
    ''' contain the word Starch.
    ''' </summary>
    Private Shared msGeneral_dStarch2 As String = "dStarch2"
    Private Shared msGeneral_dStarch7 As String = "dStarch7"
    ''' <summary>
    ''' The key text starts with a lower-case d, while the field and the General_DNDF_X property
    ''' spell DNDF. The data must match the stored text, not the property name.
    ''' </summary>
    Private Shared msGeneral_DNDF_X As String = "dNDF_X"
    ''' <summary>
    ''' This key joins its words with underscores. The hour-specific dNDF keys in the rates group
    ''' use hyphens instead (dNDF-30HR), so the two groups cannot share a separator when keys are
    ''' typed by hand.
    ''' </summary>
    Private Shared msGeneral_dNDF_In_Vitro_Hours As String = "dNDF_In_Vitro_Hours"
    ''' <summary>
    ''' Calibrate_Starch and Calibrate_Fiber join their words with underscores. They are separate
    ''' from the CHO group's Starch and Soluble Fiber keys, so renaming CHO_Starch or
    ''' CHO_Soluble_Fiber does not change either Calibrate key.
    ''' </summary>
    Private Shared msGeneral_Calibrate_Starch As String = "Calibrate_Starch"
    Private Shared msGeneral_Calibrate_Fiber As String = "Calibrate_Fiber"
    ''' <summary>
    ''' GPN and FPN are both three capitals and differ only in their first letter. Each has its own
    ''' field and property, General_GPN and General_FPN, so one can be renamed without the other.
    ''' </summary>
    Private Shared msGeneral_GPN As String = "GPN"
    Private Shared msGeneral_FPN As String = "FPN"


    ''' <summary>
    ''' Both the fields and the properties for protein keys use the Protine_ prefix, so search for
    ''' that prefix when tracing them.
    ''' </summary>
    Private Shared msProtine_CP As String = "CP"
    ''' <summary>
    ''' SP, NH3, ADIP and RUP are short upper-case protein keys. NH3 is the only key in the protein
    ''' group that contains a digit, and that digit is part of the text the data must match.
    ''' </summary>
    Private Shared msProtine_SP As String = "SP"
    Private Shared msProtine_NH3 As String = "NH3"
    Private Shared msProtine_ADIP As String = "ADIP"
    ''' <summary>
    ''' The field ends in _CP and the property is Protine_NDIPCP, but the key text is plain NDIP.
    ''' </summary>
    Private Shared msProtine_NDIP_CP As String = "NDIP"
    ''' <summary>
    ''' RUP closes the protein group. The six fields run CP, SP, NH3, ADIP, NDIP and RUP, and their
    ''' properties are declared in that same order, ending with Protine_RUP.
    ''' </summary>
    Private Shared msProtine_RUP As String = "RUP"

    ''' <summary>
    ''' The CHO group opens with five acid keys: Acetic, Propionic, Butyric, Lactic and Other OAs.
    ''' Of these, only Other OAs has a space, and its OAs ends in a lower-case s that a
    ''' case-sensitive lookup must match.
    ''' </summary>
    Private Shared msCHO_Acetic As String = "Acetic"
    Private Shared msCHO_Propionic As String = "Propionic"
    Private Shared msCHO_Butyric As String = "Butyric"
    Private Shared msCHO_Lactic As String = "Lactic"
    Private Shared msCHO_Other_OAs As String = "Other OAs"
    ''' <summary>
    ''' Sugar, Starch and Soluble Fiber follow the acids. Soluble Fiber has a space, while the
    ''' general group's Calibrate_Fiber uses an underscore, so the two fiber keys do not share a
    ''' separator.
    ''' </summary>
    Private Shared msCHO_Sugar As String = "Sugar"
    Private Shared msCHO_Starch As String = "Starch"
    Private Shared msCHO_Soluble_Fiber As String = "Soluble Fiber"
    ''' <summary>
    ''' ADF and the aNDFom key below differ in more than one letter. aNDFom starts with a lower-case
    ''' a and ends in om, so neither key can be built from the other by adding or removing a prefix.
    ''' </summary>
    Private Shared msCHO_ADF As String = "ADF"
    ''' <summary>
    ''' CHO_NDF returns aNDFom, not NDF. Feed data must carry a column spelled aNDFom for any lookup
    ''' through this property to find a value.
    ''' </summary>
    Private Shared msCHO_NDF As String = "aNDFom"
    ''' <summary>
    ''' peNDF starts with lower-case letters and contains NDF. A lookup that matched by containment
    ''' on NDF would hit peNDF, aNDFom, UNDF, the dNDF keys and uNDF-For-CHO-C alike, so these keys
    ''' have to be compared whole.
    ''' </summary>
    Private Shared msCHO_peNDF As String = "peNDF"
    ''' <summary>
    ''' CHO_Lignin_DM returns plain Lignin. The _DM in the field and property names is not part of
    ''' the key.
    ''' </summary>
    Private Shared msCHO_Lignin_DM As String = "Lignin"
    ''' <summary>
    ''' The key text is Ash, with a capital A and lower-case sh, while the field and the property
    ''' CHO_ASH spell it in capitals. A lookup that compares case must use Ash, not ASH.
    ''' </summary>
    Private Shared msCHO_ASH As String = "Ash"
    ''' <summary>
    ''' NFC is the last CHO key. Every key in this group is a fixed literal in its initializer, not
    ''' something computed from another key, so a value for NFC has to arrive in the data under this
    ''' exact text.
    ''' </summary>
    Private Shared msCHO_NFC As String = "NFC"

    ''' <summary>
    ''' EE, TFA_EE and TFA_DM are three separate columns. The suffix is part of each key, not
    ''' something added at lookup.
    ''' </summary>
    Private Shared msFAT_EE As String = "EE"
    ''' <summary>
    ''' TFA_EE is six characters and TFA_DM is six characters. Neither is EE or DM with a prefix
    ''' added, so a rename of FAT_EE or General_DM leaves both TFA keys exactly as they were.
    ''' </summary>
    Private Shared msFAT_TFA_EE As String = "TFA_EE"
    Private Shared msFAT_TFA_DM As String = "TFA_DM"
    ''' <summary>
    ''' Glycerol has no ID key in the IDFA group, unlike the fatty-acid keys that follow it. The
    ''' IDFA region has no Glycerol_ID, so any code that pairs each fat key with an ID key finds no
    ''' partner for this one.
    ''' </summary>
    Private Shared msFAT_Glycerol As String = "Glycerol"
    ''' <summary>
    ''' Each of these fatty-acid keys is a C, two digits, an underscore and one digit, as in C12_0
    ''' and C16_1. Their ID keys in the IDFA region add _ID, so C12_0 becomes C12_0_ID, eight
    ''' characters long.
    ''' </summary>
    Private Shared msFAT_C12_0 As String = "C12_0"
    Private Shared msFAT_C14_0 As String = "C14_0"
    Private Shared msFAT_C16_0 As String = "C16_0"
    Private Shared msFAT_C16_1 As String = "C16_1"
    Private Shared msFAT_C18_0 As String = "C18_0"
    ''' <summary>
    ''' C18_1_Trans and C18_1_Cis share the prefix C18_1 and add a word in mixed case. Their ID keys
    ''' keep that casing, C18_1_Trans_ID and C18_1_Cis_ID, so a lookup that compares case must keep
    ''' Trans and Cis capitalised.
    ''' </summary>
    Private Shared msFAT_C18_1_Trans As String = "C18_1_Trans"
    Private Shared msFAT_C18_1_Cis As String = "C18_1_Cis"
    Private Shared msFAT_C18_2 As String = "C18_2"
    Private Shared msFAT_C18_3 As String = "C18_3"
    ''' <summary>
    ''' Other Lipid is the only key in the fat group with a space. Every other fat key uses
    ''' underscores or no separator at all.
    ''' </summary>
    Private Shared msFAT_Other_Lipid As String = "Other Lipid"
    ''' <summary>
    ''' DHA, EPA, C18_4 and DPA are declared after Other Lipid. Their ID keys sit at the end of the
    ''' IDFA region, after Ash_ID, not next to C18_3_ID.
    ''' </summary>
    Private Shared msFAT_DHA As String = "DHA"
    Private Shared msFAT_EPA As String = "EPA"
    Private Shared msFAT_C18_4 As String = "C18_4"
    Private Shared msFAT_DPA As String = "DPA"

    ''' <summary>
    ''' The first ten amino-acid keys, MET through TRP, are each three upper-case letters. The AA_
    ''' prefix belongs only to the field and property names and never appears in the key text.
    ''' </summary>
    Private Shared msAA_MET As String = "MET"
    Private Shared msAA_LYS As String = "LYS"
    Private Shared msAA_ARG As String = "ARG"
    Private Shared msAA_THR As String = "THR"
    Private Shared msAA_LEU As String = "LEU"
    Private Shared msAA_ILE As String = "ILE"
    Private Shared msAA_VAL As String = "VAL"
    Private Shared msAA_HIS As String = "HIS"
    Private Shared msAA_PHE As String = "PHE"
    Private Shared msAA_TRP As String = "TRP"
    ''' <summary>
    ''' Leucine, Isoleucine and Valine are keys of their own, beside LEU, ILE and VAL. The two
    ''' spellings name different columns, and renaming one key of a pair leaves the other unchanged.
    ''' </summary>
    Private Shared msAA_Leucine As String = "Leucine"
    Private Shared msAA_Isoleucine As String = "Isoleucine"
    Private Shared msAA_Valine As String = "Valine"

    ''' <summary>
    ''' Ca has a capital C and a lower-case a. The symbol keys in this group keep that casing, and
    ''' the bioavailability keys reuse it, so Ca gives Ca_BioAvail, and Mg gives Mg_BioAvail.
    ''' </summary>
    Private Shared msMineral_Calcium As String = "Ca"
    ''' <summary>
    ''' The field is spelled msMineral_Phosphors but the property is Mineral_Phosphorus. Search for
    ''' both names when tracing where the P key is read or changed.
    ''' </summary>
    Private Shared msMineral_Phosphors As String = "P"
    Private Shared msMineral_Magnesium As String = "Mg"
    Private Shared msMineral_Potassium As String = "K"
    Private Shared msMineral_Sulfur As String = "S"
    Private Shared msMineral_Sodium As String = "Na"
    ''' <summary>
    ''' The key is Cl with a lower-case l. Its bioavailability key, Cl_BioAvail, is read through
    ''' BioAvails_CL, whose name is in capitals even though the key text is not.
    ''' </summary>
    Private Shared msMineral_Chlorine As String = "Cl"
    Private Shared msMineral_Iron As String = "Fe"
    Private Shared msMineral_Zinc As String = "Zn"
    Private Shared msMineral_Copper As String = "Cu"
    Private Shared msMineral_Manganese As String = "Mn"
    Private Shared msMineral_Selenium As String = "Se"
    ''' <summary>
    ''' The field and the property Mineral_Cobolt spell Cobolt, while the vitamin group's key is
    ''' Organic_Cobalt. Search for both spellings when tracing cobalt keys. The key here is Co, and
    ''' Co_BioAvail is read through BioAvails_CO.
    ''' </summary>
    Private Shared msMineral_Cobolt As String = "Co"
    Private Shared msMineral_Iodine As String = "I"
    ''' <summary>
    ''' P avail is a separate key from P. A value stored under one is not found by a lookup on the
    ''' other, and the space inside the key is part of the text.
    ''' </summary>
    Private Shared msMineral_P_avail As String = "P avail"
    ''' <summary>
    ''' Organic iron is the only organic mineral key in the mineral group, and its text uses a space
    ''' rather than the underscore of the Organic_ keys in the vitamin group.
    ''' </summary>
    Private Shared msMineral_Organic_Fe As String = "Organic Fe"
    ''' <summary>
    ''' Molybdenum is written out in full, unlike the symbol keys above. It has no _BioAvail key in
    ''' the bioavailability group, and no organic key in either group.
    ''' </summary>
    Private Shared msMineral_Molybdenum As String = "Molybdenum"

    ''' <summary>
    ''' The vitamin keys mix spaces (Vitamin A, Natural VitE) and underscores (Vit_C,
    ''' Beta_Carotene). Each one must match the data column exactly.
    ''' </summary>
    Private Shared msVit_Vitamin_A As String = "Vitamin A"
    ''' <summary>
    ''' Vitamin D and Vitamin E, like Vitamin A, have a space after Vitamin. Their bioavailability
    ''' keys drop both the space and the itamin, giving VitD_BioAvail and VitE_BioAvail, so neither
    ''' can be built from these keys.
    ''' </summary>
    Private Shared msVit_Vitamin_D As String = "Vitamin D"
    ''' <summary>
    ''' Vitamin E and Natural VitE below are separate keys. The second has no space between Vit and
    ''' E, so replacing the word Vitamin in one does not produce the other.
    ''' </summary>
    Private Shared msVit_Vitamin_E As String = "Vitamin E"
    ''' <summary>
    ''' Niacin, Biotin and Choline are one word each, with no Vit_ prefix in the key text, unlike
    ''' Vit_C and Vit_B12 further down the group.
    ''' </summary>
    Private Shared msVit_Niacin As String = "Niacin"
    Private Shared msVit_Biotin As String = "Biotin"
    Private Shared msVit_Choline As String = "Choline"
    ''' <summary>
    ''' Chromium is a plain key in the vitamin group. Organic_Chromium below is a separate key, and
    ''' the mineral group has no chromium key at all.
    ''' </summary>
    Private Shared msVit_Chromium As String = "Chromium"

    ''' <summary>
    ''' The organic mineral keys for chromium, zinc, copper, manganese, selenium and cobalt live in
    ''' the vitamin group. Look for them under Vit_Organic_, not Mineral_. These keys join their
    ''' words with underscores.
    ''' </summary>
    Private Shared msVit_Organic_Chromium As String = "Organic_Chromium"
    ''' <summary>
    ''' Organic_Zinc and the other organic keys use the element's full name, while the mineral group
    ''' uses symbols. So Organic_Zinc and Zn are two separate keys, and a rename of Mineral_Zinc
    ''' leaves Organic_Zinc as it was.
    ''' </summary>
    Private Shared msVit_Organic_Zinc As String = "Organic_Zinc"
    Private Shared msVit_Organic_Copper As String = "Organic_Copper"
    Private Shared msVit_Organic_Manganese As String = "Organic_Manganese"
    Private Shared msVit_Organic_Selenium As String = "Organic_Selenium"
    Private Shared msVit_Organic_Cobalt As String = "Organic_Cobalt"

    ''' <summary>
    ''' Carotene and Beta_Carotene are separate keys, each with its own property.
    ''' </summary>
    Private Shared msVit_Carotene As String = "Carotene"
    Private Shared msVit_Beta_Carotene As String = "Beta_Carotene"
    ''' <summary>
    ''' Thiamine through Vit_B12 are one key each, but their forms differ. Vit_C and Vit_B12 carry a
    ''' Vit_ prefix inside the key text, while PantothenicAcid and FolicAcid run two words together
    ''' with no separator.
    ''' </summary>
    Private Shared msVit_Thiamine As String = "Thiamine"
    Private Shared msVit_Natural_Vit_E As String = "Natural VitE"
    Private Shared msVit_Menadione As String = "Menadione"
    ''' <summary>
    ''' The property name Vit_Vit_C is the group prefix Vit_ followed by the key text Vit_C.
    ''' Vit_Vit_B12 is built the same way, so Vit_ appears twice in both names.
    ''' </summary>
    Private Shared msVit_Vit_C As String = "Vit_C"
    Private Shared msVit_Riboflavin As String = "Riboflavin"
    Private Shared msVit_PantothenicAcid As String = "PantothenicAcid"
    Private Shared msVit_Pyridoxine As String = "Pyridoxine"
    Private Shared msVit_FolicAcid As String = "FolicAcid"
    Private Shared msVit_Vit_B12 As String = "Vit_B12"

    ''' <summary>
    ''' A CHO rate key is the fraction label, a space, then kd. The ID key for the same label swaps
    ''' kd for ID, so CHO-A1 kd and CHO-A1 ID belong to the same fraction.
    ''' </summary>
    Private Shared msRates_CHO_A1_kd As String = "CHO-A1 kd"
    ''' <summary>
    ''' Each CHO kd key is CHO, a hyphen, the fraction label, a space and kd. A label with a digit
    ''' gives nine characters, as in CHO-A2 kd. The label C has no digit, so CHO-C kd has eight.
    ''' </summary>
    Private Shared msRates_CHO_A2_kd As String = "CHO-A2 kd"
    Private Shared msRates_CHO_A3_kd As String = "CHO-A3 kd"
    Private Shared msRates_CHO_A4_kd As String = "CHO-A4 kd"

    ''' <summary>
    ''' The B fractions run from B1 to B3. There are three B keys here against four A keys above,
    ''' and no B4 key exists in either the kd group or the ID group.
    ''' </summary>
    Private Shared msRates_CHO_B1_kd As String = "CHO-B1 kd"
    Private Shared msRates_CHO_B2_kd As String = "CHO-B2 kd"
    Private Shared msRates_CHO_B3_kd As String = "CHO-B3 kd"

    ''' <summary>
    ''' CHO-C kd is the only CHO rate key whose label has no digit. Its ID partner, CHO-C ID, has
    ''' the same form.
    ''' </summary>
    Private Shared msRates_CHO_C_kd As String = "CHO-C kd"

    ''' <summary>
    ''' The property Rates_PRT_A_kd reads this field, msRates_PROT_A_kd, and returns Prt-A1 kd. The
    ''' property name uses PRT, the field uses PROT, and the key text uses Prt, so tracing this key
    ''' needs all three spellings.
    ''' </summary>
    Private Shared msRates_PROT_A_kd As String = "Prt-A1 kd"

    ''' <summary>
    ''' The field and property names number the protein fractions A, B1, B2 and B3, but the key
    ''' texts use A1, A2, B1 and B2. For example, Rates_PRT_B1_kd returns Prt-A2 kd and
    ''' Rates_PRT_B2_kd returns Prt-B1 kd, so the data must follow the key text, not the property
    ''' name.
    ''' </summary>
    Private Shared msRates_PROT_B1_kd As String = "Prt-A2 kd"
    ''' <summary>
    ''' The ID group repeats the same mapping. IDS_PRT_B2_ID returns Prt-B1 ID, which is the ID
    ''' partner of Prt-B1 kd from Rates_PRT_B2_kd, so a given property suffix leads to the same
    ''' label in both groups.
    ''' </summary>
    Private Shared msRates_PROT_B2_kd As String = "Prt-B1 kd"
    Private Shared msRates_PROT_B3_kd As String = "Prt-B2 kd"

    ''' <summary>
    ''' The protein C keys here and in the ID group start with Prot-, while the other protein keys
    ''' start with Prt-. The data must use each text exactly as stored.
    ''' </summary>
    Private Shared msRates_PROT_C_kd As String = "Prot-C kd"

    ''' <summary>
    ''' The ID keys mirror the kd keys above. There are 8 CHO fractions (A1 to A4, B1 to B3, C) and
    ''' 5 protein fractions, so 13 ID keys match 13 kd keys. The two groups stay one-to-one only if
    ''' a new fraction gets a key in both.
    ''' </summary>
    Private Shared msIDS_CHO_A1_ID As String = "CHO-A1 ID"
    ''' <summary>
    ''' ID and kd are both two characters long, so each ID key is the same length as its kd partner.
    ''' CHO-A2 ID and CHO-A2 kd are both nine characters, and CHO-C ID and CHO-C kd are both eight.
    ''' </summary>
    Private Shared msIDS_CHO_A2_ID As String = "CHO-A2 ID"
    Private Shared msIDS_CHO_A3_ID As String = "CHO-A3 ID"
    Private Shared msIDS_CHO_A4_ID As String = "CHO-A4 ID"

    Private Shared msIDS_CHO_B1_ID As String = "CHO-B1 ID"
    Private Shared msIDS_CHO_B2_ID As String = "CHO-B2 ID"
    Private Shared msIDS_CHO_B3_ID As String = "CHO-B3 ID"

    ''' <summary>
    ''' CHO-C ID has no digit in its label, matching CHO-C kd.
    ''' </summary>
    Private Shared msIDS_CHO_C_ID As String = "CHO-C ID"

    ''' <summary>
    ''' IDS_PRT_A_ID reads msIDS_PROT_A_ID and returns Prt-A1 ID. As in the kd group, the property
    ''' uses PRT, the field uses PROT, and the key uses Prt.
    ''' </summary>
    Private Shared msIDS_PROT_A_ID As String = "Prt-A1 ID"

    ''' <summary>
    ''' As in the kd group, IDS_PRT_B1_ID returns Prt-A2 ID and IDS_PRT_B3_ID returns Prt-B2 ID. A
    ''' caller that derives a label from the property name gets a different text than this field
    ''' holds.
    ''' </summary>
    Private Shared msIDS_PROT_B1_ID As String = "Prt-A2 ID"
    Private Shared msIDS_PROT_B2_ID As String = "Prt-B1 ID"
    Private Shared msIDS_PROT_B3_ID As String = "Prt-B2 ID"

    ''' <summary>
    ''' Prot-C ID pairs with Prot-C kd. Both keep the longer Prot- start, so swapping kd for ID
    ''' still turns one into the other.
    ''' </summary>
    Private Shared msIDS_PROT_C_ID As String = "Prot-C ID"

#Region "Extra AFB1 Values Updated"
    ''' <summary>
    ''' IDFA_FAT returns this key. Its text, IDs_FAs_ID, shares no stem with FAT_EE or the TFA keys,
    ''' so it cannot be derived from any of them.
    ''' </summary>
    Private Shared msIDFAT_Fat_ID As String = "IDs_FAs_ID"
    ''' <summary>
    ''' Most fatty-acid ID keys here are the composition key plus _ID; for example C16_0 and
    ''' C16_0_ID. The pattern does not hold for every entry in the group, so each ID key is meant to
    ''' be read from its own property, not derived by string concatenation.
    ''' </summary>
    Private Shared msIDFAT_C12_0 As String = "C12_0_ID"
    ''' <summary>
    ''' IDFA_C12_0 through IDFA_C18_3 return texts that start with the same characters as FAT_C12_0
    ''' through FAT_C18_3. Each pair is set in separate fields, so after a rename of a FAT_ key, the
    ''' matching IDFA_ key keeps its old text.
    ''' </summary>
    Private Shared msIDFAT_C14_0 As String = "C14_0_ID"
    Private Shared msIDFAT_C16_0 As String = "C16_0_ID"
    Private Shared msIDFAT_C16_1 As String = "C16_1_ID"
    Private Shared msIDFAT_C18_0 As String = "C18_0_ID"
    ''' <summary>
    ''' C18_1_Trans_ID is the longest key in this run at 14 characters: C18_1_Trans is 11, and _ID
    ''' adds 3.
    ''' </summary>
    Private Shared msIDFAT_C18_1_Trans As String = "C18_1_Trans_ID"
    Private Shared msIDFAT_C18_1_Cis As String = "C18_1_Cis_ID"
    Private Shared msIDFAT_C18_2 As String = "C18_2_ID"
    Private Shared msIDFAT_C18_3 As String = "C18_3_ID"
    ''' <summary>
    ''' This ID key is not the composition key with _ID added. FAT_Other_Lipid holds Other Lipid,
    ''' with a space, and appending _ID gives Other Lipid_ID. That misses this OtherLipid_ID column,
    ''' so read this key through IDFA_OtherLipid_ID rather than building it.
    ''' </summary>
    Private Shared msIDFAT_Other_Lipid As String = "OtherLipid_ID"
    ''' <summary>
    ''' Lipolysis Rate and Adjustment Factor belong to the fatty-acid ID group but have no _ID
    ''' suffix. They also have no matching composition key in the fat group.
    ''' </summary>
    Private Shared msIDFAT_Lipolysis_Rate As String = "Lipolysis Rate"
    ''' <summary>
    ''' The key spells out Adjustment Factor with a space, while the field and the property shorten
    ''' it to Adj_Factor. When tracing it, search for Adj in code and for the full words in data.
    ''' </summary>
    Private Shared msIDFAT_Adj_Factor As String = "Adjustment Factor"
    ''' <summary>
    ''' Ash_ID follows the _ID pattern on the CHO_ASH key, Ash. It is reached only through IDFA_Ash,
    ''' not through the CHO properties.
    ''' </summary>
    Private Shared msIDFAT_Ash As String = "Ash_ID"


    ''' <summary>
    ''' These four ID keys follow the _ID pattern on C18_4, DHA, EPA and DPA, which are declared
    ''' with the other fatty acids above.
    ''' </summary>
    Private Shared msIDFAT_C18_4_ID As String = "C18_4_ID"
    ''' <summary>
    ''' The properties for these four keep the _ID suffix in their names, IDFA_C18_4_ID through
    ''' IDFA_DPA_ID, while the properties for C12_0 through C18_3 drop it, as in IDFA_C12_0. The
    ''' region that ends below holds only these IDFAT fields; their IDFA_ properties are declared
    ''' with the other properties, outside it.
    ''' </summary>
    Private Shared msIDFAT_DHA_ID As String = "DHA_ID"
    Private Shared msIDFAT_EPA_ID As String = "EPA_ID"
    Private Shared msIDFAT_DPA_ID As String = "DPA_ID"


#End Region

    ''' <summary>
    ''' Most additive keys are the compound name, with underscores joining multi-word names.
    ''' Neomycin Base instead has a space, so it must be matched as written.
    ''' </summary>
    Private Shared msAdditive_Monensin As String = "Monensin"
    ''' <summary>
    ''' Most additive keys here are the name with a capital first letter, and the property is
    ''' ADDITIVES_ plus that same name. For example, ADDITIVES_Lasalocid returns Lasalocid.
    ''' </summary>
    Private Shared msAdditive_Lasalocid As String = "Lasalocid"
    Private Shared msAdditive_Decoquinate As String = "Decoquinate"
    ''' <summary>
    ''' Yeast, and Enzymes, Flavor and Pigment further down, are general words rather than product
    ''' names, yet each is handled the same way as the others: one field, one property and one
    ''' literal key.
    ''' </summary>
    Private Shared msAdditive_Yeast As String = "Yeast"
    ''' <summary>
    ''' Beta_Agonist is its own key, apart from Zilpaterol and Ractopamine below. Each is read
    ''' through its own property.
    ''' </summary>
    Private Shared msAdditive_Beta_Agonist As String = "Beta_Agonist"
    Private Shared msAdditive_Virginiamycin As String = "Virginiamycin"
    ''' <summary>
    ''' Aureomycin and Chlortetracycline are two separate keys. A value stored under one is not seen
    ''' through the other's property.
    ''' </summary>
    Private Shared msAdditive_Aureomycin As String = "Aureomycin"
    Private Shared msAdditive_Chlortetracycline As String = "Chlortetracycline"
    ''' <summary>
    ''' Oxytetracycline and Chlortetracycline share the tetracycline ending but are separate keys.
    ''' Nothing here combines a shared stem with a prefix at lookup, so each text has to appear in
    ''' full in the data.
    ''' </summary>
    Private Shared msAdditive_Oxytetracycline As String = "Oxytetracycline"
    Private Shared msAdditive_Salinomycin As String = "Salinomycin"
    ''' <summary>
    ''' Zinc_Bacitracin contains the word Zinc but belongs to the additive group. It is separate
    ''' from the Zn, Zn_BioAvail and Organic_Zinc keys, and renaming any of those leaves this key
    ''' unchanged.
    ''' </summary>
    Private Shared msAdditive_Zinc_Bacitracin As String = "Zinc_Bacitracin"
    Private Shared msAdditive_Enzymes As String = "Enzymes"
    ''' <summary>
    ''' Toxin_Binders is an additive key. It is separate from every mycotoxin key below, and nothing
    ''' links a value under it to any of them.
    ''' </summary>
    Private Shared msAdditive_Toxin_Binders As String = "Toxin_Binders"
    Private Shared msAdditive_Flavor As String = "Flavor"
    Private Shared msAdditive_Pigment As String = "Pigment"
    Private Shared msAdditive_Amprolium As String = "Amprolium"
    Private Shared msAdditive_Bambermycin As String = "Bambermycin"
    Private Shared msAdditive_Fenbendazole As String = "Fenbendazole"
    ''' <summary>
    ''' MGA is all capitals, like EDDI and BMD further down. Their text is used exactly as written,
    ''' with no change of case anywhere in this class.
    ''' </summary>
    Private Shared msAdditive_MGA As String = "MGA"
    Private Shared msAdditive_Neomycin_Base As String = "Neomycin Base"
    ''' <summary>
    ''' For Rabon and Rumatel, the text after ADDITIVES_ in the property name equals the key text,
    ''' unlike Altosid and Clarifly below, whose properties return different words.
    ''' </summary>
    Private Shared msAdditive_Rabon As String = "Rabon"
    Private Shared msAdditive_Rumatel As String = "Rumatel"
    Private Shared msAdditive_Tylosin As String = "Tylosin"
    Private Shared msAdditive_Tilmicosin As String = "Tilmicosin"
    Private Shared msAdditive_EDDI As String = "EDDI"
    ''' <summary>
    ''' ADDITIVES_Altosid returns the compound name Methoprene, and ADDITIVES_Clarifly on the next
    ''' line returns Diflubenzuron. The data column must carry the compound name, not the property
    ''' name.
    ''' </summary>
    Private Shared msAdditive_Altosid As String = "Methoprene"
    Private Shared msAdditive_Clarifly As String = "Diflubenzuron"
    Private Shared msAdditive_Zilpaterol As String = "Zilpaterol"
    ''' <summary>
    ''' BMD and Zinc_Bacitracin are separate keys with separate fields. A value stored under one is
    ''' not read through the other's property.
    ''' </summary>
    Private Shared msAdditive_BMD As String = "BMD"
    Private Shared msAdditive_Sulfamethazine As String = "Sulfamethazine"
    Private Shared msAdditive_Laidlomycin As String = "Laidlomycin"
    Private Shared msAdditive_Poloxalene As String = "Poloxalene"
    Private Shared msAdditive_Ractopamine As String = "Ractopamine"

    ''' <summary>
    ''' Most mineral keys here are the element symbol from the mineral group plus _BioAvail; for
    ''' example, Ca gives Ca_BioAvail. The vitamin keys break that pattern: Vit_Vitamin_A holds
    ''' Vitamin A, but its key here is VitA_BioAvail. So these keys cannot be derived from the
    ''' composition keys and must be read from their own properties.
    ''' </summary>
    Private Shared msBioAvails_Ca As String = "Ca_BioAvail"
    ''' <summary>
    ''' P_BioAvail pairs with the mineral key P, not with P avail. Of the two P keys in the mineral
    ''' group, only P has a bioavailability key here.
    ''' </summary>
    Private Shared msBioAvails_P As String = "P_BioAvail"
    Private Shared msBioAvails_Mg As String = "Mg_BioAvail"
    Private Shared msBioAvails_K As String = "K_BioAvail"
    Private Shared msBioAvails_S As String = "S_BioAvail"
    Private Shared msBioAvails_Na As String = "Na_BioAvail"
    ''' <summary>
    ''' From Cl onward, most bioavailability property names use capital symbols, BioAvails_CL,
    ''' BioAvails_FE, BioAvails_ZN and so on, while the key text keeps mixed case, as in
    ''' Cl_BioAvail. The earlier properties, from Ca to Na, keep mixed case in the name as well.
    ''' </summary>
    Private Shared msBioAvails_Cl As String = "Cl_BioAvail"
    ''' <summary>
    ''' Fe_BioAvail pairs with the mineral key Fe. The Organic Fe key has no bioavailability key of
    ''' its own, and neither do the organic keys in the vitamin group.
    ''' </summary>
    Private Shared msBioAvails_Fe As String = "Fe_BioAvail"
    Private Shared msBioAvails_Zn As String = "Zn_BioAvail"
    Private Shared msBioAvails_Cu As String = "Cu_BioAvail"
    ''' <summary>
    ''' The Mn_BioAvail key is held in msBioAvails_ms and reached through BioAvails_ms. Searching
    ''' for Mn in the property names will not find it.
    ''' </summary>
    Private Shared msBioAvails_ms As String = "Mn_BioAvail"
    Private Shared msBioAvails_Se As String = "Se_BioAvail"
    Private Shared msBioAvails_Co As String = "Co_BioAvail"
    Private Shared msBioAvails_I As String = "I_BioAvail"
    ''' <summary>
    ''' VitA_BioAvail is read through BioAvails_VIT_A, whose name has an underscore between VIT and
    ''' A that the key text does not have. The same holds for VitD_BioAvail and VitE_BioAvail.
    ''' </summary>
    Private Shared msBioAvails_VitA As String = "VitA_BioAvail"
    Private Shared msBioAvails_VitD As String = "VitD_BioAvail"
    Private Shared msBioAvails_VitE As String = "VitE_BioAvail"
    ''' <summary>
    ''' The two DCAD keys sit in the bioavailability group and share its BioAvails_ property prefix,
    ''' but their text has no _BioAvail suffix. They are reached through BioAvails_INOUTTED_DCAD1
    ''' and BioAvails_INOUTTED_DCAD2.
    ''' </summary>
    Private Shared msBioAvails_Inputted_DCAD1 As String = "Inputted_DCAD1"
    ''' <summary>
    ''' The properties for these two keys are spelled BioAvails_INOUTTED_DCAD1 and
    ''' BioAvails_INOUTTED_DCAD2, while the fields and key text spell Inputted. A search for
    ''' Inputted finds the fields and keys but not these property names.
    ''' </summary>
    Private Shared msBioAvails_Inputted_DCAD2 As String = "Inputted_DCAD2"

    ''' <summary>
    ''' Six limit codes, LDC, LBC, DC, RH, GF and DP, each get five keys: default, Min, Max, Safe
    ''' Min and Safe Max. That makes 6 × 5 = 30 keys. Each key is the code, a space, then the
    ''' suffix, with default in lower case in this block only.
    ''' </summary>
    Private Shared msOptimize_LDC_default As String = "LDC default"
    ''' <summary>
    ''' For example, the code LBC plus a space plus default gives LBC default, 11 characters. Every
    ''' key in this block starts with one of its six codes followed by a single space.
    ''' </summary>
    Private Shared msOptimize_LBC_default As String = "LBC default"
    Private Shared msOptimize_DC_default As String = "DC default"
    Private Shared msOptimize_RH_default As String = "RH default"
    Private Shared msOptimize_GF_default As String = "GF default"
    Private Shared msOptimize_DP_default As String = "DP default"
    ''' <summary>
    ''' Min keys are the code, a space and Min, so DC Min is six characters. For each code, the Max
    ''' key below is the same length as its Min key.
    ''' </summary>
    Private Shared msOptimize_LDC_Min As String = "LDC Min"
    Private Shared msOptimize_LBC_Min As String = "LBC Min"
    Private Shared msOptimize_DC_Min As String = "DC Min"
    Private Shared msOptimize_RH_Min As String = "RH Min"
    Private Shared msOptimize_GF_Min As String = "GF Min"
    Private Shared msOptimize_DP_Min As String = "DP Min"
    ''' <summary>
    ''' A Max key differs from its Min key only in the last three characters, so LDC Min and LDC Max
    ''' have to be read from their own properties and never derived by swapping the ending.
    ''' </summary>
    Private Shared msOptimize_LDC_Max As String = "LDC Max"
    Private Shared msOptimize_LBC_Max As String = "LBC Max"
    Private Shared msOptimize_DC_Max As String = "DC Max"
    Private Shared msOptimize_RH_Max As String = "RH Max"
    Private Shared msOptimize_GF_Max As String = "GF Max"
    Private Shared msOptimize_DP_Max As String = "DP Max"
    ''' <summary>
    ''' The Safe Min keys also have a space inside the suffix, so LDC Safe Min contains two spaces.
    ''' Splitting it at every space gives three parts, LDC, Safe and Min, not two.
    ''' </summary>
    Private Shared msOptimize_LDC_Safe_Min As String = "LDC Safe Min"
    Private Shared msOptimize_LBC_Safe_Min As String = "LBC Safe Min"
    Private Shared msOptimize_DC_Safe_Min As String = "DC Safe Min"
    Private Shared msOptimize_RH_Safe_Min As String = "RH Safe Min"
    Private Shared msOptimize_GF_Safe_Min As String = "GF Safe Min"
    Private Shared msOptimize_DP_Safe_Min As String = "DP Safe Min"
    ''' <summary>
    ''' The 30 properties for these fields are declared later, after BioAvails_INOUTTED_DCAD2, and
    ''' follow the same suffix-by-suffix order as the fields.
    ''' </summary>
    Private Shared msOptimize_LDC_Safe_Max As String = "LDC Safe Max"
    Private Shared msOptimize_LBC_Safe_Max As String = "LBC Safe Max"
    Private Shared msOptimize_DC_Safe_Max As String = "DC Safe Max"
    Private Shared msOptimize_RH_Safe_Max As String = "RH Safe Max"
    Private Shared msOptimize_GF_Safe_Max As String = "GF Safe Max"
    Private Shared msOptimize_DP_Safe_Max As String = "DP Safe Max"

    ''' <summary>
    ''' Several mycotoxin keys contain spaces or hyphens, such as Aflatoxin B1 and DON 3-Acetyl. The
    ''' key is the whole text including those characters.
    ''' </summary>
    Private Shared msMycotoxin_Aflatoxin_B1 As String = "Aflatoxin B1"
    ''' <summary>
    ''' The four aflatoxin keys are Aflatoxin, a space, then B1, B2, G1 or G2. Aflatoxin B1 is 12
    ''' characters, and each of the four has the same length.
    ''' </summary>
    Private Shared msMycotoxin_Aflatoxin_B2 As String = "Aflatoxin B2"
    Private Shared msMycotoxin_Aflatoxin_G1 As String = "Aflatoxin G1"
    Private Shared msMycotoxin_Aflatoxin_G2 As String = "Aflatoxin G2"
    ''' <summary>
    ''' Vomitoxin and the two DON acetyl keys are three separate columns. A value under one is not
    ''' reported through the others.
    ''' </summary>
    Private Shared msMycotoxin_Vomitoxin As String = "Vomitoxin"
    ''' <summary>
    ''' DON 3-Acetyl is 12 characters and DON 15-Acetyl is 13, because 15 has two digits. Both keep
    ''' the capital A in Acetyl.
    ''' </summary>
    Private Shared msMycotoxin_DON_3_Acetyl As String = "DON 3-Acetyl"
    Private Shared msMycotoxin_DON_15_Acetyl As String = "DON 15-Acetyl"
    Private Shared msMycotoxin_Zearalenone As String = "Zearalenone"
    Private Shared msMycotoxin_Ochratoxin As String = "Ochratoxin"
    ''' <summary>
    ''' T2 is the shortest mycotoxin key, two characters with no space or hyphen.
    ''' </summary>
    Private Shared msMycotoxin_T2 As String = "T2"
    ''' <summary>
    ''' The three fumonisin keys follow the aflatoxin form: the name, a space, then B1, B2 or B3.
    ''' </summary>
    Private Shared msMycotoxin_Fumonisin_B1 As String = "Fumonisin B1"
    Private Shared msMycotoxin_Fumonisin_B2 As String = "Fumonisin B2"
    Private Shared msMycotoxin_Fumonisin_B3 As String = "Fumonisin B3"
    ''' <summary>
    ''' Mold, Ergot, Slaframine, Patulin and Citrinin are single words, so they need none of the
    ''' bracketing that the spaced and hyphenated keys above need.
    ''' </summary>
    Private Shared msMycotoxin_Mold As String = "Mold"
    Private Shared msMycotoxin_Ergot As String = "Ergot"
    Private Shared msMycotoxin_Slaframine As String = "Slaframine"
    Private Shared msMycotoxin_Patulin As String = "Patulin"
    Private Shared msMycotoxin_Citrinin As String = "Citrinin"

    ''' <summary>
    ''' The dNDF rate keys cover the hour marks 12, 30, 72, 120 and 240. The 72-hour key is declared
    ''' last, but that position has no effect, because each key is reached only through its own
    ''' property.
    ''' </summary>
    Private Shared msRates_uNDF_For_CHO_C As String = "uNDF-For-CHO-C"
    ''' <summary>
    ''' Each dNDF hour key is dNDF, a hyphen, the hour count and HR. So 12 gives dNDF-12HR, nine
    ''' characters, and 240 gives dNDF-240HR, ten.
    ''' </summary>
    Private Shared msRates_dNDF_12HR As String = "dNDF-12HR"
    Private Shared msRates_dNDF_30HR As String = "dNDF-30HR"
    Private Shared msRates_dNDF_120HR As String = "dNDF-120HR"
    Private Shared msRates_dNDF_240HR As String = "dNDF-240HR"
    ''' <summary>
    ''' Use-UN-Ross, RUN-Ross and IUN-Ross share the -Ross ending but are three separate keys, each
    ''' with its own Rates_ property. The first has two hyphens and the other two have one.
    ''' </summary>
    Private Shared msRates_Use_UN_Ross As String = "Use-UN-Ross"
    Private Shared msRates_RUN_Ross As String = "RUN-Ross"
    Private Shared msRates_IUN_Ross As String = "IUN-Ross"
    Private Shared msRates_dNDF_72HR As String = "dNDF-72HR"


#Region "New Items for Data base update"

    ''' <summary>
    ''' This block repeats the five-key pattern for six more codes: LS, LG, DS, DG, GS and GG. That
    ''' is another 6 × 5 = 30 keys. Here Default has a capital D, while the older block above uses
    ''' default in lower case. A suffix copied from one block to the other therefore gives a
    ''' different key text.
    ''' </summary>
    Private Shared msOptimize_LS_default As String = "LS Default"
    ''' <summary>
    ''' LG Default is 10 characters. The older block's spelling, LG default, differs only in the
    ''' case of one letter, so the two texts match each other only in a lookup that ignores case.
    ''' </summary>
    Private Shared msOptimize_LG_default As String = "LG Default"
    Private Shared msOptimize_DS_default As String = "DS Default"
    Private Shared msOptimize_DG_default As String = "DG Default"
    Private Shared msOptimize_GS_default As String = "GS Default"
    Private Shared msOptimize_GG_default As String = "GG Default"

    ' MinMax  Values 

    Private Shared msOptimize_LS_Min As String = "LS Min"
    ''' <summary>
    ''' The Min and Max keys in this block have the same form as in the older block: the code, a
    ''' space and the suffix. So GG Min here and DP Min there differ only in the code.
    ''' </summary>
    Private Shared msOptimize_LG_Min As String = "LG Min"
    Private Shared msOptimize_DS_Min As String = "DS Min"
    Private Shared msOptimize_DG_Min As String = "DG Min"
    Private Shared msOptimize_GS_Min As String = "GS Min"
    Private Shared msOptimize_GG_Min As String = "GG Min"
    Private Shared msOptimize_LS_Max As String = "LS Max"
    Private Shared msOptimize_LG_Max As String = "LG Max"
    Private Shared msOptimize_DS_Max As String = "DS Max"
    Private Shared msOptimize_DG_Max As String = "DG Max"
    Private Shared msOptimize_GS_Max As String = "GS Max"
    Private Shared msOptimize_GG_Max As String = "GG Max"

    ' Safe MinMax Values

    Private Shared msOptimize_LS_Safe_Min As String = "LS Safe Min"
    ''' <summary>
    ''' Safe Min and Safe Max keys in this block also carry two spaces, as in LG Safe Min, the same
    ''' as the older block.
    ''' </summary>
    Private Shared msOptimize_LG_Safe_Min As String = "LG Safe Min"
    Private Shared msOptimize_DS_Safe_Min As String = "DS Safe Min"
    Private Shared msOptimize_DG_Safe_Min As String = "DG Safe Min"
    Private Shared msOptimize_GS_Safe_Min As String = "GS Safe Min"
    Private Shared msOptimize_GG_Safe_Min As String = "GG Safe Min"
    ''' <summary>
    ''' No code appears in both optimizer blocks. DS and DC, DG and DC, and GS and GF differ by only
    ''' one letter, though, so DS Min and DC Min are close in text but are separate keys.
    ''' </summary>
    Private Shared msOptimize_LS_Safe_Max As String = "LS Safe Max"
    Private Shared msOptimize_LG_Safe_Max As String = "LG Safe Max"
    Private Shared msOptimize_DS_Safe_Max As String = "DS Safe Max"
    Private Shared msOptimize_DG_Safe_Max As String = "DG Safe Max"
    Private Shared msOptimize_GS_Safe_Max As String = "GS Safe Max"
    Private Shared msOptimize_GG_Safe_Max As String = "GG Safe Max"


    ''' <summary>
    ''' Each property reads and writes only its own field. Renaming one key never changes another,
    ''' even where two keys look related, such as CP and CP_NPN. The properties are not in the same
    ''' order as the fields, so look a key up by name.
    ''' </summary>
    Public Shared Property General_DM As String
        Get
            ' Each getter returns the field as it is now. Code that reads a key once and keeps the
            ' string keeps the old text after a later rename, while code that reads the property
            ' each time picks up the change.
            Return msGeneral_DM
        End Get
        Set(value As String)
            ' Like every setter in this class, this stores the value exactly as given. Nothing, an
            ' empty string, stray spaces, or a key another property already holds are all accepted
            ' without a check. The getter then returns exactly what was stored, and any effect of
            ' an empty or duplicated key shows up only in the code that uses it.
            msGeneral_DM = value
        End Set
    End Property

    ''' <summary>
    ''' Properties in the general group are declared in a different order from their fields: Density
    ''' comes before Conc and Forage, and DNDF_X comes before dStarch2. A property's position tells
    ''' nothing about its key.
    ''' </summary>
    Public Shared Property General_Density As String
        Get
            Return msGeneral_Density
        End Get
        Set(value As String)
            msGeneral_Density = value
        End Set
    End Property

    Public Shared Property General_Conc As String
        Get
            Return msGeneral_Conc
        End Get
        Set(value As String)
            msGeneral_Conc = value
        End Set
    End Property

    Public Shared Property General_Forage As String
        Get
            Return msGeneral_Forage
        End Get
        Set(value As String)
            msGeneral_Forage = value
        End Set
    End Property

    Public Shared Property General_NEl_3X As String
        Get
            Return msGeneral_NEl_3X
        End Get
        Set(value As String)
            msGeneral_NEl_3X = value
        End Set
    End Property

    ''' <summary>
    ''' General_Vegetable_Fat returns a key with a space where the property name has an underscore.
    ''' Turning a property name into a key by replacing underscores with spaces works here, but
    ''' fails for General_CP_NPN, whose key CP_NPN keeps its underscore.
    ''' </summary>
    Public Shared Property General_Vegetable_Fat As String
        Get
            Return msGeneral_Vegetable_Fat
        End Get
        Set(value As String)
            msGeneral_Vegetable_Fat = value
        End Set
    End Property

    Public Shared Property General_Animal_Protein As String
        Get
            Return msGeneral_Animal_Protein
        End Get
        Set(value As String)
            msGeneral_Animal_Protein = value
        End Set
    End Property


    ''' <summary>
    ''' The three Inputted properties read three separate fields. Setting General_Inputted_NEg
    ''' leaves the NEm and TDN keys as they were.
    ''' </summary>
    Public Shared Property General_Inputted_NEg As String
        Get
            Return msGeneral_Inputted_NEg
        End Get
        Set(value As String)
            msGeneral_Inputted_NEg = value
        End Set
    End Property

    Public Shared Property General_Inputted_NEm As String
        Get
            Return msGeneral_Inputted_NEm
        End Get
        Set(value As String)
            msGeneral_Inputted_NEm = value
        End Set
    End Property

    Public Shared Property General_Inputted_TDN As String
        Get
            Return msGeneral_Inputted_TDN
        End Get
        Set(value As String)
            msGeneral_Inputted_TDN = value
        End Set
    End Property

    Public Shared Property General_Salt As String
        Get
            Return msGeneral_Salt
        End Get
        Set(value As String)
            msGeneral_Salt = value
        End Set
    End Property

    Public Shared Property General_TSI As String
        Get
            Return msGeneral_TSI
        End Get
        Set(value As String)
            msGeneral_TSI = value
        End Set
    End Property

    Public Shared Property General_Gosypol As String
        Get
            Return msGeneral_Gosypol
        End Get
        Set(value As String)
            msGeneral_Gosypol = value
        End Set
    End Property

    Public Shared Property General_Urea As String
        Get
            Return msGeneral_Urea
        End Get
        Set(value As String)
            msGeneral_Urea = value
        End Set
    End Property

    ''' <summary>
    ''' General_CP_NPN sits in the general group even though its key starts with CP. Protine_CP is a
    ''' different property with a different field, so a rename of one does not reach the other.
    ''' </summary>
    Public Shared Property General_CP_NPN As String
        Get
            Return msGeneral_CP_NPN
        End Get
        Set(value As String)
            msGeneral_CP_NPN = value
        End Set
    End Property

    Public Shared Property General_UNDF As String
        Get
            Return msGeneral_UNDF
        End Get
        Set(value As String)
            msGeneral_UNDF = value
        End Set
    End Property

    ''' <summary>
    ''' The property name spells DNDF in capitals. A case-sensitive search for dNDF among the
    ''' property names finds General_dNDF_In_Vitro_Hours and the Rates_dNDF_ properties, but not
    ''' this one.
    ''' </summary>
    Public Shared Property General_DNDF_X As String
        Get
            Return msGeneral_DNDF_X
        End Get
        Set(value As String)
            msGeneral_DNDF_X = value
        End Set
    End Property

    Public Shared Property General_dNDF_In_Vitro_Hours As String
        Get
            Return msGeneral_dNDF_In_Vitro_Hours
        End Get
        Set(value As String)
            msGeneral_dNDF_In_Vitro_Hours = value
        End Set
    End Property

    Public Shared Property General_dStarch2 As String
        Get
            Return msGeneral_dStarch2
        End Get
        Set(value As String)
            msGeneral_dStarch2 = value
        End Set
    End Property

    Public Shared Property General_dStarch7 As String
        Get
            Return msGeneral_dStarch7
        End Get
        Set(value As String)
            msGeneral_dStarch7 = value
        End Set
    End Property

    Public Shared Property General_Calibrate_Starch As String
        Get
            Return msGeneral_Calibrate_Starch
        End Get
        Set(value As String)
            msGeneral_Calibrate_Starch = value
        End Set
    End Property

    Public Shared Property General_Calibrate_Fiber As String
        Get
            Return msGeneral_Calibrate_Fiber
        End Get
        Set(value As String)
            msGeneral_Calibrate_Fiber = value
        End Set
    End Property

    Public Shared Property General_GPN As String
        Get
            Return msGeneral_GPN
        End Get
        Set(value As String)
            msGeneral_GPN = value
        End Set
    End Property

    Public Shared Property General_FPN As String
        Get
            Return msGeneral_FPN
        End Get
        Set(value As String)
            msGeneral_FPN = value
        End Set
    End Property

    Public Shared Property Protine_CP As String
        Get
            Return msProtine_CP
        End Get
        Set(value As String)
            msProtine_CP = value
        End Set
    End Property

    Public Shared Property Protine_SP As String
        Get
            Return msProtine_SP
        End Get
        Set(value As String)
            msProtine_SP = value
        End Set
    End Property

    Public Shared Property Protine_NH3 As String
        Get
            Return msProtine_NH3
        End Get
        Set(value As String)
            msProtine_NH3 = value
        End Set
    End Property

    Public Shared Property Protine_ADIP As String
        Get
            Return msProtine_ADIP
        End Get
        Set(value As String)
            msProtine_ADIP = value
        End Set
    End Property

    Public Shared Property Protine_NDIPCP As String
        Get
            Return msProtine_NDIP_CP
        End Get
        Set(value As String)
            msProtine_NDIP_CP = value
        End Set
    End Property

    Public Shared Property Protine_RUP As String
        Get
            Return msProtine_RUP
        End Get
        Set(value As String)
            msProtine_RUP = value
        End Set
    End Property

    ''' <summary>
    ''' The CHO properties begin with ADF, NDF, NFC, peNDF, Lignin and Ash, and only then the acids,
    ''' sugars and starch. The fields are declared the other way round, with the acids first.
    ''' </summary>
    Public Shared Property CHO_ADF As String
        Get
            Return msCHO_ADF
        End Get
        Set(value As String)
            msCHO_ADF = value
        End Set
    End Property

    Public Shared Property CHO_NDF As String
        Get
            Return msCHO_NDF
        End Get
        Set(value As String)
            msCHO_NDF = value
        End Set
    End Property

    Public Shared Property CHO_NFC As String
        Get
            Return msCHO_NFC
        End Get
        Set(value As String)
            msCHO_NFC = value
        End Set
    End Property

    Public Shared Property CHO_peNDF As String
        Get
            Return msCHO_peNDF
        End Get
        Set(value As String)
            msCHO_peNDF = value
        End Set
    End Property

    Public Shared Property CHO_Lignin_DM As String
        Get
            Return msCHO_Lignin_DM
        End Get
        Set(value As String)
            msCHO_Lignin_DM = value
        End Set
    End Property

    Public Shared Property CHO_ASH As String
        Get
            Return msCHO_ASH
        End Get
        Set(value As String)
            msCHO_ASH = value
        End Set
    End Property

    Public Shared Property CHO_Acetic As String
        Get
            Return msCHO_Acetic
        End Get
        Set(value As String)
            msCHO_Acetic = value
        End Set
    End Property

    Public Shared Property CHO_Propionic As String
        Get
            Return msCHO_Propionic
        End Get
        Set(value As String)
            msCHO_Propionic = value
        End Set
    End Property

    Public Shared Property CHO_Butyric As String
        Get
            Return msCHO_Butyric
        End Get
        Set(value As String)
            msCHO_Butyric = value
        End Set
    End Property

    Public Shared Property CHO_Lactic As String
        Get
            Return msCHO_Lactic
        End Get
        Set(value As String)
            msCHO_Lactic = value
        End Set
    End Property

    ''' <summary>
    ''' CHO_Other_OAs returns Other OAs with a space, while the property name has an underscore in
    ''' that place.
    ''' </summary>
    Public Shared Property CHO_Other_OAs As String
        Get
            Return msCHO_Other_OAs
        End Get
        Set(value As String)
            msCHO_Other_OAs = value
        End Set
    End Property

    Public Shared Property CHO_Sugar As String
        Get
            Return msCHO_Sugar
        End Get
        Set(value As String)
            msCHO_Sugar = value
        End Set
    End Property

    Public Shared Property CHO_Starch As String
        Get
            Return msCHO_Starch
        End Get
        Set(value As String)
            msCHO_Starch = value
        End Set
    End Property

    Public Shared Property CHO_Soluble_Fiber As String
        Get
            Return msCHO_Soluble_Fiber
        End Get
        Set(value As String)
            msCHO_Soluble_Fiber = value
        End Set
    End Property

    ''' <summary>
    ''' FAT_EE returns EE, two characters. TFA_EE ends with the same two letters, so a lookup for EE
    ''' must match the whole key and not its ending.
    ''' </summary>
    Public Shared Property FAT_EE As String
        Get
            Return msFAT_EE
        End Get
        Set(value As String)
            msFAT_EE = value
        End Set
    End Property

    Public Shared Property FAT_TFA_EE As String
        Get
            Return msFAT_TFA_EE
        End Get
        Set(value As String)
            msFAT_TFA_EE = value
        End Set
    End Property

    Public Shared Property FAT_TFA_DM As String
        Get
            Return msFAT_TFA_DM
        End Get
        Set(value As String)
            msFAT_TFA_DM = value
        End Set
    End Property

    Public Shared Property FAT_Glycerol As String
        Get
            Return msFAT_Glycerol
        End Get
        Set(value As String)
            msFAT_Glycerol = value
        End Set
    End Property

    ''' <summary>
    ''' FAT_C12_0 returns C12_0, and IDFA_C12_0 returns C12_0_ID. The two properties share the same
    ''' suffix in their names but read different fields.
    ''' </summary>
    Public Shared Property FAT_C12_0 As String
        Get
            Return msFAT_C12_0
        End Get
        Set(value As String)
            msFAT_C12_0 = value
        End Set
    End Property

    Public Shared Property FAT_C14_0 As String
        Get
            Return msFAT_C14_0
        End Get
        Set(value As String)
            msFAT_C14_0 = value
        End Set
    End Property

    Public Shared Property FAT_C16_0 As String
        Get
            Return msFAT_C16_0
        End Get
        Set(value As String)
            msFAT_C16_0 = value
        End Set
    End Property

    Public Shared Property FAT_C16_1 As String
        Get
            Return msFAT_C16_1
        End Get
        Set(value As String)
            msFAT_C16_1 = value
        End Set
    End Property

    Public Shared Property FAT_C18_0 As String
        Get
            Return msFAT_C18_0
        End Get
        Set(value As String)
            msFAT_C18_0 = value
        End Set
    End Property

    Public Shared Property FAT_C18_1_Trans As String
        Get
            Return msFAT_C18_1_Trans
        End Get
        Set(value As String)
            msFAT_C18_1_Trans = value
        End Set
    End Property

    Public Shared Property FAT_C18_1_Cis As String
        Get
            Return msFAT_C18_1_Cis
        End Get
        Set(value As String)
            msFAT_C18_1_Cis = value
        End Set
    End Property

    Public Shared Property FAT_C18_2 As String
        Get
            Return msFAT_C18_2
        End Get
        Set(value As String)
            msFAT_C18_2 = value
        End Set
    End Property

    Public Shared Property FAT_C18_3 As String
        Get
            Return msFAT_C18_3
        End Get
        Set(value As String)
            msFAT_C18_3 = value
        End Set
    End Property

    Public Shared Property FAT_Other_Lipid As String
        Get
            Return msFAT_Other_Lipid
        End Get
        Set(value As String)
            msFAT_Other_Lipid = value
        End Set
    End Property

    Public Shared Property FAT_DHA As String
        Get
            Return msFAT_DHA
        End Get
        Set(value As String)
            msFAT_DHA = value
        End Set
    End Property

    Public Shared Property FAT_EPA As String
        Get
            Return msFAT_EPA
        End Get
        Set(value As String)
            msFAT_EPA = value
        End Set
    End Property

    ''' <summary>
    ''' FAT_C18_4 is declared after FAT_DHA and FAT_EPA and before FAT_DPA, which is the same order
    ''' as the fields.
    ''' </summary>
    Public Shared Property FAT_C18_4 As String
        Get
            Return msFAT_C18_4
        End Get
        Set(value As String)
            msFAT_C18_4 = value
        End Set
    End Property

    Public Shared Property FAT_DPA As String
        Get
            Return msFAT_DPA
        End Get
        Set(value As String)
            msFAT_DPA = value
        End Set
    End Property

    ''' <summary>
    ''' For every amino-acid property, the part of the name after AA_ equals the key text. For
    ''' example, AA_MET returns MET and AA_Leucine returns Leucine.
    ''' </summary>
    Public Shared Property AA_MET As String
        Get
            Return msAA_MET
        End Get
        Set(value As String)
            msAA_MET = value
        End Set
    End Property

    Public Shared Property AA_LYS As String
        Get
            Return msAA_LYS
        End Get
        Set(value As String)
            msAA_LYS = value
        End Set
    End Property

    Public Shared Property AA_ARG As String
        Get
            Return msAA_ARG
        End Get
        Set(value As String)
            msAA_ARG = value
        End Set
    End Property

    Public Shared Property AA_THR As String
        Get
            Return msAA_THR
        End Get
        Set(value As String)
            msAA_THR = value
        End Set
    End Property

    Public Shared Property AA_LEU As String
        Get
            Return msAA_LEU
        End Get
        Set(value As String)
            msAA_LEU = value
        End Set
    End Property

    Public Shared Property AA_ILE As String
        Get
            Return msAA_ILE
        End Get
        Set(value As String)
            msAA_ILE = value
        End Set
    End Property

    Public Shared Property AA_VAL As String
        Get
            Return msAA_VAL
        End Get
        Set(value As String)
            msAA_VAL = value
        End Set
    End Property

    Public Shared Property AA_HIS As String
        Get
            Return msAA_HIS
        End Get
        Set(value As String)
            msAA_HIS = value
        End Set
    End Property

    Public Shared Property AA_PHE As String
        Get
            Return msAA_PHE
        End Get
        Set(value As String)
            msAA_PHE = value
        End Set
    End Property

    Public Shared Property AA_TRP As String
        Get
            Return msAA_TRP
        End Get
        Set(value As String)
            msAA_TRP = value
        End Set
    End Property

    Public Shared Property AA_Leucine As String
        Get
            Return msAA_Leucine
        End Get
        Set(value As String)
            msAA_Leucine = value
        End Set
    End Property

    Public Shared Property AA_Isoleucine As String
        Get
            Return msAA_Isoleucine
        End Get
        Set(value As String)
            msAA_Isoleucine = value
        End Set
    End Property

    Public Shared Property AA_Valine As String
        Get
            Return msAA_Valine
        End Get
        Set(value As String)
            msAA_Valine = value
        End Set
    End Property

    ''' <summary>
    ''' Mineral properties spell the element out but return its symbol. So Mineral_Calcium returns
    ''' Ca, and Mineral_Iodine returns I.
    ''' </summary>
    Public Shared Property Mineral_Calcium As String
        Get
            Return msMineral_Calcium
        End Get
        Set(value As String)
            msMineral_Calcium = value
        End Set
    End Property

    Public Shared Property Mineral_Phosphorus As String
        Get
            Return msMineral_Phosphors
        End Get
        Set(value As String)
            msMineral_Phosphors = value
        End Set
    End Property

    Public Shared Property Mineral_Magnesium As String
        Get
            Return msMineral_Magnesium
        End Get
        Set(value As String)
            msMineral_Magnesium = value
        End Set
    End Property

    Public Shared Property Mineral_Potassium As String
        Get
            Return msMineral_Potassium
        End Get
        Set(value As String)
            msMineral_Potassium = value
        End Set
    End Property

    Public Shared Property Mineral_Sulfur As String
        Get
            Return msMineral_Sulfur
        End Get
        Set(value As String)
            msMineral_Sulfur = value
        End Set
    End Property

    Public Shared Property Mineral_Sodium As String
        Get
            Return msMineral_Sodium
        End Get
        Set(value As String)
            msMineral_Sodium = value
        End Set
    End Property

    Public Shared Property Mineral_Chlorine As String
        Get
            Return msMineral_Chlorine
        End Get
        Set(value As String)
            msMineral_Chlorine = value
        End Set
    End Property

    Public Shared Property Mineral_Iron As String
        Get
            Return msMineral_Iron
        End Get
        Set(value As String)
            msMineral_Iron = value
        End Set
    End Property

    Public Shared Property Mineral_Zinc As String
        Get
            Return msMineral_Zinc
        End Get
        Set(value As String)
            msMineral_Zinc = value
        End Set
    End Property

    Public Shared Property Mineral_Copper As String
        Get
            Return msMineral_Copper
        End Get
        Set(value As String)
            msMineral_Copper = value
        End Set
    End Property

    Public Shared Property Mineral_Manganese As String
        Get
            Return msMineral_Manganese
        End Get
        Set(value As String)
            msMineral_Manganese = value
        End Set
    End Property

    Public Shared Property Mineral_Selenium As String
        Get
            Return msMineral_Selenium
        End Get
        Set(value As String)
            msMineral_Selenium = value
        End Set
    End Property

    Public Shared Property Mineral_Cobolt As String
        Get
            Return msMineral_Cobolt
        End Get
        Set(value As String)
            msMineral_Cobolt = value
        End Set
    End Property

    Public Shared Property Mineral_Iodine As String
        Get
            Return msMineral_Iodine
        End Get
        Set(value As String)
            msMineral_Iodine = value
        End Set
    End Property

    ''' <summary>
    ''' Mineral_P_avail returns P avail, and Mineral_Phosphorus returns plain P. The two properties
    ''' read different fields.
    ''' </summary>
    Public Shared Property Mineral_P_avail As String
        Get
            Return msMineral_P_avail
        End Get
        Set(value As String)
            msMineral_P_avail = value
        End Set
    End Property

    Public Shared Property Mineral_Organic_Fe As String
        Get
            Return msMineral_Organic_Fe
        End Get
        Set(value As String)
            msMineral_Organic_Fe = value
        End Set
    End Property

    Public Shared Property Mineral_Molybdenum As String
        Get
            Return msMineral_Molybdenum
        End Get
        Set(value As String)
            msMineral_Molybdenum = value
        End Set
    End Property

    ''' <summary>
    ''' Vit_Vitamin_A returns Vitamin A. Its bioavailability key, VitA_BioAvail, is read through
    ''' BioAvails_VIT_A, a separate property with a separate field.
    ''' </summary>
    Public Shared Property Vit_Vitamin_A As String
        Get
            Return msVit_Vitamin_A
        End Get
        Set(value As String)
            msVit_Vitamin_A = value
        End Set
    End Property

    Public Shared Property Vit_Vitamin_D As String
        Get
            Return msVit_Vitamin_D
        End Get
        Set(value As String)
            msVit_Vitamin_D = value
        End Set
    End Property

    Public Shared Property Vit_Vitamin_E As String
        Get
            Return msVit_Vitamin_E
        End Get
        Set(value As String)
            msVit_Vitamin_E = value
        End Set
    End Property

    Public Shared Property Vit_Niacin As String
        Get
            Return msVit_Niacin
        End Get
        Set(value As String)
            msVit_Niacin = value
        End Set
    End Property

    Public Shared Property Vit_Biotin As String
        Get
            Return msVit_Biotin
        End Get
        Set(value As String)
            msVit_Biotin = value
        End Set
    End Property

    Public Shared Property Vit_Choline As String
        Get
            Return msVit_Choline
        End Get
        Set(value As String)
            msVit_Choline = value
        End Set
    End Property

    Public Shared Property Vit_Chromium As String
        Get
            Return msVit_Chromium
        End Get
        Set(value As String)
            msVit_Chromium = value
        End Set
    End Property

    ''' <summary>
    ''' The organic properties run Chromium, Copper, Manganese, Selenium, Cobalt and then Zinc,
    ''' while the fields put Zinc second. Each property still reads the field that carries its own
    ''' name.
    ''' </summary>
    Public Shared Property Vit_Organic_Chromium As String
        Get
            Return msVit_Organic_Chromium
        End Get
        Set(value As String)
            msVit_Organic_Chromium = value
        End Set
    End Property

    Public Shared Property Vit_Organic_Copper As String
        Get
            Return msVit_Organic_Copper
        End Get
        Set(value As String)
            msVit_Organic_Copper = value
        End Set
    End Property
    Public Shared Property Vit_Organic_Manganese As String
        Get
            Return msVit_Organic_Manganese
        End Get
        Set(value As String)
            msVit_Organic_Manganese = value
        End Set
    End Property

    Public Shared Property Vit_Organic_Selenium As String
        Get
            Return msVit_Organic_Selenium
        End Get
        Set(value As String)
            msVit_Organic_Selenium = value
        End Set
    End Property

    Public Shared Property Vit_Organic_Cobalt As String
        Get
            Return msVit_Organic_Cobalt
        End Get
        Set(value As String)
            msVit_Organic_Cobalt = value
        End Set
    End Property

    Public Shared Property Vit_Organic_Zinc As String
        Get
            Return msVit_Organic_Zinc
        End Get
        Set(value As String)
            msVit_Organic_Zinc = value
        End Set
    End Property

    Public Shared Property Vit_Carotene As String
        Get
            Return msVit_Carotene
        End Get
        Set(value As String)
            msVit_Carotene = value
        End Set
    End Property

    Public Shared Property Vit_Beta_Carotene As String
        Get
            Return msVit_Beta_Carotene
        End Get
        Set(value As String)
            msVit_Beta_Carotene = value
        End Set
    End Property

    Public Shared Property Vit_Thiamine As String
        Get
            Return msVit_Thiamine
        End Get
        Set(value As String)
            msVit_Thiamine = value
        End Set
    End Property

    ''' <summary>
    ''' Vit_Natural_Vit_E returns Natural VitE. The property name has an underscore between Vit and
    ''' E that the key text does not have.
    ''' </summary>
    Public Shared Property Vit_Natural_Vit_E As String
        Get
            Return msVit_Natural_Vit_E
        End Get
        Set(value As String)
            msVit_Natural_Vit_E = value
        End Set
    End Property

    Public Shared Property Vit_Menadione As String
        Get
            Return msVit_Menadione
        End Get
        Set(value As String)
            msVit_Menadione = value
        End Set
    End Property

    Public Shared Property Vit_Vit_C As String
        Get
            Return msVit_Vit_C
        End Get
        Set(value As String)
            msVit_Vit_C = value
        End Set
    End Property

    Public Shared Property Vit_Riboflavin As String
        Get
            Return msVit_Riboflavin
        End Get
        Set(value As String)
            msVit_Riboflavin = value
        End Set
    End Property

    Public Shared Property Vit_PantothenicAcid As String
        Get
            Return msVit_PantothenicAcid
        End Get
        Set(value As String)
            msVit_PantothenicAcid = value
        End Set
    End Property

    Public Shared Property Vit_Pyridoxine As String
        Get
            Return msVit_Pyridoxine
        End Get
        Set(value As String)
            msVit_Pyridoxine = value
        End Set
    End Property

    Public Shared Property Vit_FolicAcid As String
        Get
            Return msVit_FolicAcid
        End Get
        Set(value As String)
            msVit_FolicAcid = value
        End Set
    End Property

    Public Shared Property Vit_Vit_B12 As String
        Get
            Return msVit_Vit_B12
        End Get
        Set(value As String)
            msVit_Vit_B12 = value
        End Set
    End Property

    ''' <summary>
    ''' Each rate property name replaces the hyphen and space of its key with underscores, so CHO-A1
    ''' kd is read through Rates_CHO_A1_kd. For the protein rates, the label in the name does not
    ''' match the label in the key.
    ''' </summary>
    Public Shared Property Rates_CHO_A1_kd As String
        Get
            Return msRates_CHO_A1_kd
        End Get
        Set(value As String)
            msRates_CHO_A1_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_A2_kd As String
        Get
            Return msRates_CHO_A2_kd
        End Get
        Set(value As String)
            msRates_CHO_A2_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_A3_kd As String
        Get
            Return msRates_CHO_A3_kd
        End Get
        Set(value As String)
            msRates_CHO_A3_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_A4_kd As String
        Get
            Return msRates_CHO_A4_kd
        End Get
        Set(value As String)
            msRates_CHO_A4_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_B1_kd As String
        Get
            Return msRates_CHO_B1_kd
        End Get
        Set(value As String)
            msRates_CHO_B1_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_B2_kd As String
        Get
            Return msRates_CHO_B2_kd
        End Get
        Set(value As String)
            msRates_CHO_B2_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_B3_kd As String
        Get
            Return msRates_CHO_B3_kd
        End Get
        Set(value As String)
            msRates_CHO_B3_kd = value
        End Set
    End Property

    Public Shared Property Rates_CHO_C_kd As String
        Get
            Return msRates_CHO_C_kd
        End Get
        Set(value As String)
            msRates_CHO_C_kd = value
        End Set
    End Property

    Public Shared Property Rates_PRT_A_kd As String
        Get
            Return msRates_PROT_A_kd
        End Get
        Set(value As String)
            msRates_PROT_A_kd = value
        End Set
    End Property

    Public Shared Property Rates_PRT_B1_kd As String
        Get
            Return msRates_PROT_B1_kd
        End Get
        Set(value As String)
            msRates_PROT_B1_kd = value
        End Set
    End Property

    Public Shared Property Rates_PRT_B2_kd As String
        Get
            Return msRates_PROT_B2_kd
        End Get
        Set(value As String)
            msRates_PROT_B2_kd = value
        End Set
    End Property

    Public Shared Property Rates_PRT_B3_kd As String
        Get
            Return msRates_PROT_B3_kd
        End Get
        Set(value As String)
            msRates_PROT_B3_kd = value
        End Set
    End Property

    Public Shared Property Rates_PRT_C_kd As String
        Get
            Return msRates_PROT_C_kd
        End Get
        Set(value As String)
            msRates_PROT_C_kd = value
        End Set
    End Property

    ''' <summary>
    ''' ID property names keep the IDS_ group prefix and end in _ID. For example, IDS_CHO_A1_ID
    ''' returns CHO-A1 ID.
    ''' </summary>
    Public Shared Property IDS_CHO_A1_ID As String
        Get
            Return msIDS_CHO_A1_ID
        End Get
        Set(value As String)
            msIDS_CHO_A1_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_A2_ID As String
        Get
            Return msIDS_CHO_A2_ID
        End Get
        Set(value As String)
            msIDS_CHO_A2_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_A3_ID As String
        Get
            Return msIDS_CHO_A3_ID
        End Get
        Set(value As String)
            msIDS_CHO_A3_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_A4_ID As String
        Get
            Return msIDS_CHO_A4_ID
        End Get
        Set(value As String)
            msIDS_CHO_A4_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_B1_ID As String
        Get
            Return msIDS_CHO_B1_ID
        End Get
        Set(value As String)
            msIDS_CHO_B1_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_B2_ID As String
        Get
            Return msIDS_CHO_B2_ID
        End Get
        Set(value As String)
            msIDS_CHO_B2_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_B3_ID As String
        Get
            Return msIDS_CHO_B3_ID
        End Get
        Set(value As String)
            msIDS_CHO_B3_ID = value
        End Set
    End Property

    Public Shared Property IDS_CHO_C_ID As String
        Get
            Return msIDS_CHO_C_ID
        End Get
        Set(value As String)
            msIDS_CHO_C_ID = value
        End Set
    End Property

    Public Shared Property IDS_PRT_A_ID As String
        Get
            Return msIDS_PROT_A_ID
        End Get
        Set(value As String)
            msIDS_PROT_A_ID = value
        End Set
    End Property

    Public Shared Property IDS_PRT_B1_ID As String
        Get
            Return msIDS_PROT_B1_ID
        End Get
        Set(value As String)
            msIDS_PROT_B1_ID = value
        End Set
    End Property

    Public Shared Property IDS_PRT_B2_ID As String
        Get
            Return msIDS_PROT_B2_ID
        End Get
        Set(value As String)
            msIDS_PROT_B2_ID = value
        End Set
    End Property

    Public Shared Property IDS_PRT_B3_ID As String
        Get
            Return msIDS_PROT_B3_ID
        End Get
        Set(value As String)
            msIDS_PROT_B3_ID = value
        End Set
    End Property

    Public Shared Property IDS_PRT_C_ID As String
        Get
            Return msIDS_PROT_C_ID
        End Get
        Set(value As String)
            msIDS_PROT_C_ID = value
        End Set
    End Property

    ''' <summary>
    ''' IDFA_FAT reads msIDFAT_Fat_ID. Its property name has no _ID suffix, while the key text,
    ''' IDs_FAs_ID, does.
    ''' </summary>
    Public Shared Property IDFA_FAT As String
        Get
            Return msIDFAT_Fat_ID
        End Get
        Set(value As String)
            msIDFAT_Fat_ID = value
        End Set
    End Property

    Public Shared Property IDFA_C12_0 As String
        Get
            Return msIDFAT_C12_0
        End Get
        Set(value As String)
            msIDFAT_C12_0 = value
        End Set
    End Property

    Public Shared Property IDFA_C14_0 As String
        Get
            Return msIDFAT_C14_0
        End Get
        Set(value As String)
            msIDFAT_C14_0 = value
        End Set
    End Property

    Public Shared Property IDFA_C16_0 As String
        Get
            Return msIDFAT_C16_0
        End Get
        Set(value As String)
            msIDFAT_C16_0 = value
        End Set
    End Property

    Public Shared Property IDFA_C16_1 As String
        Get
            Return msIDFAT_C16_1
        End Get
        Set(value As String)
            msIDFAT_C16_1 = value
        End Set
    End Property

    Public Shared Property IDFA_C18_0 As String
        Get
            Return msIDFAT_C18_0
        End Get
        Set(value As String)
            msIDFAT_C18_0 = value
        End Set
    End Property

    Public Shared Property IDFA_C18_1_Trans As String
        Get
            Return msIDFAT_C18_1_Trans
        End Get
        Set(value As String)
            msIDFAT_C18_1_Trans = value
        End Set
    End Property

    Public Shared Property IDFA_C18_1_Cis As String
        Get
            Return msIDFAT_C18_1_Cis
        End Get
        Set(value As String)
            msIDFAT_C18_1_Cis = value
        End Set
    End Property

    Public Shared Property IDFA_C18_2 As String
        Get
            Return msIDFAT_C18_2
        End Get
        Set(value As String)
            msIDFAT_C18_2 = value
        End Set
    End Property

    Public Shared Property IDFA_C18_3 As String
        Get
            Return msIDFAT_C18_3
        End Get
        Set(value As String)
            msIDFAT_C18_3 = value
        End Set
    End Property

    Public Shared Property IDFA_OtherLipid_ID As String
        Get
            Return msIDFAT_Other_Lipid
        End Get
        Set(value As String)
            msIDFAT_Other_Lipid = value
        End Set
    End Property

    ''' <summary>
    ''' IDFA_Lipolysis_Rate returns Lipolysis Rate, with a space where the property name has an
    ''' underscore.
    ''' </summary>
    Public Shared Property IDFA_Lipolysis_Rate As String
        Get
            Return msIDFAT_Lipolysis_Rate
        End Get
        Set(value As String)
            msIDFAT_Lipolysis_Rate = value
        End Set
    End Property

    Public Shared Property IDFA_Adj_Factor As String
        Get
            Return msIDFAT_Adj_Factor
        End Get
        Set(value As String)
            msIDFAT_Adj_Factor = value
        End Set
    End Property

    Public Shared Property IDFA_Ash As String
        Get
            Return msIDFAT_Ash
        End Get
        Set(value As String)
            msIDFAT_Ash = value
        End Set
    End Property

    Public Shared Property IDFA_C18_4_ID As String
        Get
            Return msIDFAT_C18_4_ID
        End Get
        Set(value As String)
            msIDFAT_C18_4_ID = value
        End Set
    End Property

    Public Shared Property IDFA_DHA_ID As String
        Get
            Return msIDFAT_DHA_ID
        End Get
        Set(value As String)
            msIDFAT_DHA_ID = value
        End Set
    End Property

    Public Shared Property IDFA_EPA_ID As String
        Get
            Return msIDFAT_EPA_ID
        End Get
        Set(value As String)
            msIDFAT_EPA_ID = value
        End Set
    End Property

    Public Shared Property IDFA_DPA_ID As String
        Get
            Return msIDFAT_DPA_ID
        End Get
        Set(value As String)
            msIDFAT_DPA_ID = value
        End Set
    End Property

    ''' <summary>
    ''' The additive properties use the prefix ADDITIVES_ in capitals and in the plural, while the
    ''' fields use msAdditive_. A case-insensitive search for Additive finds both.
    ''' </summary>
    Public Shared Property ADDITIVES_Monensin As String
        Get
            Return msAdditive_Monensin
        End Get
        Set(value As String)
            msAdditive_Monensin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Lasalocid As String
        Get
            Return msAdditive_Lasalocid
        End Get
        Set(value As String)
            msAdditive_Lasalocid = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Decoquinate As String
        Get
            Return msAdditive_Decoquinate
        End Get
        Set(value As String)
            msAdditive_Decoquinate = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Yeast As String
        Get
            Return msAdditive_Yeast
        End Get
        Set(value As String)
            msAdditive_Yeast = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Beta_Agonist As String
        Get
            Return msAdditive_Beta_Agonist
        End Get
        Set(value As String)
            msAdditive_Beta_Agonist = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Virginiamycin As String
        Get
            Return msAdditive_Virginiamycin
        End Get
        Set(value As String)
            msAdditive_Virginiamycin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Aureomycin As String
        Get
            Return msAdditive_Aureomycin
        End Get
        Set(value As String)
            msAdditive_Aureomycin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Chlortetracycline As String
        Get
            Return msAdditive_Chlortetracycline
        End Get
        Set(value As String)
            msAdditive_Chlortetracycline = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Oxytetracycline As String
        Get
            Return msAdditive_Oxytetracycline
        End Get
        Set(value As String)
            msAdditive_Oxytetracycline = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Salinomycin As String
        Get
            Return msAdditive_Salinomycin
        End Get
        Set(value As String)
            msAdditive_Salinomycin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Zinc_Bacitracin As String
        Get
            Return msAdditive_Zinc_Bacitracin
        End Get
        Set(value As String)
            msAdditive_Zinc_Bacitracin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Enzymes As String
        Get
            Return msAdditive_Enzymes
        End Get
        Set(value As String)
            msAdditive_Enzymes = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Toxin_Binders As String
        Get
            Return msAdditive_Toxin_Binders
        End Get
        Set(value As String)
            msAdditive_Toxin_Binders = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Flavor As String
        Get
            Return msAdditive_Flavor
        End Get
        Set(value As String)
            msAdditive_Flavor = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Pigment As String
        Get
            Return msAdditive_Pigment
        End Get
        Set(value As String)
            msAdditive_Pigment = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Amprolium As String
        Get
            Return msAdditive_Amprolium
        End Get
        Set(value As String)
            msAdditive_Amprolium = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Bambermycin As String
        Get
            Return msAdditive_Bambermycin
        End Get
        Set(value As String)
            msAdditive_Bambermycin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Fenbendazole As String
        Get
            Return msAdditive_Fenbendazole
        End Get
        Set(value As String)
            msAdditive_Fenbendazole = value
        End Set
    End Property

    Public Shared Property ADDITIVES_MGA As String
        Get
            Return msAdditive_MGA
        End Get
        Set(value As String)
            msAdditive_MGA = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Neomycin_Base As String
        Get
            Return msAdditive_Neomycin_Base
        End Get
        Set(value As String)
            msAdditive_Neomycin_Base = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Rabon As String
        Get
            Return msAdditive_Rabon
        End Get
        Set(value As String)
            msAdditive_Rabon = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Rumatel As String
        Get
            Return msAdditive_Rumatel
        End Get
        Set(value As String)
            msAdditive_Rumatel = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Tylosin As String
        Get
            Return msAdditive_Tylosin
        End Get
        Set(value As String)
            msAdditive_Tylosin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Tilmicosin As String
        Get
            Return msAdditive_Tilmicosin
        End Get
        Set(value As String)
            msAdditive_Tilmicosin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_EDDI As String
        Get
            Return msAdditive_EDDI
        End Get
        Set(value As String)
            msAdditive_EDDI = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Altosid As String
        Get
            Return msAdditive_Altosid
        End Get
        Set(value As String)
            msAdditive_Altosid = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Clarifly As String
        Get
            Return msAdditive_Clarifly
        End Get
        Set(value As String)
            msAdditive_Clarifly = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Zilpaterol As String
        Get
            Return msAdditive_Zilpaterol
        End Get
        Set(value As String)
            msAdditive_Zilpaterol = value
        End Set
    End Property

    Public Shared Property ADDITIVES_BMD As String
        Get
            Return msAdditive_BMD
        End Get
        Set(value As String)
            msAdditive_BMD = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Sulfamethazine As String
        Get
            Return msAdditive_Sulfamethazine
        End Get
        Set(value As String)
            msAdditive_Sulfamethazine = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Laidlomycin As String
        Get
            Return msAdditive_Laidlomycin
        End Get
        Set(value As String)
            msAdditive_Laidlomycin = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Poloxalene As String
        Get
            Return msAdditive_Poloxalene
        End Get
        Set(value As String)
            msAdditive_Poloxalene = value
        End Set
    End Property

    Public Shared Property ADDITIVES_Ractopamine As String
        Get
            Return msAdditive_Ractopamine
        End Get
        Set(value As String)
            msAdditive_Ractopamine = value
        End Set
    End Property

    ''' <summary>
    ''' BioAvails_Ca returns Ca_BioAvail, a literal in its field, not text built from
    ''' Mineral_Calcium. After Mineral_Calcium is renamed, this key still holds Ca_BioAvail.
    ''' </summary>
    Public Shared Property BioAvails_Ca As String
        Get
            Return msBioAvails_Ca
        End Get
        Set(value As String)
            msBioAvails_Ca = value
        End Set
    End Property

    Public Shared Property BioAvails_P As String
        Get
            Return msBioAvails_P
        End Get
        Set(value As String)
            msBioAvails_P = value
        End Set
    End Property

    Public Shared Property BioAvails_Mg As String
        Get
            Return msBioAvails_Mg
        End Get
        Set(value As String)
            msBioAvails_Mg = value
        End Set
    End Property

    Public Shared Property BioAvails_K As String
        Get
            Return msBioAvails_K
        End Get
        Set(value As String)
            msBioAvails_K = value
        End Set
    End Property

    Public Shared Property BioAvails_S As String
        Get
            Return msBioAvails_S
        End Get
        Set(value As String)
            msBioAvails_S = value
        End Set
    End Property

    Public Shared Property BioAvails_Na As String
        Get
            Return msBioAvails_Na
        End Get
        Set(value As String)
            msBioAvails_Na = value
        End Set
    End Property

    ''' <summary>
    ''' BioAvails_CL reads msBioAvails_Cl. The field keeps mixed case while the property name is in
    ''' capitals, and the key returned is Cl_BioAvail.
    ''' </summary>
    Public Shared Property BioAvails_CL As String
        Get
            Return msBioAvails_Cl
        End Get
        Set(value As String)
            msBioAvails_Cl = value
        End Set
    End Property

    Public Shared Property BioAvails_FE As String
        Get
            Return msBioAvails_Fe
        End Get
        Set(value As String)
            msBioAvails_Fe = value
        End Set
    End Property

    Public Shared Property BioAvails_ZN As String
        Get
            Return msBioAvails_Zn
        End Get
        Set(value As String)
            msBioAvails_Zn = value
        End Set
    End Property

    Public Shared Property BioAvails_CU As String
        Get
            Return msBioAvails_Cu
        End Get
        Set(value As String)
            msBioAvails_Cu = value
        End Set
    End Property

    Public Shared Property BioAvails_ms As String
        Get
            Return msBioAvails_ms
        End Get
        Set(value As String)
            msBioAvails_ms = value
        End Set
    End Property

    Public Shared Property BioAvails_SE As String
        Get
            Return msBioAvails_Se
        End Get
        Set(value As String)
            msBioAvails_Se = value
        End Set
    End Property

    Public Shared Property BioAvails_CO As String
        Get
            Return msBioAvails_Co
        End Get
        Set(value As String)
            msBioAvails_Co = value
        End Set
    End Property

    Public Shared Property BioAvails_I As String
        Get
            Return msBioAvails_I
        End Get
        Set(value As String)
            msBioAvails_I = value
        End Set
    End Property

    ''' <summary>
    ''' BioAvails_VIT_A reads msBioAvails_VitA and returns VitA_BioAvail, so the field name, the
    ''' property name and the key each write the vitamin part differently.
    ''' </summary>
    Public Shared Property BioAvails_VIT_A As String
        Get
            Return msBioAvails_VitA
        End Get
        Set(value As String)
            msBioAvails_VitA = value
        End Set
    End Property

    Public Shared Property BioAvails_VIT_D As String
        Get
            Return msBioAvails_VitD
        End Get
        Set(value As String)
            msBioAvails_VitD = value
        End Set
    End Property

    Public Shared Property BioAvails_VIT_E As String
        Get
            Return msBioAvails_VitE
        End Get
        Set(value As String)
            msBioAvails_VitE = value
        End Set
    End Property

    Public Shared Property BioAvails_INOUTTED_DCAD1 As String
        Get
            Return msBioAvails_Inputted_DCAD1
        End Get
        Set(value As String)
            msBioAvails_Inputted_DCAD1 = value
        End Set
    End Property

    Public Shared Property BioAvails_INOUTTED_DCAD2 As String
        Get
            Return msBioAvails_Inputted_DCAD2
        End Get
        Set(value As String)
            msBioAvails_Inputted_DCAD2 = value
        End Set
    End Property

    ''' <summary>
    ''' The older optimizer properties follow their fields: default, then Min, Max, Safe Min and
    ''' Safe Max, each across the same six codes.
    ''' </summary>
    Public Shared Property Optimize_LDC_Default As String
        Get
            ' Optimize_LDC_Default ends in Default with a capital D, but it returns LDC default
            ' with a lower-case d, the text set in its field.
            Return msOptimize_LDC_default
        End Get
        Set(value As String)
            msOptimize_LDC_default = value
        End Set
    End Property

    Public Shared Property Optimize_LBC_Default As String
        Get
            Return msOptimize_LBC_default
        End Get
        Set(value As String)
            msOptimize_LBC_default = value
        End Set
    End Property

    Public Shared Property Optimize_DC_Default As String
        Get
            Return msOptimize_DC_default
        End Get
        Set(value As String)
            msOptimize_DC_default = value
        End Set
    End Property

    Public Shared Property Optimize_RH_Default As String
        Get
            Return msOptimize_RH_default
        End Get
        Set(value As String)
            msOptimize_RH_default = value
        End Set
    End Property

    Public Shared Property Optimize_GF_Default As String
        Get
            Return msOptimize_GF_default
        End Get
        Set(value As String)
            msOptimize_GF_default = value
        End Set
    End Property

    Public Shared Property Optimize_DP_Default As String
        Get
            Return msOptimize_DP_default
        End Get
        Set(value As String)
            msOptimize_DP_default = value
        End Set
    End Property

    Public Shared Property Optimize_LDC_Min As String
        Get
            Return msOptimize_LDC_Min
        End Get
        Set(value As String)
            msOptimize_LDC_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LBC_Min As String
        Get
            Return msOptimize_LBC_Min
        End Get
        Set(value As String)
            msOptimize_LBC_Min = value
        End Set
    End Property

    Public Shared Property Optimize_DC_Min As String
        Get
            Return msOptimize_DC_Min
        End Get
        Set(value As String)
            msOptimize_DC_Min = value
        End Set
    End Property

    Public Shared Property Optimize_RH_Min As String
        Get
            Return msOptimize_RH_Min
        End Get
        Set(value As String)
            msOptimize_RH_Min = value
        End Set
    End Property

    Public Shared Property Optimize_GF_Min As String
        Get
            Return msOptimize_GF_Min
        End Get
        Set(value As String)
            msOptimize_GF_Min = value
        End Set
    End Property

    Public Shared Property Optimize_DP_Min As String
        Get
            Return msOptimize_DP_Min
        End Get
        Set(value As String)
            msOptimize_DP_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LDC_Max As String
        Get
            Return msOptimize_LDC_Max
        End Get
        Set(value As String)
            msOptimize_LDC_Max = value
        End Set
    End Property

    Public Shared Property Optimize_LBC_Max As String
        Get
            Return msOptimize_LBC_Max
        End Get
        Set(value As String)
            msOptimize_LBC_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DC_Max As String
        Get
            Return msOptimize_DC_Max
        End Get
        Set(value As String)
            msOptimize_DC_Max = value
        End Set
    End Property

    Public Shared Property Optimize_RH_Max As String
        Get
            Return msOptimize_RH_Max
        End Get
        Set(value As String)
            msOptimize_RH_Max = value
        End Set
    End Property

    Public Shared Property Optimize_GF_Max As String
        Get
            Return msOptimize_GF_Max
        End Get
        Set(value As String)
            msOptimize_GF_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DP_Max As String
        Get
            Return msOptimize_DP_Max
        End Get
        Set(value As String)
            msOptimize_DP_Max = value
        End Set
    End Property

    ''' <summary>
    ''' Optimize_LDC_Safe_Min returns LDC Safe Min. The property name has underscores where the key
    ''' has its two spaces.
    ''' </summary>
    Public Shared Property Optimize_LDC_Safe_Min As String
        Get
            Return msOptimize_LDC_Safe_Min
        End Get
        Set(value As String)
            msOptimize_LDC_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LBC_Safe_Min As String
        Get
            Return msOptimize_LBC_Safe_Min
        End Get
        Set(value As String)
            msOptimize_LBC_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_DC_Safe_Min As String
        Get
            Return msOptimize_DC_Safe_Min
        End Get
        Set(value As String)
            msOptimize_DC_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_RH_Safe_Min As String
        Get
            Return msOptimize_RH_Safe_Min
        End Get
        Set(value As String)
            msOptimize_RH_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_GF_Safe_Min As String
        Get
            Return msOptimize_GF_Safe_Min
        End Get
        Set(value As String)
            msOptimize_GF_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_DP_Safe_Min As String
        Get
            Return msOptimize_DP_Safe_Min
        End Get
        Set(value As String)
            msOptimize_DP_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LDC_Safe_Max As String
        Get
            Return msOptimize_LDC_Safe_Max
        End Get
        Set(value As String)
            msOptimize_LDC_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_LBC_Safe_Max As String
        Get
            Return msOptimize_LBC_Safe_Max
        End Get
        Set(value As String)
            msOptimize_LBC_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DC_Safe_Max As String
        Get
            Return msOptimize_DC_Safe_Max
        End Get
        Set(value As String)
            msOptimize_DC_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_RH_Safe_Max As String
        Get
            Return msOptimize_RH_Safe_Max
        End Get
        Set(value As String)
            msOptimize_RH_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_GF_Safe_Max As String
        Get
            Return msOptimize_GF_Safe_Max
        End Get
        Set(value As String)
            msOptimize_GF_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DP_Safe_Max As String
        Get
            Return msOptimize_DP_Safe_Max
        End Get
        Set(value As String)
            msOptimize_DP_Safe_Max = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Aflatoxin_B1 As String
        Get
            Return msMycotoxin_Aflatoxin_B1
        End Get
        Set(value As String)
            msMycotoxin_Aflatoxin_B1 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Aflatoxin_B2 As String
        Get
            Return msMycotoxin_Aflatoxin_B2
        End Get
        Set(value As String)
            msMycotoxin_Aflatoxin_B2 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Aflatoxin_G1 As String
        Get
            Return msMycotoxin_Aflatoxin_G1
        End Get
        Set(value As String)
            msMycotoxin_Aflatoxin_G1 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Aflatoxin_G2 As String
        Get
            Return msMycotoxin_Aflatoxin_G2
        End Get
        Set(value As String)
            msMycotoxin_Aflatoxin_G2 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Vomitoxin As String
        Get
            Return msMycotoxin_Vomitoxin
        End Get
        Set(value As String)
            msMycotoxin_Vomitoxin = value
        End Set
    End Property

    ''' <summary>
    ''' Mycotoxin_DON_3_Acetyl returns DON 3-Acetyl. The property name has underscores in both
    ''' places where the key has a space and a hyphen.
    ''' </summary>
    Public Shared Property Mycotoxin_DON_3_Acetyl As String
        Get
            Return msMycotoxin_DON_3_Acetyl
        End Get
        Set(value As String)
            msMycotoxin_DON_3_Acetyl = value
        End Set
    End Property

    Public Shared Property Mycotoxin_DON_15_Acetyl As String
        Get
            Return msMycotoxin_DON_15_Acetyl
        End Get
        Set(value As String)
            msMycotoxin_DON_15_Acetyl = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Zearalenone As String
        Get
            Return msMycotoxin_Zearalenone
        End Get
        Set(value As String)
            msMycotoxin_Zearalenone = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Ochratoxin As String
        Get
            Return msMycotoxin_Ochratoxin
        End Get
        Set(value As String)
            msMycotoxin_Ochratoxin = value
        End Set
    End Property

    Public Shared Property Mycotoxin_T2 As String
        Get
            Return msMycotoxin_T2
        End Get
        Set(value As String)
            msMycotoxin_T2 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Fumonisin_B1 As String
        Get
            Return msMycotoxin_Fumonisin_B1
        End Get
        Set(value As String)
            msMycotoxin_Fumonisin_B1 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Fumonisin_B2 As String
        Get
            Return msMycotoxin_Fumonisin_B2
        End Get
        Set(value As String)
            msMycotoxin_Fumonisin_B2 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Fumonisin_B3 As String
        Get
            Return msMycotoxin_Fumonisin_B3
        End Get
        Set(value As String)
            msMycotoxin_Fumonisin_B3 = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Mold As String
        Get
            Return msMycotoxin_Mold
        End Get
        Set(value As String)
            msMycotoxin_Mold = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Ergot As String
        Get
            Return msMycotoxin_Ergot
        End Get
        Set(value As String)
            msMycotoxin_Ergot = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Slaframine As String
        Get
            Return msMycotoxin_Slaframine
        End Get
        Set(value As String)
            msMycotoxin_Slaframine = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Patulin As String
        Get
            Return msMycotoxin_Patulin
        End Get
        Set(value As String)
            msMycotoxin_Patulin = value
        End Set
    End Property

    Public Shared Property Mycotoxin_Citrinin As String
        Get
            Return msMycotoxin_Citrinin
        End Get
        Set(value As String)
            msMycotoxin_Citrinin = value
        End Set
    End Property

    Public Shared Property Rates_uNDF_For_CHO_C As String
        Get
            Return msRates_uNDF_For_CHO_C
        End Get
        Set(value As String)
            msRates_uNDF_For_CHO_C = value
        End Set
    End Property

    ''' <summary>
    ''' The dNDF hour properties run 12, 30, 120 and 240, then the three Ross keys, and end with 72.
    ''' This follows the field order.
    ''' </summary>
    Public Shared Property Rates_dNDF_12HR As String
        Get
            Return msRates_dNDF_12HR
        End Get
        Set(value As String)
            msRates_dNDF_12HR = value
        End Set
    End Property

    Public Shared Property Rates_dNDF_30HR As String
        Get
            Return msRates_dNDF_30HR
        End Get
        Set(value As String)
            msRates_dNDF_30HR = value
        End Set
    End Property

    Public Shared Property Rates_dNDF_120HR As String
        Get
            Return msRates_dNDF_120HR
        End Get
        Set(value As String)
            msRates_dNDF_120HR = value
        End Set
    End Property

    Public Shared Property Rates_dNDF_240HR As String
        Get
            Return msRates_dNDF_240HR
        End Get
        Set(value As String)
            msRates_dNDF_240HR = value
        End Set
    End Property

    Public Shared Property Rates_Use_UN_Ross As String
        Get
            Return msRates_Use_UN_Ross
        End Get
        Set(value As String)
            msRates_Use_UN_Ross = value
        End Set
    End Property

    Public Shared Property Rates_RUN_Ross As String
        Get
            Return msRates_RUN_Ross
        End Get
        Set(value As String)
            msRates_RUN_Ross = value
        End Set
    End Property


    Public Shared Property Rates_IUN_Ross As String
        Get
            Return msRates_IUN_Ross
        End Get
        Set(value As String)
            msRates_IUN_Ross = value
        End Set
    End Property

    Public Shared Property Rates_dNDF_72HR As String
        Get
            Return msRates_dNDF_72HR
        End Get
        Set(value As String)
            msRates_dNDF_72HR = value
        End Set
    End Property

    ''' <summary>
    ''' The newer optimizer properties are grouped by code, five per code, while their fields above
    ''' are grouped by suffix. A new limit key needs both a field and a property, because the field
    ''' alone is private.
    ''' </summary>
    Public Shared Property Optimize_LS_Default As String
        Get
            ' Optimize_LS_Default returns LS Default with a capital D, unlike
            ' Optimize_LDC_Default, which returns a lower-case default.
            Return msOptimize_LS_default
        End Get
        Set(value As String)
            msOptimize_LS_default = value
        End Set
    End Property

    Public Shared Property Optimize_LS_Min As String
        Get
            Return msOptimize_LS_Min
        End Get
        Set(value As String)
            msOptimize_LS_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LS_Max As String
        Get
            Return msOptimize_LS_Max
        End Get
        Set(value As String)
            msOptimize_LS_Max = value
        End Set
    End Property

    Public Shared Property Optimize_LS_Safe_Min As String
        Get
            Return msOptimize_LS_Safe_Min
        End Get
        Set(value As String)
            msOptimize_LS_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LS_Safe_Max As String
        Get
            Return msOptimize_LS_Safe_Max
        End Get
        Set(value As String)
            msOptimize_LS_Safe_Max = value
        End Set
    End Property

    Public Shared Property Optimize_LG_Default As String
        Get
            Return msOptimize_LG_default
        End Get
        Set(value As String)
            msOptimize_LG_default = value
        End Set
    End Property

    Public Shared Property Optimize_LG_Min As String
        Get
            Return msOptimize_LG_Min
        End Get
        Set(value As String)
            msOptimize_LG_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LG_Max As String
        Get
            Return msOptimize_LG_Max
        End Get
        Set(value As String)
            msOptimize_LG_Max = value
        End Set
    End Property

    Public Shared Property Optimize_LG_Safe_Min As String
        Get
            Return msOptimize_LG_Safe_Min
        End Get
        Set(value As String)
            msOptimize_LG_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_LG_Safe_Max As String
        Get
            Return msOptimize_LG_Safe_Max
        End Get
        Set(value As String)
            msOptimize_LG_Safe_Max = value
        End Set
    End Property

    ''' <summary>
    ''' Optimize_DS_ and Optimize_DC_ differ by one letter. DS Min and DC Min are separate keys in
    ''' separate fields, and they come from different blocks.
    ''' </summary>
    Public Shared Property Optimize_DS_Default As String
        Get
            Return msOptimize_DS_default
        End Get
        Set(value As String)
            msOptimize_DS_default = value
        End Set
    End Property

    Public Shared Property Optimize_DS_Min As String
        Get
            Return msOptimize_DS_Min
        End Get
        Set(value As String)
            msOptimize_DS_Min = value
        End Set
    End Property


    Public Shared Property Optimize_DS_Max As String
        Get
            Return msOptimize_DS_Max
        End Get
        Set(value As String)
            msOptimize_DS_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DS_Safe_Min As String
        Get
            Return msOptimize_DS_Safe_Min
        End Get
        Set(value As String)
            msOptimize_DS_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_DS_Safe_Max As String
        Get
            Return msOptimize_DS_Safe_Max
        End Get
        Set(value As String)
            msOptimize_DS_Safe_Max = value
        End Set
    End Property

    ''' <summary>
    ''' DG and DC also differ by only one letter. DG Safe Max belongs to the newer block and DC Safe
    ''' Max to the older one.
    ''' </summary>
    Public Shared Property Optimize_DG_Default As String
        Get
            Return msOptimize_DG_default
        End Get
        Set(value As String)
            msOptimize_DG_default = value
        End Set
    End Property

    Public Shared Property Optimize_DG_Min As String
        Get
            Return msOptimize_DG_Min
        End Get
        Set(value As String)
            msOptimize_DG_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Max As String
        Get
            Return msOptimize_DG_Max
        End Get
        Set(value As String)
            msOptimize_DG_Max = value
        End Set
    End Property

    Public Shared Property Optimize_DG_Safe_Min As String
        Get
            Return msOptimize_DG_Safe_Min
        End Get
        Set(value As String)
            msOptimize_DG_Safe_Min = value
        End Set
    End Property
    Public Shared Property Optimize_DG_Safe_Max As String
        Get
            Return msOptimize_DG_Safe_Max
        End Get
        Set(value As String)
            msOptimize_DG_Safe_Max = value
        End Set
    End Property

    ''' <summary>
    ''' GS and GF differ by one letter. GS belongs to the newer block, whose default key is spelled
    ''' with a capital D.
    ''' </summary>
    Public Shared Property Optimize_GS_Default As String
        Get
            Return msOptimize_GS_default
        End Get
        Set(value As String)
            msOptimize_GS_default = value
        End Set
    End Property

    Public Shared Property Optimize_GS_Min As String
        Get
            Return msOptimize_GS_Min
        End Get
        Set(value As String)
            msOptimize_GS_Min = value
        End Set
    End Property

    Public Shared Property Optimize_GS_Max As String
        Get
            Return msOptimize_GS_Max
        End Get
        Set(value As String)
            msOptimize_GS_Max = value
        End Set
    End Property


    Public Shared Property Optimize_GS_Safe_Min As String
        Get
            Return msOptimize_GS_Safe_Min
        End Get
        Set(value As String)
            msOptimize_GS_Safe_Min = value
        End Set
    End Property

    Public Shared Property Optimize_GS_Safe_Max As String
        Get
            Return msOptimize_GS_Safe_Max
        End Get
        Set(value As String)
            msOptimize_GS_Safe_Max = value
        End Set
    End Property


    ''' <summary>
    ''' GG closes the newer block. With it, the class holds 60 optimizer limit keys, 30 in each
    ''' block.
    ''' </summary>
    Public Shared Property Optimize_GG_Default As String
        Get
            Return msOptimize_GG_default
        End Get
        Set(value As String)
            msOptimize_GG_default = value
        End Set
    End Property

    Public Shared Property Optimize_GG_Min As String
        Get
            Return msOptimize_GG_Min
        End Get
        Set(value As String)
            msOptimize_GG_Min = value
        End Set
    End Property
    Public Shared Property Optimize_GG_Max As String
        Get
            Return msOptimize_GG_Max
        End Get
        Set(value As String)
            msOptimize_GG_Max = value
        End Set
    End Property

    Public Shared Property Optimize_GG_Safe_Min As String
        Get
            Return msOptimize_GG_Safe_Min
        End Get
        Set(value As String)
            msOptimize_GG_Safe_Min = value
        End Set
    End Property
    ''' <summary>
    ''' The region that closes after this property was opened before the newer optimizer fields. It
    ''' therefore encloses every property in the class, not only the newer optimizer keys.
    ''' </summary>
    Public Shared Property Optimize_GG_Safe_Max As String
        Get
            Return msOptimize_GG_Safe_Max
        End Get
        Set(value As String)
            msOptimize_GG_Safe_Max = value
        End Set
    End Property

#End Region

End Class
