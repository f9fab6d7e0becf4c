' Copies one feed's chemical-component values, picked by feed index from Me.FeedChemicalComponent,
' into System.Data.DataRow objects for storage tables. The three AssignDataTo_ functions fill a
' new row for one table layout: first the feed name, mill ID and source ID, then a fixed set of
' component columns, and last a FeedIndex column. The four UpdateChemicalComponents_ functions
' write one nutrient group, split between a main row and a second row (oFeedData3) that holds the
' Data3 columns, and both rows must be supplied. When cProgramSettings.CurrentUnit is not
' Units.Metric_Label and mbSkipUnitConversion is False, density, NEg/NEm and vitamins A, D and E
' pass through ConvertValueToMetricUnit before they are stored. Every function catches its own
' exceptions, hands them to moException.HandleException and returns False instead of throwing, so
' callers must check the result.
Partial Public Class cFeed_Master
	Inherits cFeed

#Region " ChemComp Feed Data 2 "

	''' <summary>
	''' Fills a row with minerals, amino acids, bioavailability factors, additives, vitamins and
	''' general calibration values for feed iFeedIndex. The result is True only if every assignment
	''' runs; a column name missing from the row's table makes the DataRow indexer throw, and the
	''' function then returns False with the earlier columns already written and later ones
	''' untouched.
	''' </summary>
	Private Function AssignDataTo_Data2(ByRef oDataRow As System.Data.DataRow, ByVal iFeedIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False

		Try

			oDataRow(msFeedName) = Me.FeedName(iFeedIndex)
			oDataRow(msMill_ID) = Me.FeedMillID(iFeedIndex)
			oDataRow(msSourceID) = Me.FeedSourceID(iFeedIndex)

			' The component object is read once through With, so every value in this block comes
			' from the same feed index as the name, mill and source columns above.
			With Me.FeedChemicalComponent(iFeedIndex)
				oDataRow(msMineral_Calcium) = .Mineral_Calcium
				oDataRow(msMineral_Chlorine) = .Mineral_Chlorine
				oDataRow(msMineral_Cobolt) = .Mineral_Cobolt
				oDataRow(msMineral_Copper) = .Mineral_Copper
				' Iodine, phosphorus, potassium and sulfur are written to the literal column names
				' "I", "P", "K" and "S", not to field names, so the target table must have columns
				' with exactly these names. UpdateChemicalComponents_Minerals uses the same four
				' names.
				oDataRow("I") = .Mineral_Iodine
				oDataRow(msMineral_Iron) = .Mineral_Iron
				oDataRow(msMineral_Magnesium) = .Mineral_Magnesium
				oDataRow(msMineral_Manganese) = .Mineral_Manganese
				oDataRow("P") = .Mineral_Phosphorus
				oDataRow("K") = .Mineral_Potassium
				oDataRow(msMineral_Selenium) = .Mineral_Selenium
				oDataRow(msMineral_Sodium) = .Mineral_Sodium
				oDataRow("S") = .Mineral_Sulfur
				oDataRow(msMineral_Zinc) = .Mineral_Zinc

				' Both the three-letter amino acid columns and the spelled-out Leucine, Isoleucine
				' and Valine columns are written, each from its own property.
				oDataRow(msAA_ARG) = .AA_ARG
				oDataRow(msAA_HIS) = .AA_HIS
				oDataRow(msAA_ILE) = .AA_ILE
				oDataRow(msAA_LEU) = .AA_LEU
				oDataRow(msAA_LYS) = .AA_LYS
				oDataRow(msAA_MET) = .AA_MET
				oDataRow(msAA_PHE) = .AA_PHE
				oDataRow(msAA_THR) = .AA_THR
				oDataRow(msAA_TRP) = .AA_TRP
				oDataRow(msAA_VAL) = .AA_VAL
				oDataRow(msAA_Leucine) = .AA_Leucine
				oDataRow(msAA_Isoleucine) = .AA_Isoleucine
				oDataRow(msAA_Valine) = .AA_Valine

				' Bioavailability columns take one value per mineral and for vitamins A, D and E.
				' The values are copied as read, with no unit conversion in this function.
				oDataRow(msBioAvails_I) = .BioAvails_I
				oDataRow(msBioAvails_P) = .BioAvails_P
				oDataRow(msBioAvails_S) = .BioAvails_S
				oDataRow(msBioAvails_K) = .BioAvails_K
				oDataRow(msBioAvails_Mg) = .BioAvails_Mg
				oDataRow(msBioAvails_Mn) = .BioAvails_MN
				oDataRow(msBioAvails_Na) = .BioAvails_Na
				oDataRow(msBioAvails_Ca) = .BioAvails_Ca
				oDataRow(msBioAvails_Cl) = .BioAvails_CL
				oDataRow(msBioAvails_Co) = .BioAvails_CO
				oDataRow(msBioAvails_Cu) = .BioAvails_CU
				oDataRow(msBioAvails_Fe) = .BioAvails_FE
				oDataRow(msBioAvails_Se) = .BioAvails_SE
				oDataRow(msBioAvails_Zn) = .BioAvails_ZN
				oDataRow(msBioAvails_VitA) = .BioAvails_VIT_A
				oDataRow(msBioAvails_VitD) = .BioAvails_VIT_D
				oDataRow(msBioAvails_VitE) = .BioAvails_VIT_E

				oDataRow(msAdditive_Aureomycin) = .ADDITIVES_Aureomycin
				oDataRow(msAdditive_Beta_Agonist) = .ADDITIVES_Beta_Agonist
				oDataRow(msAdditive_Decoquinate) = .ADDITIVES_Decoquinate
				oDataRow(msAdditive_Chlortetracycline) = .ADDITIVES_Chlortetracycline
				oDataRow(msAdditive_Enzymes) = .ADDITIVES_Enzymes
				oDataRow(msAdditive_Flavor) = .ADDITIVES_Flavor
				oDataRow(msAdditive_Lasalocid) = .ADDITIVES_Lasalocid
				oDataRow(msAdditive_Monensin) = .ADDITIVES_Monensin
				oDataRow(msAdditive_Oxytetracycline) = .ADDITIVES_Oxytetracycline
				oDataRow(msAdditive_Salinomycin) = .ADDITIVES_Salinomycin
				oDataRow(msAdditive_Toxin_Binders) = .ADDITIVES_Toxin_Binders
				oDataRow(msAdditive_Virginiamycin) = .ADDITIVES_Virginiamycin
				oDataRow(msAdditive_Yeast) = .ADDITIVES_Yeast
				oDataRow(msAdditive_Zinc_Bacitracin) = .ADDITIVES_Zinc_Bacitracin

				oDataRow(msVit_Biotin) = .Vit_Biotin
				oDataRow(msVit_Choline) = .Vit_Choline
				oDataRow(msVit_Chromium) = .Vit_Chromium
				oDataRow(msVit_Niacin) = .Vit_Niacin
				oDataRow(msVit_Organic_Chromium) = .Vit_Organic_Chromium
				oDataRow(msVit_Organic_Cobalt) = .Vit_Organic_Cobalt
				oDataRow(msVit_Organic_Copper) = .Vit_Organic_Copper
				oDataRow(msVit_Organic_Manganese) = .Vit_Organic_Manganese
				oDataRow(msVit_Organic_Selenium) = .Vit_Organic_Selenium
				oDataRow(msVit_Organic_Zinc) = .Vit_Organic_Zinc
				oDataRow(msVit_Vitamin_A) = .Vit_Vitamin_A
				oDataRow(msVit_Vitamin_D) = .Vit_Vitamin_D
				oDataRow(msVit_Vitamin_E) = .Vit_Vitamin_E

				' These calibration and GPN/FPN columns also appear in
				' UpdateChemicalComponents_General, which writes them to this row only when its
				' table has the Calibrate_Starch column.
				oDataRow(msGeneral_NEl_3X) = .General_NEl_3X
				oDataRow(msGeneral_Calibrate_Starch) = .General_Calibrate_Starch
				oDataRow(msGeneral_Calibrate_Fiber) = .General_Calibrate_Fiber
				oDataRow(msGeneral_GPN) = .General_GPN
				oDataRow(msGeneral_FPN) = .General_FPN

				' Stores the index the row was filled from, so each row carries the position of
				' its feed in the component list.
				oDataRow("FeedIndex") = iFeedIndex
			End With

			blnReturnValue = True
		Catch ex As Exception
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function

	''' <summary>
	''' Fills a row with the optimizer values for the DC, DP, GF, RH, LBC and LDC groups: one
	''' default and one max/min pair per group, 18 values in all. They are copied as read, with no
	''' unit handling.
	''' </summary>
	Private Function AssignDataTo_DefaultJalnenex(ByRef oDataRow As System.Data.DataRow, ByVal iFeedIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False

		Try

			oDataRow(msFeedName) = Me.FeedName(iFeedIndex)
			oDataRow(msMill_ID) = Me.FeedMillID(iFeedIndex)
			oDataRow(msSourceID) = Me.FeedSourceID(iFeedIndex)

			With Me.FeedChemicalComponent(iFeedIndex)
				oDataRow(msOptimize_DC_default) = .Optimize_DC_Default
				oDataRow(msOptimize_DP_default) = .Optimize_DP_Default
				oDataRow(msOptimize_GF_default) = .Optimize_GF_Default
				oDataRow(msOptimize_RH_default) = .Optimize_RH_Default
				oDataRow(msOptimize_LBC_default) = .Optimize_LBC_Default
				oDataRow(msOptimize_LDC_default) = .Optimize_LDC_Default

				' Each Max and Min pair is written as read; nothing here checks that Min is not
				' greater than Max.
				oDataRow(msOptimize_DC_Max) = .Optimize_DC_Max
				oDataRow(msOptimize_DC_Min) = .Optimize_DC_Min
				oDataRow(msOptimize_DP_Max) = .Optimize_DP_Max
				oDataRow(msOptimize_DP_Min) = .Optimize_DP_Min
				oDataRow(msOptimize_GF_Max) = .Optimize_GF_Max
				oDataRow(msOptimize_GF_Min) = .Optimize_GF_Min
				oDataRow(msOptimize_RH_Max) = .Optimize_RH_Max
				oDataRow(msOptimize_RH_Min) = .Optimize_RH_Min
				oDataRow(msOptimize_LBC_Max) = .Optimize_LBC_Max
				oDataRow(msOptimize_LBC_Min) = .Optimize_LBC_Min
				oDataRow(msOptimize_LDC_Max) = .Optimize_LDC_Max
				oDataRow(msOptimize_LDC_Min) = .Optimize_LDC_Min

				oDataRow("FeedIndex") = iFeedIndex
			End With

			blnReturnValue = True
		Catch ex As Exception
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function

	''' <summary>
	''' Fills the Data3 layout: extra general values, RUP, extra minerals and vitamins, fatty acids,
	''' a second additive list, mycotoxins and digestion-rate values. It returns False on the first
	''' failing column, as the other assign functions do.
	''' </summary>
	Private Function AssignDataTo_Data3(ByRef oDataRow As System.Data.DataRow, ByVal iFeedIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False
		Dim oDataRows() As System.Data.DataRow = Nothing


		Try

			oDataRow(msFeedName) = Me.FeedName(iFeedIndex)
			oDataRow(msMill_ID) = Me.FeedMillID(iFeedIndex)
			oDataRow(msSourceID) = Me.FeedSourceID(iFeedIndex)

			With Me.FeedChemicalComponent(iFeedIndex)
				' Inputted NEg and NEm are stored as read here, while
				' UpdateChemicalComponents_General converts them for non-metric units before
				' writing the same columns.
				oDataRow(msGeneral_Animal_Protein) = .General_Animal_Protein
				oDataRow(msGeneral_DNDF_X) = .General_DNDF_X
				oDataRow(msGeneral_dNDF_In_Vitro_Hours) = .General_dNDF_In_Vitro_Hours
				oDataRow(msGeneral_dStarch2) = .General_dStarch2
				oDataRow(msGeneral_dStarch7) = .General_dStarch7
				oDataRow(msGeneral_Gosypol) = .General_Gosypol
				oDataRow(msGeneral_Inputted_NEg) = .General_Inputted_NEg
				oDataRow(msGeneral_Inputted_NEm) = .General_Inputted_NEm
				oDataRow(msGeneral_Inputted_TDN) = .General_Inputted_TDN
				oDataRow(msGeneral_Salt) = .General_Salt
				oDataRow(msGeneral_TSI) = .General_TSI
				oDataRow(msGeneral_UNDF) = .General_UNDF
				oDataRow(msGeneral_Urea) = .General_Urea
				oDataRow(msGeneral_CP_NPN) = .General_CP_NPN
				oDataRow(msGeneral_Vegetable_Fat) = .General_Vegetable_Fat

				oDataRow(msProtine_RUP) = .Protine_RUP

				oDataRow(msMineral_P_avail) = .Mineral_P_avail
				oDataRow(msMineral_Organic_Fe) = .Mineral_Organic_Fe
				oDataRow(msMineral_Molybdenum) = .Mineral_Molybdenum

				oDataRow(msVit_Beta_Carotene) = .Vit_Beta_Carotene
				oDataRow(msVit_Carotene) = .Vit_Carotene
				oDataRow(msVit_Thiamine) = .Vit_Thiamine
				oDataRow(msVit_Natural_Vit_E) = .Vit_Natural_Vit_E
				oDataRow(msVit_Menadione) = .Vit_Menadione
				oDataRow(msVit_Vit_C) = .Vit_Vit_C
				oDataRow(msVit_Riboflavin) = .Vit_Riboflavin
				oDataRow(msVit_PantothenicAcid) = .Vit_PantothenicAcid
				oDataRow(msVit_Pyridoxine) = .Vit_Pyridoxine
				oDataRow(msVit_FolicAcid) = .Vit_FolicAcid
				oDataRow(msVit_Vit_B12) = .Vit_Vit_B12

				oDataRow(msFAT_DHA) = .FAT_DHA
				oDataRow(msFAT_EPA) = .FAT_EPA

				oDataRow(msAdditive_Amprolium) = .ADDITIVES_Amprolium
				oDataRow(msAdditive_Bambermycin) = .ADDITIVES_Bambermycin
				oDataRow(msAdditive_Fenbendazole) = .ADDITIVES_Fenbendazole
				oDataRow(msAdditive_MGA) = .ADDITIVES_MGA
				oDataRow(msAdditive_Neomycin_Base) = .ADDITIVES_Neomycin_Base
				oDataRow(msAdditive_Rabon) = .ADDITIVES_Rabon
				oDataRow(msAdditive_Rumatel) = .ADDITIVES_Rumatel
				oDataRow(msAdditive_Tylosin) = .ADDITIVES_Tylosin
				oDataRow(msAdditive_Tilmicosin) = .ADDITIVES_Tilmicosin
				oDataRow(msAdditive_EDDI) = .ADDITIVES_EDDI
				oDataRow(msAdditive_Altosid) = .ADDITIVES_Altosid
				oDataRow(msAdditive_Clarifly) = .ADDITIVES_Clarifly
				oDataRow(msAdditive_Zilpaterol) = .ADDITIVES_Zilpaterol
				oDataRow(msAdditive_BMD) = .ADDITIVES_BMD
				oDataRow(msAdditive_Sulfamethazine) = .ADDITIVES_Sulfamethazine
				oDataRow(msAdditive_Laidlomycin) = .ADDITIVES_Laidlomycin
				oDataRow(msAdditive_Poloxalene) = .ADDITIVES_Poloxalene
				oDataRow(msAdditive_Ractopamine) = .ADDITIVES_Ractopamine

				' Mycotoxin values go straight into their columns; nothing is converted or
				' range-checked.
				oDataRow(msMycotoxin_Aflatoxin_B1) = .Mycotoxin_Aflatoxin_B1
				oDataRow(msMycotoxin_Aflatoxin_B2) = .Mycotoxin_Aflatoxin_B2
				oDataRow(msMycotoxin_Aflatoxin_G1) = .Mycotoxin_Aflatoxin_G1
				oDataRow(msMycotoxin_Aflatoxin_G2) = .Mycotoxin_Aflatoxin_G2
				oDataRow(msMycotoxin_Citrinin) = .Mycotoxin_Citrinin
				oDataRow(msMycotoxin_DON_15_Acetyl) = .Mycotoxin_DON_15_Acetyl
				oDataRow(msMycotoxin_DON_3_Acetyl) = .Mycotoxin_DON_3_Acetyl
				oDataRow(msMycotoxin_Ergot) = .Mycotoxin_Ergot
				oDataRow(msMycotoxin_Fumonisin_B1) = .Mycotoxin_Fumonisin_B1
				oDataRow(msMycotoxin_Fumonisin_B2) = .Mycotoxin_Fumonisin_B2
				oDataRow(msMycotoxin_Fumonisin_B3) = .Mycotoxin_Fumonisin_B3
				oDataRow(msMycotoxin_Mold) = .Mycotoxin_Mold
				oDataRow(msMycotoxin_Ochratoxin) = .Mycotoxin_Ochratoxin
				oDataRow(msMycotoxin_Patulin) = .Mycotoxin_Patulin
				oDataRow(msMycotoxin_Slaframine) = .Mycotoxin_Slaframine
				oDataRow(msMycotoxin_T2) = .Mycotoxin_T2
				oDataRow(msMycotoxin_Vomitoxin) = .Mycotoxin_Vomitoxin
				oDataRow(msMycotoxin_Zearalenone) = .Mycotoxin_Zearalenone

				' The dNDF rate columns cover the 12, 30, 72, 120 and 240 hour points. They are
				' filled in the order shown, which does not affect the result because each column
				' is addressed by name.
				oDataRow(msRates_uNDF_For_CHO_C) = .Rates_uNDF_For_CHO_C
				oDataRow(msRates_Use_UN_Ross) = .Rates_Use_UN_Ross
				oDataRow(msRates_dNDF_12HR) = .Rates_dNDF_12HR
				oDataRow(msRates_dNDF_30HR) = .Rates_dNDF_30HR
				oDataRow(msRates_dNDF_120HR) = .Rates_dNDF_120HR
				oDataRow(msRates_dNDF_240HR) = .Rates_dNDF_240HR
				oDataRow(msRates_RUN_Ross) = .Rates_RUN_Ross
				oDataRow(msRates_IUN_Ross) = .Rates_IUN_Ross
				oDataRow(msRates_dNDF_72HR) = .Rates_dNDF_72HR

				oDataRow("FeedIndex") = iFeedIndex
			End With

			blnReturnValue = True
		Catch ex As Exception
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function


	''' <summary>
	''' Writes the general group for feed iIndex. The basic values go to oDataRow, the calibration
	''' values go to whichever row's table has the matching columns, and the remaining general
	''' values always go to oFeedData3. If either row is Nothing, the resulting exception is caught
	''' and the function returns False.
	''' </summary>
	Private Function UpdateChemicalComponents_General(ByRef oDataRow As System.Data.DataRow, ByRef oFeedData3 As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False
		Try
			With Me.FeedChemicalComponent(iIndex)

				oDataRow(msGeneral_Conc) = .General_Conc
				' VB's Or evaluates both sides; either a metric unit setting or the skip flag
				' stores density as read. Otherwise density is converted with
				' ConverionFor.ForLength before it is written.
				If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion = True Then
					oDataRow(msGeneral_Density) = .General_Density
				Else
					oDataRow(msGeneral_Density) = Me.ConvertValueToMetricUnit(.General_Density, ConverionFor.ForLength)
				End If

				oDataRow(msGeneral_DM) = .General_DM
				oDataRow(msGeneral_Forage) = .General_Forage

				'---- Chem Prox
				If oDataRow.Table.Columns.Contains(msGeneral_Calibrate_Starch) = True Then
					' The main row is preferred when its table has the Calibrate_Starch column;
					' otherwise the Data3 row gets the four values if its table has that column.
					' If neither table has it, these four values are not written and no error is
					' raised. Only the Starch column is tested, so Fiber, GPN and FPN must exist
					' wherever Starch does.
					oDataRow(msGeneral_Calibrate_Starch) = .General_Calibrate_Starch
					oDataRow(msGeneral_Calibrate_Fiber) = .General_Calibrate_Fiber
					oDataRow(msGeneral_GPN) = .General_GPN
					oDataRow(msGeneral_FPN) = .General_FPN
				ElseIf oFeedData3.Table.Columns.Contains(msGeneral_Calibrate_Starch) = True Then
					oFeedData3(msGeneral_Calibrate_Starch) = .General_Calibrate_Starch
					oFeedData3(msGeneral_Calibrate_Fiber) = .General_Calibrate_Fiber
					oFeedData3(msGeneral_GPN) = .General_GPN
					oFeedData3(msGeneral_FPN) = .General_FPN
				End If

				' From here on every general value is written to the Data3 row whatever the layout
				' of the main row.
				oFeedData3(msGeneral_Animal_Protein) = .General_Animal_Protein
				oFeedData3(msGeneral_dStarch2) = .General_dStarch2
				oFeedData3(msGeneral_dStarch7) = .General_dStarch7
				oFeedData3(msGeneral_Gosypol) = .General_Gosypol
				' Uses the same unit test as density, but NEg and NEm go through
				' ConverionFor.ForVit_NEL, the conversion also used for vitamins A, D and E.
				If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion = True Then
					oFeedData3(msGeneral_Inputted_NEg) = .General_Inputted_NEg
					oFeedData3(msGeneral_Inputted_NEm) = .General_Inputted_NEm
				Else
					oFeedData3(msGeneral_Inputted_NEg) = Me.ConvertValueToMetricUnit(.General_Inputted_NEg, ConverionFor.ForVit_NEL)
					oFeedData3(msGeneral_Inputted_NEm) = Me.ConvertValueToMetricUnit(.General_Inputted_NEm, ConverionFor.ForVit_NEL)
				End If
				oFeedData3(msGeneral_Inputted_TDN) = .General_Inputted_TDN
				oFeedData3(msGeneral_Salt) = .General_Salt
				oFeedData3(msGeneral_TSI) = .General_TSI
				oFeedData3(msGeneral_UNDF) = .General_UNDF
				oFeedData3(msGeneral_Urea) = .General_Urea
				oFeedData3(msGeneral_CP_NPN) = .General_CP_NPN
				oFeedData3(msGeneral_Vegetable_Fat) = .General_Vegetable_Fat

				' A missing DNDF column in the Data3 table throws here, after all earlier columns
				' have been written, and the catch block then returns False.
				oFeedData3(msGeneral_DNDF_X) = .General_DNDF_X
				oFeedData3(msGeneral_dNDF_In_Vitro_Hours) = .General_dNDF_In_Vitro_Hours
			End With
			blnReturnValue = True
		Catch ex As Exception
			' The error message is set from language string 98 before the exception handler runs.
			' The protein, vitamin and mineral updates use strings 99, 100 and 101 in the same
			' way.
			msErrorMessage = GetLangString(98)
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function

	''' <summary>
	''' Writes the protein group: five values to the main row and RUP to the Data3 row. It returns
	''' False, with msErrorMessage set, if either write fails.
	''' </summary>
	Private Function UpdateChemicalComponents_Protines(ByRef oDataRow As System.Data.DataRow, ByRef oFeedData3 As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False
		Try
			With Me.FeedChemicalComponent(iIndex)
				oDataRow(msProtine_ADIP) = .Protine_ADIP
				oDataRow(msProtine_CP) = .Protine_CP
				' The column and property names differ here: msProtine_NDIP takes Protine_NDIPCP
				' and msProtine_NPN takes Protine_NH3.
				oDataRow(msProtine_NDIP) = .Protine_NDIPCP
				oDataRow(msProtine_NPN) = .Protine_NH3
				oDataRow(msProtine_SP) = .Protine_SP

				oFeedData3(msProtine_RUP) = .Protine_RUP
			End With
			blnReturnValue = True
		Catch ex As Exception
			msErrorMessage = GetLangString(99)
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function

	''' <summary>
	''' Writes the vitamin group: biotin through vitamin E to the main row, and the other vitamins
	''' to the Data3 row.
	''' </summary>
	Private Function UpdateChemicalComponents_Vitamins(ByRef oDataRow As System.Data.DataRow, ByRef oFeedData3 As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False
		Try
			With Me.FeedChemicalComponent(iIndex)
				oDataRow(msVit_Biotin) = .Vit_Biotin
				oDataRow(msVit_Choline) = .Vit_Choline
				oDataRow(msVit_Chromium) = .Vit_Chromium
				oDataRow(msVit_Niacin) = .Vit_Niacin
				oDataRow(msVit_Organic_Chromium) = .Vit_Organic_Chromium
				oDataRow(msVit_Organic_Cobalt) = .Vit_Organic_Cobalt
				oDataRow(msVit_Organic_Copper) = .Vit_Organic_Copper
				oDataRow(msVit_Organic_Manganese) = .Vit_Organic_Manganese
				oDataRow(msVit_Organic_Selenium) = .Vit_Organic_Selenium
				oDataRow(msVit_Organic_Zinc) = .Vit_Organic_Zinc
				' With a metric unit setting or the skip flag set, vitamins A, D and E are stored
				' as read. Otherwise each passes through ConvertValueToMetricUnit with
				' ConverionFor.ForVit_NEL. The organic trace values above are never converted.
				If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion = True Then
					oDataRow(msVit_Vitamin_A) = .Vit_Vitamin_A
					oDataRow(msVit_Vitamin_D) = .Vit_Vitamin_D
					oDataRow(msVit_Vitamin_E) = .Vit_Vitamin_E
				Else
					oDataRow(msVit_Vitamin_A) = Me.ConvertValueToMetricUnit(.Vit_Vitamin_A, ConverionFor.ForVit_NEL)
					oDataRow(msVit_Vitamin_D) = Me.ConvertValueToMetricUnit(.Vit_Vitamin_D, ConverionFor.ForVit_NEL)
					oDataRow(msVit_Vitamin_E) = Me.ConvertValueToMetricUnit(.Vit_Vitamin_E, ConverionFor.ForVit_NEL)
				End If

				' These eleven vitamins are always written as read to the Data3 row, whatever the
				' unit setting.
				oFeedData3(msVit_Beta_Carotene) = .Vit_Beta_Carotene
				oFeedData3(msVit_Carotene) = .Vit_Carotene
				oFeedData3(msVit_Natural_Vit_E) = .Vit_Natural_Vit_E
				oFeedData3(msVit_Thiamine) = .Vit_Thiamine
				oFeedData3(msVit_Menadione) = .Vit_Menadione
				oFeedData3(msVit_Vit_C) = .Vit_Vit_C
				oFeedData3(msVit_Riboflavin) = .Vit_Riboflavin
				oFeedData3(msVit_PantothenicAcid) = .Vit_PantothenicAcid
				oFeedData3(msVit_Pyridoxine) = .Vit_Pyridoxine
				oFeedData3(msVit_FolicAcid) = .Vit_FolicAcid
				oFeedData3(msVit_Vit_B12) = .Vit_Vit_B12
			End With
			blnReturnValue = True
		Catch ex As Exception
			msErrorMessage = GetLangString(100)
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function


	''' <summary>
	''' Writes the mineral group: the same fourteen main-row columns as AssignDataTo_Data2,
	''' including the literal "I", "P", "K" and "S" names, and three more to the Data3 row. No
	''' mineral value is unit-converted.
	''' </summary>
	Private Function UpdateChemicalComponents_Minerals(ByRef oDataRow As System.Data.DataRow, ByRef oFeedData3 As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
		Dim blnReturnValue As Boolean = False
		Try
			With Me.FeedChemicalComponent(iIndex)

				oDataRow(msMineral_Calcium) = .Mineral_Calcium
				oDataRow(msMineral_Chlorine) = .Mineral_Chlorine
				oDataRow(msMineral_Cobolt) = .Mineral_Cobolt
				oDataRow(msMineral_Copper) = .Mineral_Copper
				oDataRow("I") = .Mineral_Iodine
				oDataRow(msMineral_Iron) = .Mineral_Iron
				oDataRow(msMineral_Magnesium) = .Mineral_Magnesium
				oDataRow(msMineral_Manganese) = .Mineral_Manganese
				oDataRow("P") = .Mineral_Phosphorus
				oDataRow("K") = .Mineral_Potassium
				oDataRow(msMineral_Selenium) = .Mineral_Selenium
				oDataRow(msMineral_Sodium) = .Mineral_Sodium
				oDataRow("S") = .Mineral_Sulfur
				oDataRow(msMineral_Zinc) = .Mineral_Zinc

				' Molybdenum, organic iron and available phosphorus exist only in the Data3
				' layout, so they go to oFeedData3.
				oFeedData3(msMineral_Molybdenum) = .Mineral_Molybdenum
				oFeedData3(msMineral_Organic_Fe) = .Mineral_Organic_Fe
				oFeedData3(msMineral_P_avail) = .Mineral_P_avail
			End With
			blnReturnValue = True
		Catch ex As Exception
			msErrorMessage = GetLangString(101)
			moException.HandleException(ex)
		End Try
		Return blnReturnValue
	End Function
#End Region

End Class
