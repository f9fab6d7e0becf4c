' Fills a fixed-size output grid with row labels and blank value cells before any results are
' shown. Two label columns sit side by side: Col1 holds 14 labels in rows 0 to 13, and Col4 holds
' 69 labels in rows 0 to 68. Col2 and Col5 are blanked to match. Each label is built from a
' component's name plus a unit, both taken from the shared cChemicalComponent tables.
' cProgramSettings.CurrentUnit decides whether a few rows use the English unit, and whether the
' price row reads per Ton or per MT. Once every cell is written, ApplyColorSettings is called on
' the same grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports LanriVex.cBase
Imports LanriVex
Partial Public Class frmComposites
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Builds the grid's layout purely from static data: the cChemicalComponent tables,
	''' cProgramSettings and GetLangString. Nothing here reads the form's inputs or computes a
	''' result, so calling it again rewrites the same cells for the current unit setting. It relies
	''' on grdOutput and the msOutPut_Col* column indexes already existing, and on every component
	''' table being populated for each enum member it asks for.
	''' </summary>
	Private Sub FillOutput()
		' If any step throws, filling stops at that point and nothing is reported. Cells written
		' so far keep their new text, later cells keep whatever they held before, and
		' ApplyColorSettings is not reached.
		Try
			' The 69 rows give indexes 0 to 68, which matches the last Col4 row written below.
			' This must come before every Rows(n) access. With fewer rows, the first out-of-range
			' index throws and the Catch ends the fill.
			grdOutput.RowCount = 69
			'=================Col1
			grdOutput.Rows(0).Cells(msOutPut_Col1).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentMetricUnit
			' Forage comes from the General table, like DM above it. Using an enum member with a
			' different table would index into that table's own entries instead.
			grdOutput.Rows(1).Cells(msOutPut_Col1).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Forage).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Forage).ComponentMetricUnit
			' Rows 2 and 3 take their labels from the PROTINE table, using the enum names as they
			' stand.
			grdOutput.Rows(2).Cells(msOutPut_Col1).Value = cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentName & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentMetricUnit
			grdOutput.Rows(3).Cells(msOutPut_Col1).Value = cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentName & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentMetricUnit
			' Rows 4 to 9 and row 11 come from the CHO table, while row 10 switches to the FAT
			' table. This means the row order does not follow the table order.
			grdOutput.Rows(4).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).ComponentMetricUnit
			grdOutput.Rows(5).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentMetricUnit
			' Row 6 is the only Col1 label whose text comes from GetLangString rather than
			' ComponentName. It still takes the metric unit of the CHO_peNDF entry, so changing
			' that entry's unit changes this label.
			grdOutput.Rows(6).Cells(msOutPut_Col1).Value = GetLangString(712) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_peNDF).ComponentMetricUnit
			grdOutput.Rows(7).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentMetricUnit
			grdOutput.Rows(8).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).ComponentMetricUnit
			grdOutput.Rows(9).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).ComponentMetricUnit
			' Ether extract is looked up in the FAT table, even though it sits between CHO rows in
			' the grid.
			grdOutput.Rows(10).Cells(msOutPut_Col1).Value = cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentName & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentMetricUnit
			grdOutput.Rows(11).Cells(msOutPut_Col1).Value = cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentName & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentMetricUnit
			' Row 12 is the only Col1 row whose text depends on CurrentUnit. Only the weight
			' suffix changes; the leading string and the currency are the same in both branches.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				' With Currency set to "USD", this row reads the GetLangString(96) text followed
				' directly by "(USD/Ton)".
				grdOutput.Rows(12).Cells(msOutPut_Col1).Value = GetLangString(96) & "(" & cProgramSettings.Currency & "/Ton)"
			Else

				' Every CurrentUnit value other than English_Label lands here. With Currency
				' "USD", the suffix becomes "(USD/MT)".
				grdOutput.Rows(12).Cells(msOutPut_Col1).Value = GetLangString(96) & "(" & cProgramSettings.Currency & "/MT)"
			End If
			' This is the last Col1 label. Col1 rows 14 to 68 are not written by this method.
			grdOutput.Rows(13).Cells(msOutPut_Col1).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).ComponentMetricUnit
			'=================Col 2
			grdOutput.Rows(0).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(1).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(2).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(3).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(4).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(5).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(6).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(7).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(8).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(9).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(10).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(11).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(12).Cells(msOutPut_Col2).Value = ""
			grdOutput.Rows(13).Cells(msOutPut_Col2).Value = ""
			' Row 14 is blanked in Col2 even though Col1 row 14 carries no label.
			grdOutput.Rows(14).Cells(msOutPut_Col2).Value = ""
			'Col 3 is formula ===================
			grdOutput.Rows(0).Cells(msOutPut_Col4).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentMetricUnit
			' Rows 1 to 14 hold one mineral each from the MINERAL table, in a fixed order that
			' row-based code elsewhere must match.
			grdOutput.Rows(1).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentMetricUnit

			grdOutput.Rows(2).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentMetricUnit
			grdOutput.Rows(3).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentMetricUnit
			grdOutput.Rows(4).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentMetricUnit
			grdOutput.Rows(5).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentMetricUnit
			grdOutput.Rows(6).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentMetricUnit
			grdOutput.Rows(7).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentMetricUnit
			grdOutput.Rows(8).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentMetricUnit
			grdOutput.Rows(9).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentMetricUnit
			' The enum member name is used exactly as it is declared.
			grdOutput.Rows(10).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentMetricUnit
			grdOutput.Rows(11).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentMetricUnit
			grdOutput.Rows(12).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentMetricUnit
			grdOutput.Rows(13).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentMetricUnit
			' This is the last of the contiguous mineral rows. Molybdenum comes from the same
			' table but is placed much later, at row 62.
			grdOutput.Rows(14).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentMetricUnit
			' Only a few Col4 rows follow CurrentUnit: vitamins A, D and E here, and further down
			' Yeast, Enzymes, Toxin_Binders, Bambermycin, Neomycin_Base, Tilmicosin and
			' Zilpaterol. Every other Col4 label, and every Col1 label, uses ComponentMetricUnit
			' whatever CurrentUnit is. Any CurrentUnit value other than LanriVex.mGlobal.Units.English_Label
			' takes the metric branch.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				' This branch keeps the same names but swaps in ComponentEnglishUnit for these
				' three vitamins.
				grdOutput.Rows(15).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentEnglishUnit
				grdOutput.Rows(16).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentEnglishUnit
				grdOutput.Rows(17).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentEnglishUnit
			Else
				' Both branches write rows 15 to 17, so the row positions stay the same whichever
				' unit is chosen.
				grdOutput.Rows(15).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentMetricUnit
				grdOutput.Rows(16).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentMetricUnit
				grdOutput.Rows(17).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentMetricUnit
			End If
			' Rows 18 to 28 are the remaining vitamins, and they always use the metric unit.
			grdOutput.Rows(18).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).ComponentMetricUnit
			grdOutput.Rows(19).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).ComponentMetricUnit
			grdOutput.Rows(20).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).ComponentMetricUnit
			grdOutput.Rows(21).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).ComponentMetricUnit
			grdOutput.Rows(22).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).ComponentMetricUnit
			grdOutput.Rows(23).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).ComponentMetricUnit
			grdOutput.Rows(24).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).ComponentMetricUnit
			grdOutput.Rows(25).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).ComponentMetricUnit
			grdOutput.Rows(26).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).ComponentMetricUnit
			grdOutput.Rows(27).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).ComponentMetricUnit
			grdOutput.Rows(28).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).ComponentMetricUnit
			' Rows 29 to 31 switch to the Additives table and use the metric unit.
			grdOutput.Rows(29).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentMetricUnit
			grdOutput.Rows(30).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentMetricUnit
			grdOutput.Rows(31).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).ComponentMetricUnit
			' Yeast at row 32 is the first additive whose unit follows CurrentUnit; its row index
			' does not move between branches.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				grdOutput.Rows(32).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentEnglishUnit
			Else
				grdOutput.Rows(32).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentMetricUnit
			End If
			' Rows 33 to 39 always show the metric unit.
			grdOutput.Rows(33).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).ComponentMetricUnit
			grdOutput.Rows(34).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).ComponentMetricUnit
			grdOutput.Rows(35).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).ComponentMetricUnit
			grdOutput.Rows(36).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).ComponentMetricUnit
			grdOutput.Rows(37).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).ComponentMetricUnit
			grdOutput.Rows(38).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).ComponentMetricUnit
			grdOutput.Rows(39).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).ComponentMetricUnit
			' Enzymes and Toxin_Binders fill rows 40 and 41 in either branch, so only the unit
			' text differs.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				grdOutput.Rows(40).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentEnglishUnit
				grdOutput.Rows(41).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentEnglishUnit
			Else
				grdOutput.Rows(40).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentMetricUnit
				grdOutput.Rows(41).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentMetricUnit
			End If
			' Rows 42 to 47 always use the metric unit.
			grdOutput.Rows(42).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).ComponentMetricUnit
			grdOutput.Rows(43).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).ComponentMetricUnit
			grdOutput.Rows(44).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).ComponentMetricUnit
			grdOutput.Rows(45).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).ComponentMetricUnit
			grdOutput.Rows(46).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Poloxalene).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Poloxalene).ComponentMetricUnit
			grdOutput.Rows(47).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).ComponentMetricUnit
			' Bambermycin occupies row 48 under both settings.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				grdOutput.Rows(48).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Bambermycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Bambermycin).ComponentEnglishUnit
			Else
				grdOutput.Rows(48).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Bambermycin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Bambermycin).ComponentMetricUnit
			End If
			' Carotene comes from the VITAMINES table but is placed among the additive rows. Each
			' row is chosen by its enum member and table, not by grouping.
			grdOutput.Rows(49).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Carotene).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Carotene).ComponentMetricUnit
			' Rows 50 to 52 are additives that keep the metric unit.
			grdOutput.Rows(50).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Clarifly).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Clarifly).ComponentMetricUnit
			grdOutput.Rows(51).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Altosid).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Altosid).ComponentMetricUnit
			grdOutput.Rows(52).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_MGA).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_MGA).ComponentMetricUnit
			' Neomycin_Base at row 53 switches unit with CurrentUnit.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				grdOutput.Rows(53).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Neomycin_Base).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Neomycin_Base).ComponentEnglishUnit
			Else
				grdOutput.Rows(53).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Neomycin_Base).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Neomycin_Base).ComponentMetricUnit
			End If

			' Rabon sits between two unit-dependent rows but always uses the metric unit.
			grdOutput.Rows(54).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Rabon).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Rabon).ComponentMetricUnit
			' Rows 55 and 56 are written together in each branch, so neither row is left out under
			' either setting.
			If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
				grdOutput.Rows(55).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Tilmicosin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Tilmicosin).ComponentEnglishUnit
				grdOutput.Rows(56).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zilpaterol).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zilpaterol).ComponentEnglishUnit
			Else
				grdOutput.Rows(55).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Tilmicosin).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Tilmicosin).ComponentMetricUnit
				grdOutput.Rows(56).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zilpaterol).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zilpaterol).ComponentMetricUnit
			End If
			' Rows 57 to 68 mix the FAT, Additives, General, MINERAL, Mycotoxin and VITAMINES
			' tables, and every one of them uses the metric unit.
			grdOutput.Rows(57).Cells(msOutPut_Col4).Value = cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_DHA).ComponentName & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_DHA).ComponentMetricUnit
			grdOutput.Rows(58).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_EDDI).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_EDDI).ComponentMetricUnit
			grdOutput.Rows(59).Cells(msOutPut_Col4).Value = cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EPA).ComponentName & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EPA).ComponentMetricUnit
			grdOutput.Rows(60).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Fenbendazole).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Fenbendazole).ComponentMetricUnit
			' The enum member name is used as it stands.
			grdOutput.Rows(61).Cells(msOutPut_Col4).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Gosypol).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Gosypol).ComponentMetricUnit
			grdOutput.Rows(62).Cells(msOutPut_Col4).Value = cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Molybdenum).ComponentName & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Molybdenum).ComponentMetricUnit
			grdOutput.Rows(63).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Rumatel).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Rumatel).ComponentMetricUnit
			grdOutput.Rows(64).Cells(msOutPut_Col4).Value = cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Salt).ComponentName & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Salt).ComponentMetricUnit
			grdOutput.Rows(65).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Thiamine).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Thiamine).ComponentMetricUnit
			' This is the only lookup in the Mycotoxin table. That table must hold an entry at
			' Mycotoxin_Zearalenone, or the lookup throws and the Catch stops the fill here.
			grdOutput.Rows(66).Cells(msOutPut_Col4).Value = cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Zearalenone).ComponentName & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Zearalenone).ComponentMetricUnit
			grdOutput.Rows(67).Cells(msOutPut_Col4).Value = cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Amprolium).ComponentName & cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Amprolium).ComponentMetricUnit
			' Row 68 is the highest index written, so RowCount must stay at 69 or more. Adding a
			' Col4 row after this one means raising RowCount to match.
			grdOutput.Rows(68).Cells(msOutPut_Col4).Value = cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Beta_Carotene).ComponentName & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Beta_Carotene).ComponentMetricUnit
			'=================Col 5 is value formated for printing
			grdOutput.Rows(0).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(1).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(2).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(3).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(4).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(5).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(6).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(7).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(8).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(9).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(10).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(11).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(12).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(13).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(14).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(15).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(16).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(17).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(18).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(19).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(20).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(21).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(22).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(23).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(24).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(25).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(26).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(27).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(28).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(29).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(30).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(31).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(32).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(33).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(34).Cells(msOutPut_Col5).Value = ""
			' These middle rows are blanked one by one in the same way, with no loop; adding a row
			' means adding its own blank line.
			grdOutput.Rows(35).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(36).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(37).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(38).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(39).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(40).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(41).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(42).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(43).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(44).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(45).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(46).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(47).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(48).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(49).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(50).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(51).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(52).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(53).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(54).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(55).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(56).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(57).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(58).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(59).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(60).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(61).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(62).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(63).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(64).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(65).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(66).Cells(msOutPut_Col5).Value = ""
			grdOutput.Rows(67).Cells(msOutPut_Col5).Value = ""
			' Row 68 is the last Col5 blank and matches the final Col4 label row.
			grdOutput.Rows(68).Cells(msOutPut_Col5).Value = ""
			' This runs only after every label and blank has been written without an exception, so
			' it sees the grid's final rows and text.
			ApplyColorSettings(grdOutput)
		Catch e As Exception
		End Try
	End Sub
End Class
