' Builds the list of vitamin-group component definitions. A shared function fills a new collection
' with 24 entries, one per vitamin or organic trace mineral, in a fixed order. For each entry, one
' working variable is overwritten with a display name, metric and English units, a group ID,
' report and interface flags, a lookup key and a maximum limit fetched by that key, and is then
' added to the collection. Just before each add, the entry's zero-based position is stored in the
' matching field of cChemicalCompEnum. Just after, AddRowIntoDatatable is called with the same
' display name, so the collection, the index fields and the table rows are built in step. On
' success the function sets mbChemCompDetails_Vit and returns the collection; on an exception
' caught inside the Try it returns Nothing.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports ZenroMex.Utilities
Imports PriroZo.InterComponent.Interfaces

Partial Public Class cChemicalComponent


    ''AddChemicalComponentsToVitGroup()

    Private Shared Function AddChemicalComponentsToVitGroup() As Collection(Of ChemicalComponentDetails)

        ' One instance is created here and reused for every entry. Each block below overwrites its
        ' fields before adding it, so any property a block leaves unassigned still holds whatever
        ' value the previous block gave it.
        Dim oChemCompDetailsAny As ChemicalComponentDetails = New ChemicalComponentDetails
        ' Stays Nothing until the collection is created inside the Try, so a failure at the
        ' group-ID lookup still leaves Nothing for the Finally block to return.
        Dim colChemicalComponentsToFillUp As Collection(Of ChemicalComponentDetails) = Nothing

        Try
            ' Every entry in this group gets the same group ID. It is read once through
            ' GetLangString, using the number 34 converted to the string key "34".
            Dim sGroupVitID As String = GetLangString(CStr(34))
            ' A fresh collection is made on each call. Calling again builds a new list from
            ' scratch and reassigns every index field below; it does not append to an earlier
            ' list.
            colChemicalComponentsToFillUp = New Collection(Of ChemicalComponentDetails)

            ' VIT A
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Vitamin_A
            ' Vitamins A, D and E are the only entries whose metric and English units differ (per
            ' kg against per lb). Every later entry passes the same unit string for both.
            oChemCompDetailsAny.ComponentMetricUnit = "(KIU/kg)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(KIU/lb)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            ' This key is what cNutrientsMaxLimits.GetMaxLimit is looked up by, so in every block
            ' it must be assigned before MaxLimit is read from the lookup.
            oChemCompDetailsAny.ComponentNameFormDB = "VitAIUkg"
            ' Count is read before Add, so the stored value is the zero-based position this entry
            ' is about to take: 0 here, since the collection is still empty. Moving this line
            ' after the Add would shift every index up by one.
            cChemicalCompEnum.Vit_Vitamin_A = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            ' The limit is derived only from the key set a few lines above. Changing a block's
            ' ComponentNameFormDB therefore also changes which limit it gets.
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            ' The entry is added only after all its fields, including the limit, have been
            ' assigned.
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            ' A matching row is added through AddRowIntoDatatable with the same display-name
            ' constant used for ComponentName. Every entry in this group passes the flag "Y".
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Vitamin_A, "Y")


            ' VIT D
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Vitamin_D
            oChemCompDetailsAny.ComponentMetricUnit = "(KIU/kg)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(KIU/lb)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "VitDIUkg"
            ' One entry is already in the collection, so Vitamin D's index is 1.
            cChemicalCompEnum.Vit_Vitamin_D = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Vitamin_D, "Y")


            ' VIT E
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Vitamin_E
            oChemCompDetailsAny.ComponentMetricUnit = "(IU/kg)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(IU/lb)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            ' This block does not assign IncludeInReport, so the reused variable still holds True
            ' from the Vitamin D block when this entry is added.
            oChemCompDetailsAny.ComponentNameFormDB = "VitEIUkg"
            ' Two entries precede this one, so Vitamin E's index is 2.
            cChemicalCompEnum.Vit_Vitamin_E = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Vitamin_E, "Y")


            ' NIACIN
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Niacin
            ' Niacin uses "(%DM)" for both unit systems, so no unit conversion label differs
            ' between them.
            oChemCompDetailsAny.ComponentMetricUnit = "(%DM)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%DM)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Niacin"
            ' Niacin's index is 3.
            cChemicalCompEnum.Vit_Niacin = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Niacin, "Y")


            ' BIOTIN
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Biotin
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            ' Here IncludeInReport is set before GroupID. The order of property assignments within
            ' a block does not matter, as long as the key precedes MaxLimit and the index is read
            ' before Add.
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.ComponentNameFormDB = "Biotin"
            ' Biotin's index is 4.
            cChemicalCompEnum.Vit_Biotin = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Biotin, "Y")


            ' CHOLINE
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Choline
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Choline"
            ' Choline's index is 5.
            cChemicalCompEnum.Vit_Choline = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Choline, "Y")


            ' CHROMIUM
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Chromium
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            ' The lookup key "Cr" differs in form from the display constant Vit_Chromium. Only the
            ' key reaches GetMaxLimit; only the display constant reaches AddRowIntoDatatable.
            oChemCompDetailsAny.ComponentNameFormDB = "Cr"
            ' Chromium's index is 6.
            cChemicalCompEnum.Vit_Chromium = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Chromium, "Y")


            ' VITAMIN C
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Vit_C
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Vit_C"
            ' Vitamin C's index is 7.
            cChemicalCompEnum.Vit_Vit_C = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Vit_C, "Y")


            ' RIBOFLAVIN
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Riboflavin
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Riboflavin"
            ' Riboflavin's index is 8.
            cChemicalCompEnum.Vit_Riboflavin = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Riboflavin, "Y")


            ' PANTOTHENIC ACID
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_PantothenicAcid
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "PantothenicAcid"
            ' Pantothenic acid's index is 9.
            cChemicalCompEnum.Vit_PantothenicAcid = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_PantothenicAcid, "Y")


            'PYRIDOXINE
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Pyridoxine
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Pyridoxine"
            ' Pyridoxine's index is 10.
            cChemicalCompEnum.Vit_Pyridoxine = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Pyridoxine, "Y")


            ' FOLIC ACID
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_FolicAcid
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "FolicAcid"
            ' Folic acid's index is 11.
            cChemicalCompEnum.Vit_FolicAcid = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_FolicAcid, "Y")


            ' VITAMIN B12 ADDED ON 18-May-2012
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Vit_B12
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Vit_B12"
            ' Vitamin B12's index is 12. Each index is the count at the moment of adding, so
            ' inserting a new block anywhere but the end renumbers every entry after it. Any code
            ' reading cChemicalCompEnum then sees the new positions.
            cChemicalCompEnum.Vit_Vit_B12 = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Vit_B12, "Y")


            ' MENADIONE
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Menadione
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = True
            oChemCompDetailsAny.ComponentNameFormDB = "Menadione"
            ' Menadione's index is 13. It is the last entry explicitly marked for the report.
            cChemicalCompEnum.Vit_Menadione = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Menadione, "Y")


            ' ORGANIC CHROMIUM
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Chromium
            oChemCompDetailsAny.ComponentMetricUnit = "(%Chromium)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Chromium)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            ' From organic chromium onward, every block sets IncludeInReport to False. That leaves
            ' 14 entries marked True and 10 marked False, counting vitamin E's carried-over True.
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Chromium"
            ' Organic chromium's index is 14.
            cChemicalCompEnum.Vit_Organic_Chromium = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Chromium, "Y")


            ' ORGANIC ZINC
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Zinc
            ' The organic mineral entries label both units with their element, here "(%Zn)",
            ' identical for metric and English.
            oChemCompDetailsAny.ComponentMetricUnit = "(%Zn)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Zn)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Zinc"
            cChemicalCompEnum.Vit_Organic_Zinc = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Zinc, "Y")


            ' ORGANIC COPPER
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Copper
            oChemCompDetailsAny.ComponentMetricUnit = "(%Cu)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Cu)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Copper"
            ' Organic copper's index is 16.
            cChemicalCompEnum.Vit_Organic_Copper = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Copper, "Y")


            ' ORGANIC MANGANESE
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Manganese
            oChemCompDetailsAny.ComponentMetricUnit = "(%Mn)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Mn)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Manganese"
            ' Organic manganese's index is 17.
            cChemicalCompEnum.Vit_Organic_Manganese = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Manganese, "Y")


            ' ORGANIC SELENIUM
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Selenium
            oChemCompDetailsAny.ComponentMetricUnit = "(%Se)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Se)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            ' Here the index is stored before IncludeInReport and the key are set, unlike the
            ' other blocks. The result is unchanged, since only the Count read before Add matters:
            ' 18.
            cChemicalCompEnum.Vit_Organic_Selenium = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Selenium"
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Selenium, "Y")


            ' ORGANIC COBALT
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Organic_Cobalt
            oChemCompDetailsAny.ComponentMetricUnit = "(%Co)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Co)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Org_Cobalt"
            ' Organic cobalt's index is 19.
            cChemicalCompEnum.Vit_Organic_Cobalt = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Organic_Cobalt, "Y")

            'Carotene
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Carotene
            oChemCompDetailsAny.ComponentMetricUnit = "(ppm)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(ppm)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Carotene"
            ' Carotene's index is 20.
            cChemicalCompEnum.Vit_Carotene = colChemicalComponentsToFillUp.Count
            ' In this block MaxLimit is assigned before ShowOnInterface. That is harmless, because
            ' GetMaxLimit depends only on the key set just above.
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            oChemCompDetailsAny.ShowOnInterface = True
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Carotene, "Y")

            ' BEta Carotene
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Beta_Carotene
            ' Beta carotene is measured in "(%DM)", while the preceding carotene entry uses
            ' "(ppm)". Each block carries its own unit strings.
            oChemCompDetailsAny.ComponentMetricUnit = "(%DM)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%DM)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Beta_Carotene"
            ' Beta carotene's index is 21.
            cChemicalCompEnum.Vit_Beta_Carotene = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Beta_Carotene, "Y")


            'THIAMINE
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Thiamine
            oChemCompDetailsAny.ComponentMetricUnit = "(%DM)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%DM)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Thiamine"
            ' Thiamine's index is 22.
            cChemicalCompEnum.Vit_Thiamine = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Thiamine, "Y")

            'Natural  VIT E
            oChemCompDetailsAny.ComponentName = cConstantsChemcalComponents.Vit_Natural_Vit_E
            oChemCompDetailsAny.ComponentMetricUnit = "(%Vit E)"
            oChemCompDetailsAny.ComponentEnglishUnit = "(%Vit E)"
            oChemCompDetailsAny.GroupID = sGroupVitID
            oChemCompDetailsAny.IncludeInReport = False
            oChemCompDetailsAny.ComponentNameFormDB = "Natural_Vit_E"
            ' Natural vitamin E is the last entry, at index 23, which leaves the collection with
            ' 24 entries.
            cChemicalCompEnum.Vit_Natural_Vit_E = colChemicalComponentsToFillUp.Count
            oChemCompDetailsAny.ShowOnInterface = True
            oChemCompDetailsAny.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemCompDetailsAny.ComponentNameFormDB)
            colChemicalComponentsToFillUp.Add(oChemCompDetailsAny)
            AddRowIntoDatatable(cConstantsChemcalComponents.Vit_Natural_Vit_E, "Y")


            ' This line is reached only if all 24 entries were added without an exception, so the
            ' flag marks a complete build of this group.
            mbChemCompDetails_Vit = True

        Catch ex As Exception
            ' On failure the partly filled collection is dropped, and the function returns
            ' Nothing. Index fields and table rows already set before the failure are not undone.
            colChemicalComponentsToFillUp = Nothing
            ' The exception is caught here and passed to moException.HandleException. Unless that
            ' handler throws, the caller sees only a Nothing result and must check for it.
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name sets its return value. Doing it in Finally makes one
            ' assignment serve both the success path and the failure path.
            AddChemicalComponentsToVitGroup = colChemicalComponentsToFillUp
        End Try

    End Function '' AddChemicalComponentsToVitGroup


End Class
