Imports System.Collections.ObjectModel

Partial Public Class cChemicalComponent


#Region " Additives "
    ''' <summary>
    ''' This function sets up Chemical Components for Additives group
    ''' This function also sets number for each Chemical Component in additives group 
    ''' These numbers are used to access the index values of collections for different properties
    ''' </summary>
    ''' <returns>A collection of the components in the additives group</returns>
    Private Shared Function AddChemicalComponentsToAdditivesGroup() As Collection(Of ChemicalComponentDetails)
        ' One instance is refilled in every block below. Each block sets the same eight fields, so
        ' a field added later must be set in every block, or the previous additive's value carries
        ' over.
        Dim oChemComp As New ChemicalComponentDetails
        ' Starts as Nothing so the value returned from Finally is Nothing if the failure comes
        ' before the collection is created.
        Dim oChemCollectionAdd As Collection(Of ChemicalComponentDetails) = Nothing
        ' Any exception from GetLangString, GetMaxLimit, AddRowIntoDatatable or Add jumps straight
        ' to Catch. The additives after the failing block are then never set up, and their
        ' cChemicalCompEnum fields keep whatever values they held before this call.
        Try
            ' Read once and reused by all 33 blocks below, so every additive ends up with the same
            ' GroupID string for the current language.
            Dim sName As String
            ' Every component here gets this language-dependent text as its GroupID, so the group
            ' label follows the current language rather than a fixed key.
            sName = mGlobal.GetLangString(CStr(38)) '"Additives"
            ' Created only after the language lookup returns, and new on every call. Count
            ' therefore starts at 0 each time, and the indices assigned below come out the same on
            ' every run as long as the block order is unchanged.
            oChemCollectionAdd = New Collection(Of ChemicalComponentDetails)
            'Monensin
            With oChemComp
                ' The same constant is passed to AddRowIntoDatatable after the With block. The
                ' collection entry and its datatable row share one name, so changing the constant
                ' here without changing that call would give them different names.
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Monensin
                ' Seventeen of the 33 additives use ppm for both the metric and the English label,
                ' so no per-mass wording is needed for them.
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                ' IncludeInReport is True for the first fourteen additives, Monensin at index 0
                ' through Flavor at index 13.
                .IncludeInReport = True
                .GroupID = sName
                ' This key is a literal string set separately from the ComponentName constant, so
                ' the two names can differ. GetMaxLimit below reads this key, not ComponentName.
                .ComponentNameFormDB = "Monensin"
                ' The index is read from Count before Add, so it equals the zero-based position
                ' the item is about to take: Monensin gets 0, Lasalocid 1, Decoquinate 2. Reading
                ' it after Add would shift every index by one. Moving or inserting a block
                ' renumbers every additive after it.
                cChemicalCompEnum.ADDITIVES_Monensin = oChemCollectionAdd.Count
                ' ShowOnInterface is True for every additive in this group except Pigment.
                .ShowOnInterface = True
                ' GetMaxLimit is keyed by ComponentNameFormDB, so that field must already hold
                ' this additive's key. Otherwise the limit of the previous additive's key is used.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                ' Add appends at the end, which is why the Count read a few lines up is the
                ' entry's actual position in the returned collection.
                oChemCollectionAdd.Add(oChemComp)
            End With
            ' The row is added after the collection entry, using the same constant as
            ' ComponentName. The "Y" flag matches ShowOnInterface = True above.
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Monensin, "Y")

            'Lasalocid
            With oChemComp
                ' The With block starts on the same oChemComp that still holds Monensin's values,
                ' so every field below overwrites a Monensin value.
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Lasalocid
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Lasalocid"
                ' Only Monensin is in the collection at this point, so Count is 1 and Lasalocid
                ' gets index 1.
                cChemicalCompEnum.ADDITIVES_Lasalocid = oChemCollectionAdd.Count
                .ShowOnInterface = True
                ' The key was set to "Lasalocid" three lines up, so the lookup uses Lasalocid's
                ' key and not the "Monensin" value left in the instance by the previous block.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                ' Add is the last step in the block that touches oChemComp, so every field this
                ' entry needs must be assigned before it.
                oChemCollectionAdd.Add(oChemComp)
            End With
            ' Passes "Y" because ShowOnInterface is True for Lasalocid, as it was for Monensin.
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Lasalocid, "Y")

            'Decoquinate
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Decoquinate
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Decoquinate"
                ' Two entries precede it, so Decoquinate gets index 2.
                cChemicalCompEnum.ADDITIVES_Decoquinate = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Decoquinate, "Y")

            'YEAST
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Yeast
                ' ppm and %DM read the same in both unit systems. This count is per mass, so the
                ' metric label is per kg and the English label is per lb.
                .ComponentMetricUnit = "(10^6 cfu/kg)"
                ' The metric label is per kg and the English label is per lb, so code that reads
                ' the label must pick the one for the active unit system.
                .ComponentEnglishUnit = "(10^6 cfu/lb)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Yeast"
                ' Index 3. The unit change in this block has no effect on numbering, which depends
                ' only on the position of the block.
                cChemicalCompEnum.ADDITIVES_Yeast = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Yeast, "Y")

            'Beta Agonist
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                ' The key uses an underscore, and GetMaxLimit receives exactly this spelling, so
                ' the limit lookup must use the same form.
                .ComponentNameFormDB = "Beta_Agonist"
                ' Index 4.
                cChemicalCompEnum.ADDITIVES_Beta_Agonist = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Beta_Agonist, "Y")

            'Virginiamycin
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Virginiamycin"
                ' Index 5.
                cChemicalCompEnum.ADDITIVES_Virginiamycin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Virginiamycin, "Y")

            'Aureomycin
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Aureomycin
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Aureomycin"
                ' Index 6.
                cChemicalCompEnum.ADDITIVES_Aureomycin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Aureomycin, "Y")

            'Chlortetracycline
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Chlortetracycline"
                ' Index 7.
                cChemicalCompEnum.ADDITIVES_Chlortetracycline = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Chlortetracycline, "Y")

            'Oxytetracycline

            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Oxytetracycline"
                ' Index 8.
                cChemicalCompEnum.ADDITIVES_Oxytetracycline = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Oxytetracycline, "Y")

            'Salinomycin 

            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Salinomycin
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Salinomycin"
                ' Index 9, the last single-digit index in the group.
                cChemicalCompEnum.ADDITIVES_Salinomycin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Salinomycin, "Y")

            'Bacitracin_zin 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Zinc_Bacitracin"
                ' Index 10.
                cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin, "Y")

            'Enzymes 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Enzymes
                ' Activity is per mass, so the labels differ: per kg metric, per lb English.
                .ComponentMetricUnit = "(act/kg)"
                .ComponentEnglishUnit = "(act/lb)"
                .IncludeInReport = True
                .GroupID = sName
                .ComponentNameFormDB = "Enzymes"
                ' Index 11.
                cChemicalCompEnum.ADDITIVES_Enzymes = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Enzymes, "Y")

            'Toxin_Binders 
            With oChemComp
                ' Toxin_Binders shares the activity-per-mass labels of Enzymes in both unit
                ' systems.
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                .ComponentMetricUnit = "(act/kg)"
                .ComponentEnglishUnit = "(act/lb)"
                ' GroupID is set before IncludeInReport here, the reverse of the blocks above.
                ' Neither assignment reads the other, so the order has no effect as long as both
                ' come before Add.
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Toxin_Binders"
                ' Index 12.
                cChemicalCompEnum.ADDITIVES_Toxin_Binders = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Toxin_Binders, "Y")

            'Flavor 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Flavor
                ' Flavor is the first of eight additives with the %DM label in both systems. The
                ' others are Pigment, Amprolium, Fenbendazole, Rabon, Rumatel, Clarifly and
                ' Altosid.
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Flavor"
                ' Index 13. Flavor closes the first run of additives with IncludeInReport True.
                cChemicalCompEnum.ADDITIVES_Flavor = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Flavor, "Y")

            'Pigment 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Pigment
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                ' Pigment is the only additive here that is both left out of the report and hidden
                ' from the interface.
                .IncludeInReport = False
                .ComponentNameFormDB = "Pigment"
                ' Index 14. Hidden additives still take a slot in the numbering, so dropping this
                ' block would move every later additive's index down by one.
                cChemicalCompEnum.ADDITIVES_Pigment = oChemCollectionAdd.Count
                ' The second of the two flags that are False only for Pigment.
                .ShowOnInterface = False
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                ' Pigment is still added to the returned collection. Only its report and interface
                ' flags differ from the other additives.
                oChemCollectionAdd.Add(oChemComp)
            End With
            ' "N" pairs with ShowOnInterface = False above. Every other additive is shown and
            ' passes "Y".
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Pigment, "N")

            'Amprolium 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Amprolium
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                ' From Amprolium through Altosid, additives are shown on the interface but
                ' IncludeInReport is False. IncludeInReport and ShowOnInterface are independent
                ' flags.
                .IncludeInReport = False
                .ComponentNameFormDB = "Amprolium"
                ' Index 15, the first of the thirteen additives, indices 15 through 27, that are
                ' shown but left out of the report.
                cChemicalCompEnum.ADDITIVES_Amprolium = oChemCollectionAdd.Count
                ' ShowOnInterface is True while IncludeInReport is False. The row call below
                ' follows ShowOnInterface and passes "Y".
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Amprolium, "Y")

            'BAMBERMYCIN 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Bambermycin
                ' Grams per mass, with per kg metric and per lb English labels, as for the other g
                ' units below.
                .ComponentMetricUnit = "(g/kg)"
                .ComponentEnglishUnit = "(g/lb)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Bambermycin"
                ' Index 16.
                cChemicalCompEnum.ADDITIVES_Bambermycin = oChemCollectionAdd.Count
                ' Here MaxLimit comes before ShowOnInterface. Only its placement after
                ' ComponentNameFormDB matters.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                ' Set after MaxLimit, unlike in the other blocks. Any order works as long as the
                ' field is assigned before Add on the next line.
                .ShowOnInterface = True
                oChemCollectionAdd.Add(oChemComp)
            End With
            ' "Y" again, because the row flag here follows ShowOnInterface, not IncludeInReport.
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Bambermycin, "Y")

            'FENBENDANZOLE 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Fenbendazole
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Fenbendazole"
                ' Index 17.
                cChemicalCompEnum.ADDITIVES_Fenbendazole = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Fenbendazole, "Y")

            'MGA 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_MGA
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "MGA"
                ' Index 18. MGA uses ppm, like the first group of additives, but it is still left
                ' out of the report.
                cChemicalCompEnum.ADDITIVES_MGA = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_MGA, "Y")

            'Neomycin_Base 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Neomycin_Base
                ' Grams-per-mass labels, as for Bambermycin. The metric label is written here with
                ' a capital K.
                .ComponentMetricUnit = "(g/Kg)"
                .ComponentEnglishUnit = "(g/lb)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Neomycin_Base"
                ' Index 19.
                cChemicalCompEnum.ADDITIVES_Neomycin_Base = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Neomycin_Base, "Y")

            'Rabon 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Rabon
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Rabon"
                ' Index 20.
                cChemicalCompEnum.ADDITIVES_Rabon = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Rabon, "Y")

            'Rumatel 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Rumatel
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Rumatel"
                ' Index 21.
                cChemicalCompEnum.ADDITIVES_Rumatel = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Rumatel, "Y")

            'Tylosin 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Tylosin
                .ComponentMetricUnit = "(g/Kg)"
                .ComponentEnglishUnit = "(g/lb)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Tylosin"
                ' Index 22.
                cChemicalCompEnum.ADDITIVES_Tylosin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Tylosin, "Y")

            'Tilmicosin 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Tilmicosin
                .ComponentMetricUnit = "(g/Kg)"
                .ComponentEnglishUnit = "(g/lb)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Tilmicosin"
                ' Index 23.
                cChemicalCompEnum.ADDITIVES_Tilmicosin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Tilmicosin, "Y")

            'EDDI 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_EDDI
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "EDDI"
                ' Index 24.
                cChemicalCompEnum.ADDITIVES_EDDI = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_EDDI, "Y")

            'Clarifly 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Clarifly
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Clarifly"
                ' Index 25.
                cChemicalCompEnum.ADDITIVES_Clarifly = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Clarifly, "Y")

            'Zilpaterol 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Zilpaterol
                .ComponentMetricUnit = "(g/Kg)"
                .ComponentEnglishUnit = "(g/lb)"
                .GroupID = sName
                .IncludeInReport = False
                .ComponentNameFormDB = "Zilpaterol"
                ' Index 26.
                cChemicalCompEnum.ADDITIVES_Zilpaterol = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Zilpaterol, "Y")

            'Altosid 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Altosid
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = sName
                ' Altosid is the last additive with IncludeInReport False in the run that began at
                ' Amprolium.
                .IncludeInReport = False
                .ComponentNameFormDB = "Altosid"
                ' Index 27.
                cChemicalCompEnum.ADDITIVES_Altosid = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Altosid, "Y")

            With oChemComp
                ' This block has no label comment above it. The ComponentName constant and the key
                ' "BMD" identify it.
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_BMD
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                ' BMD and the additives after it are included in the report again.
                .IncludeInReport = True
                .ComponentNameFormDB = "BMD"
                ' Index 28, the first of the final five report-included additives.
                cChemicalCompEnum.ADDITIVES_BMD = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_BMD, "Y")
            'Sulfa-metha-zine 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Sulfamethazine
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Sulfamethazine"
                ' Index 29.
                cChemicalCompEnum.ADDITIVES_Sulfamethazine = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Sulfamethazine, "Y")

            'Laidlomycin 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Laidlomycin
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Laidlomycin"
                ' Index 30.
                cChemicalCompEnum.ADDITIVES_Laidlomycin = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Laidlomycin, "Y")

            'Poloxalene 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Poloxalene
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Poloxalene"
                ' Index 31.
                cChemicalCompEnum.ADDITIVES_Poloxalene = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Poloxalene, "Y")

            'Ractopamine 
            With oChemComp
                .ComponentName = cConstantsChemcalComponents.ADDITIVES_Ractopamine
                .ComponentMetricUnit = "(ppm)"
                .ComponentEnglishUnit = "(ppm)"
                .GroupID = sName
                .IncludeInReport = True
                .ComponentNameFormDB = "Ractopamine"
                ' Index 32, the last one. After the Add below, the collection holds 33 entries,
                ' and Count reads 33.
                cChemicalCompEnum.ADDITIVES_Ractopamine = oChemCollectionAdd.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                oChemCollectionAdd.Add(oChemComp)
            End With
            ' The last datatable row. Only when this call returns normally does control reach the
            ' flag assignment that follows.
            AddRowIntoDatatable(cConstantsChemcalComponents.ADDITIVES_Ractopamine, "Y")
            ' Reached only when every block above ran without an exception.
            mbChemCompDetails_Additives = True
        Catch ex As Exception
            ' On failure the caller receives Nothing, not a partial collection. Indices and
            ' datatable rows already written for earlier additives stay in place.
            oChemCollectionAdd = Nothing
            ' No Throw follows in this method, so whether the failure goes beyond this point
            ' depends on moException.HandleException. mbChemCompDetails_Additives is not reset
            ' here and keeps its earlier value.
            moException.HandleException(ex)
        Finally
            ' The return value is assigned in Finally, so the success and failure paths both
            ' return through this one assignment.
            AddChemicalComponentsToAdditivesGroup = oChemCollectionAdd
        End Try
    End Function
#End Region
End Class
