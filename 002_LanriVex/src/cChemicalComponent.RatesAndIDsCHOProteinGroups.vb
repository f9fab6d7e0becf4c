' Builds two fixed, ordered lists of chemical-component descriptors as shared functions of the
' partial class cChemicalComponent: a rates group with 22 entries and a CHO and protein IDs group
' with 13 entries. Each function fills a new collection in a set order. Just before adding each
' entry, it stores the position that entry will take into the matching cChemicalCompEnum field, so
' those fields can later index the collection. Each entry also gets its upper limit from
' cNutrientsMaxLimits by its database name and is passed to AddRowIntoDatatable with "Y". When a
' list is complete, a shared flag (mbChemCompDetails_Rates or mbChemCompDetails_IDs_CHO_PRT) is
' set; on an exception the function returns Nothing and does not set the flag.
Imports System.Collections.ObjectModel

Partial Public Class cChemicalComponent

#Region " Rates Group "
    ''' <summary>
    ''' Returns the 22 rate entries in a fixed order, with positions 0 to 21. The order of the
    ''' blocks below is the contract: each block writes its own position into a cChemicalCompEnum
    ''' field, so inserting, removing or swapping a block renumbers every entry after it.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToRatesGroup() As Collection(Of ChemicalComponentDetails)

        ' One variable is refilled and added once per entry. Each block assigns all seven
        ' descriptor fields again before its Add, so a new block must set every one of them too.
        Dim oChemCompDetails As ChemicalComponentDetails = Nothing
        ' Preset to Nothing so that a failure before the collection is created still returns
        ' Nothing to the caller.
        AddChemicalComponentsToRatesGroup = Nothing
        Try

            Dim GroupName As String

            ' The group label is fetched once, from language string 35, and copied into GroupID
            ' for all 22 entries, so they all share one label.
            GroupName = GetLangString(35)

            ' A new collection is made on every call, so Count starts at 0 and the first entry
            ' gets position 0.
            AddChemicalComponentsToRatesGroup = New Collection(Of ChemicalComponentDetails)

            With oChemCompDetails

                ' First of eight carbohydrate rate entries (A1 to A4, B1 to B3 and C), at
                ' positions 0 to 7. Each has the same metric and English unit.
                .ComponentName = cConstantsChemcalComponents.Rates_CHO_A1_kd
                .ComponentMetricUnit = "(%/hr)[VFA]"
                .ComponentEnglishUnit = "(%/hr)[VFA]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A1_kd"
                ' Count is read before the Add, so the stored value equals the position the entry
                ' is about to take: here Count is 0, so Rates_CHO_A1_kd = 0 and the entry lands at
                ' index 0. Moving this line after the Add would shift every stored index up by
                ' one.
                cChemicalCompEnum.Rates_CHO_A1_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                ' GetMaxLimit is keyed by ComponentNameFormDB, so this line must follow the
                ' assignment of that field in the same block. Placed earlier, it would look up the
                ' previous entry's database name.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                ' Each entry is also passed to AddRowIntoDatatable with its component name and
                ' "Y". Rows added here are not undone if a later block throws.
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_A1_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_CHO_A2_kd
                .ComponentMetricUnit = "(%/hr)[Lactic]"
                .ComponentEnglishUnit = "(%/hr)[Lactic]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A2_kd"
                ' Count is now 1, so Rates_CHO_A2_kd = 1 and the entry takes index 1.
                cChemicalCompEnum.Rates_CHO_A2_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_A2_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_CHO_A3_kd
                .ComponentMetricUnit = "(%/hr)[OOA's]"
                .ComponentEnglishUnit = "(%/hr)[OOA's]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A3_kd"
                cChemicalCompEnum.Rates_CHO_A3_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_A3_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_CHO_A4_kd
                .ComponentMetricUnit = "(%/hr)[Sugar]"
                .ComponentEnglishUnit = "(%/hr)[Sugar]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A4_kd"
                ' Fourth entry: Count is 3, so Rates_CHO_A4_kd = 3.
                cChemicalCompEnum.Rates_CHO_A4_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_A4_kd, "Y")

                ' The B1 entry's database name is "Starchkd", not the CHO_x_kd pattern the others
                ' use. GetMaxLimit receives that string exactly as written, so renaming it changes
                ' which limit is found.
                .ComponentName = cConstantsChemcalComponents.Rates_CHO_B1_kd
                .ComponentMetricUnit = "(%/hr)[Starch]"
                .ComponentEnglishUnit = "(%/hr)[Starch]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Starchkd"
                ' Count is 4 here, so Rates_CHO_B1_kd = 4.
                cChemicalCompEnum.Rates_CHO_B1_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_B1_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_CHO_B2_kd
                .ComponentMetricUnit = "(%/hr)[Sol.Fiber]"
                .ComponentEnglishUnit = "(%/hr)[Sol.Fiber]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_B2_kd"
                cChemicalCompEnum.Rates_CHO_B2_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_B2_kd, "Y")

                ' The B3 entry's database name is "NDFkd", another exception to the CHO_x_kd
                ' pattern, used as the key for its limit lookup.
                .ComponentName = cConstantsChemcalComponents.Rates_CHO_B3_kd
                .ComponentMetricUnit = "(%/hr)[Avail.NDF]"
                .ComponentEnglishUnit = "(%/hr)[Avail.NDF]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFkd"
                cChemicalCompEnum.Rates_CHO_B3_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_B3_kd, "Y")

                ' Last carbohydrate rate. Count is 7, so Rates_CHO_C_kd = 7.
                .ComponentName = cConstantsChemcalComponents.Rates_CHO_C_kd
                .ComponentMetricUnit = "(%/hr)[Lignin*2.4]"
                .ComponentEnglishUnit = "(%/hr)[Lignin*2.4]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_C_kd"
                cChemicalCompEnum.Rates_CHO_C_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_CHO_C_kd, "Y")

                ' Protein rate entries start here and run A, B1, B2, B3 and C at positions 8 to
                ' 12. Their database names use the Prot_ prefix rather than PRT_.
                .ComponentName = cConstantsChemcalComponents.Rates_PRT_A_kd
                .ComponentMetricUnit = "(%/hr)[NPN]"
                .ComponentEnglishUnit = "(%/hr)[NPN]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_A_kd"
                ' Count is 8 after the eight carbohydrate entries, so Rates_PRT_A_kd = 8.
                cChemicalCompEnum.Rates_PRT_A_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_PRT_A_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_PRT_B1_kd
                .ComponentMetricUnit = "(%/hr)[Rapidly Deg.]"
                .ComponentEnglishUnit = "(%/hr)[Rapidly Deg.]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B1_kd"
                cChemicalCompEnum.Rates_PRT_B1_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_PRT_B1_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_PRT_B2_kd
                .ComponentMetricUnit = "(%/hr)[Moderately Deg.]"
                .ComponentEnglishUnit = "(%/hr)[Moderately Deg.]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B2_kd"
                cChemicalCompEnum.Rates_PRT_B2_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_PRT_B2_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_PRT_B3_kd
                .ComponentMetricUnit = "(%/hr)[Slowly Deg.]"
                .ComponentEnglishUnit = "(%/hr)[Slowly Deg.]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B3_kd"
                ' Count is 11, so Rates_PRT_B3_kd = 11.
                cChemicalCompEnum.Rates_PRT_B3_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_PRT_B3_kd, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_PRT_C_kd
                .ComponentMetricUnit = "(%/hr)[Unavailable]"
                .ComponentEnglishUnit = "(%/hr)[Unavailable]"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_C_kd"
                ' Last protein rate. Count is 12, so Rates_PRT_C_kd = 12.
                cChemicalCompEnum.Rates_PRT_C_kd = AddChemicalComponentsToRatesGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_PRT_C_kd, "Y")

                ' A true/false entry at position 13. It goes through the same index, limit lookup
                ' and datatable steps as the numeric entries.
                .ComponentName = cConstantsChemcalComponents.Rates_uNDF_For_CHO_C
                .ComponentMetricUnit = "True/False"
                .ComponentEnglishUnit = "True/False"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "uNDF_For_CHO_C"
                cChemicalCompEnum.Rates_uNDF_For_CHO_C = AddChemicalComponentsToRatesGroup.Count
                ' A limit is still looked up for this true/false entry, keyed by "uNDF_For_CHO_C".
                ' In this block and the ones after it, the limit is set before ShowOnInterface;
                ' the order of those two assignments does not affect either value.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True    'this is Checkbox so it donot have any unit
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_uNDF_For_CHO_C, "Y")

                ' Five digestibility entries follow at positions 14 to 18, all with unit
                ' "(%aNDFom)". Their database names take the form NDFDom_IV_<hours>hr for 12, 30,
                ' 72, 120 and 240 hours.
                .ComponentName = cConstantsChemcalComponents.Rates_dNDF_12HR
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFDom_IV_12hr"
                ' Count is 14, so Rates_dNDF_12HR = 14.
                cChemicalCompEnum.Rates_dNDF_12HR = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_dNDF_12HR, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_dNDF_30HR
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFDom_IV_30hr"
                cChemicalCompEnum.Rates_dNDF_30HR = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_dNDF_30HR, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_dNDF_72HR
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFDom_IV_72hr"
                cChemicalCompEnum.Rates_dNDF_72HR = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_dNDF_72HR, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_dNDF_120HR
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFDom_IV_120hr"
                cChemicalCompEnum.Rates_dNDF_120HR = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_dNDF_120HR, "Y")

                .ComponentName = cConstantsChemcalComponents.Rates_dNDF_240HR
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDFDom_IV_240hr"
                ' Last digestibility entry. Count is 18, so Rates_dNDF_240HR = 18.
                cChemicalCompEnum.Rates_dNDF_240HR = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_dNDF_240HR, "Y")

                ' Second true/false entry, at position 19, with database name "Use_UN_Ross".
                .ComponentName = cConstantsChemcalComponents.Rates_Use_UN_Ross
                .ComponentMetricUnit = "True/False"
                .ComponentEnglishUnit = "True/False"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Use_UN_Ross"
                cChemicalCompEnum.Rates_Use_UN_Ross = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True    'this is Checkbox so it donot have any unit
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_Use_UN_Ross, "Y")


                ' Position 20. Its unit is "(%N)" and its database name is the short "RUN".
                .ComponentName = cConstantsChemcalComponents.Rates_RUN_Ross
                .ComponentMetricUnit = "(%N)"
                .ComponentEnglishUnit = "(%N)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "RUN"
                ' Count is 20, so Rates_RUN_Ross = 20.
                cChemicalCompEnum.Rates_RUN_Ross = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_RUN_Ross, "Y")


                ' Final rate entry at position 21. Its unit is "(%CP)", unlike the "(%N)" of the
                ' entry before it, and its database name is "IUN_N".
                .ComponentName = cConstantsChemcalComponents.Rates_IUN_Ross
                .ComponentMetricUnit = "(%CP)"
                .ComponentEnglishUnit = "(%CP)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "IUN_N"
                ' Count is 21, so Rates_IUN_Ross = 21, the highest index in this group.
                cChemicalCompEnum.Rates_IUN_Ross = AddChemicalComponentsToRatesGroup.Count
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToRatesGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Rates_IUN_Ross, "Y")

            End With
            ' The flag is set only after all 22 entries and datatable rows have been added. An
            ' exception in any block skips this line.
            mbChemCompDetails_Rates = True

        Catch ex As Exception
            ' The partly filled collection is dropped, and the caller gets Nothing instead of a
            ' short list.
            AddChemicalComponentsToRatesGroup = Nothing
            ' The exception is passed to moException.HandleException and is not rethrown, so the
            ' caller must check for Nothing.
            moException.HandleException(ex)
        End Try

    End Function
#End Region

#Region " IDs Group CHO and PRT "
    ''' <summary>
    ''' Returns the 13 CHO and protein ID entries, all with unit "(%DM)", at positions 0 to 12. It
    ''' follows the same per-block order as the rates function: database name, then index, then
    ''' limit, then Add, then datatable row.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToIDs_CHO_PRTGroup() As Collection(Of ChemicalComponentDetails)

        ' The same single-variable pattern as the rates function: each block reassigns all seven
        ' fields before its Add.
        Dim oChemCompDetails As ChemicalComponentDetails = Nothing
        ' Preset to Nothing so an early failure returns Nothing.
        AddChemicalComponentsToIDs_CHO_PRTGroup = Nothing
        Try

            Dim GroupName As String
            ' The group label comes from language string 36 and is copied into GroupID for all 13
            ' entries.
            GroupName = GetLangString(36)

            ' A separate new collection, so positions restart at 0. IDS_CHO_A1_ID therefore holds
            ' the same number as Rates_CHO_A1_kd, but each value indexes only its own group's
            ' collection.
            AddChemicalComponentsToIDs_CHO_PRTGroup = New Collection(Of ChemicalComponentDetails)

            With oChemCompDetails

                ' First of eight carbohydrate ID entries, A1 to C, at positions 0 to 7.
                .ComponentName = cConstantsChemcalComponents.IDS_CHO_A1_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A1_ID"
                ' Count is 0 before the Add, so IDS_CHO_A1_ID = 0.
                cChemicalCompEnum.IDS_CHO_A1_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                ' As in the rates group, this lookup depends on ComponentNameFormDB having been
                ' set just above for this entry.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_A1_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_A2_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A2_ID"
                cChemicalCompEnum.IDS_CHO_A2_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_A2_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_A3_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A3_ID"
                cChemicalCompEnum.IDS_CHO_A3_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_A3_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_A4_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_A4_ID"
                cChemicalCompEnum.IDS_CHO_A4_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_A4_ID, "Y")

                ' Unlike the rates group's "Starchkd", the B1 ID entry uses the patterned database
                ' name "CHO_B1_ID" as its limit key.
                .ComponentName = cConstantsChemcalComponents.IDS_CHO_B1_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_B1_ID"
                ' Count is 4, so IDS_CHO_B1_ID = 4.
                cChemicalCompEnum.IDS_CHO_B1_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_B1_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_B2_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_B2_ID"
                cChemicalCompEnum.IDS_CHO_B2_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_B2_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_B3_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_B3_ID"
                cChemicalCompEnum.IDS_CHO_B3_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_B3_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_CHO_C_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "CHO_C_ID"
                ' Last carbohydrate ID. Count is 7, so IDS_CHO_C_ID = 7.
                cChemicalCompEnum.IDS_CHO_C_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_CHO_C_ID, "Y")


                ' Protein ID entries start here, A to C at positions 8 to 12, with Prot_ database
                ' names.
                .ComponentName = cConstantsChemcalComponents.IDS_PRT_A_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_A_ID"
                ' Count is 8, so IDS_PRT_A_ID = 8.
                cChemicalCompEnum.IDS_PRT_A_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_PRT_A_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_PRT_B1_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B1_ID"
                cChemicalCompEnum.IDS_PRT_B1_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_PRT_B1_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_PRT_B2_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B2_ID"
                cChemicalCompEnum.IDS_PRT_B2_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_PRT_B2_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_PRT_B3_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_B3_ID"
                ' Count is 11, so IDS_PRT_B3_ID = 11.
                cChemicalCompEnum.IDS_PRT_B3_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_PRT_B3_ID, "Y")

                .ComponentName = cConstantsChemcalComponents.IDS_PRT_C_ID
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = GroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "Prot_C_ID"
                ' Last entry in this group. Count is 12, so IDS_PRT_C_ID = 12.
                cChemicalCompEnum.IDS_PRT_C_ID = AddChemicalComponentsToIDs_CHO_PRTGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToIDs_CHO_PRTGroup.Add(oChemCompDetails)
                ' The final datatable row for this group. Like the earlier ones, it is not removed
                ' if the function later fails.
                AddRowIntoDatatable(cConstantsChemcalComponents.IDS_PRT_C_ID, "Y")
            End With
            ' Set only after all 13 entries are added. An exception in any block leaves it unset.
            mbChemCompDetails_IDs_CHO_PRT = True

        Catch ex As Exception
            ' Any partly built collection is discarded, and the caller gets Nothing.
            AddChemicalComponentsToIDs_CHO_PRTGroup = Nothing
            ' Handled here and not rethrown, so the caller sees only a Nothing result.
            moException.HandleException(ex)
        End Try

    End Function

#End Region

End Class
