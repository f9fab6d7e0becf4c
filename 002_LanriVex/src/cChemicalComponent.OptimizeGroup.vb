' Builds the list of sixty optimisation-limit entries that make up one component group and returns
' it as a Collection of ChemicalComponentDetails. The entries come in twelve runs of five: a
' default amount, a minimum, a maximum and two safe bounds. Each entry gets the same group ID, a
' database key, a max limit looked up from that key, and a flag for whether it shows on the
' interface. While it builds, the function writes each entry's zero-based position into a matching
' shared field of cChemicalCompEnum and passes the entry's display name to AddRowIntoDatatable, so
' the indices, the datatable calls and the list all follow one order. It sets
' mbChemCompDetails_Optimize only after every entry is added; on any exception the caller receives
' Nothing.
Option Strict Off

Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports System.Resources

Imports JALNENEXCommon
Imports JalnoVan
Imports JALNENEXChemicalAnalyses
Imports ConversionFactorV3

Partial Public Class cChemicalComponent

#Region "Methods"
    ''' <summary>
    ''' The function takes no arguments and works only through shared members, so every call
    ''' rebuilds the list from the start and rewrites every index field in cChemicalCompEnum. The
    ''' indices are zero-based list positions: the first entry, LDC Default, gets 0 and the last, GG
    ''' Safe Max, gets 59. Code that reads entries by those indices depends on the list keeping
    ''' exactly this order, so inserting, removing or reordering a block here shifts the index of
    ''' every entry after it.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToOptimizeGroup() As Collection(Of ChemicalComponentDetails)
        ' Declared without New, so it stays Nothing until the Try creates it. If the group-ID
        ' lookup throws first, the Finally still returns Nothing.
        Dim oChemicalComponentList As Collection(Of ChemicalComponentDetails)
        ' One working row is reused for every entry. Each block below sets the same seven fields
        ' (name, unit, group, report flag, DB key, max limit, visibility) before its Add, so none
        ' of those values carries over from one block into the next.
        Dim oChemicalComponentDetailsRow As New ChemicalComponentDetails

        ' One Try covers everything from the group-ID lookup to the last datatable call. A failure
        ' at any entry therefore abandons every entry after it and sends control to the Catch.
        Try
            Dim sGroupID As String
            ' The group ID is fetched once, from GetLangString with key 40, and then stamped on
            ' all sixty entries. All of them therefore share one group, and changing the key moves
            ' the whole set together.
            sGroupID = GetLangString(40)
            ' The collection is created inside the Try, after the group lookup. An exception from
            ' that lookup leaves the return value Nothing without ever building a list.
            oChemicalComponentList = New Collection(Of ChemicalComponentDetails)

            With oChemicalComponentList

                ' Add the Chemical Component into the Collection
                ' IncludeInReport = False

                'Optimize Supplements : LDC Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LDC_Default
                ' Entry 0, the first of the LDC run. Every entry in this function has an empty
                ' metric unit, so no unit text is attached to any of these sixty values.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                ' The same group ID from the single lookup above goes on every entry.
                oChemicalComponentDetailsRow.GroupID = sGroupID
                ' Every entry here has IncludeInReport False, so none of the sixty takes part in
                ' the statistical report named in the trailing comment.
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                ' The DB key is separate from the display name taken from
                ' cConstantsChemcalComponents. It must be assigned before the MaxLimit line,
                ' because GetMaxLimit is called with this key.
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LDC_DefaultAmt"
                ' Count is read before the Add, so the stored index equals the position this entry
                ' is about to take. The list is still empty here, so Optimize_LDC_Default becomes
                ' 0. Moving this assignment below the Add would shift every index up by one.
                cChemicalCompEnum.Optimize_LDC_Default = oChemicalComponentList.Count
                ' MaxLimit depends only on the DB key set two lines up. It is looked up fresh for
                ' each entry from cNutrientsMaxLimits.
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' All five LDC entries are shown on the interface. Only the safe bounds of the
                ' later runs are hidden.
                oChemicalComponentDetailsRow.ShowOnInterface = True
                ' Add appends at the end, which is what makes the index recorded just above match
                ' this entry's position.
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' The datatable call is made with the display name, not the DB key, and every call
                ' in this function passes the same "Y" flag.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LDC_Default, "Y")

                'Optimize Supplements : LDC Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LDC_Min
                ' Entry 1, LDC Min. The working row still holds the previous entry's values until
                ' each field below overwrites them.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                ' Bound entries use keys of the form prefix_Opt_Min, _Opt_Max, _Opt_SafeMax or
                ' _Opt_SafeMin. The default entry of each run uses prefix_DefaultAmt instead.
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LDC_Opt_Min"
                ' One entry has been added, so Count is 1 and Optimize_LDC_Min is stored as 1.
                cChemicalCompEnum.Optimize_LDC_Min = oChemicalComponentList.Count
                ' The lookup key here is "LDC_Opt_Min", so the limit is the one stored under that
                ' key, not under the display name.
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' The datatable calls follow the same sequence as the list, so the second call
                ' matches list position 1.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LDC_Min, "Y")


                'Optimize Supplements : LDC Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LDC_Max
                ' Entry 2, LDC Max, uses the same empty unit and shared group ID as the entries
                ' before it.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LDC_Opt_Max"
                ' Two entries precede this one, so Optimize_LDC_Max becomes 2.
                cChemicalCompEnum.Optimize_LDC_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' Registers LDC Max with the datatable right after it joins the list, in the same
                ' order as every other entry.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LDC_Max, "Y")

                'Optimize Supplements : LDC Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LDC_Safe_Max
                ' Entry 3. In the first six runs (LDC through DP) Safe Max comes before Safe Min.
                ' In the last six runs that order is swapped.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LDC_Opt_SafeMax"
                ' Count is 3 here, so Optimize_LDC_Safe_Max is 3, one below Optimize_LDC_Safe_Min.
                cChemicalCompEnum.Optimize_LDC_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' This safe bound stays visible. Safe bounds are hidden only from the LS run
                ' onward.
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' Registers LDC Safe Max with the datatable, using the same "Y" flag as every
                ' other entry.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LDC_Safe_Max, "Y")

                'Optimize Supplements : LDC Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LDC_Safe_Min
                ' Entry 4 closes the LDC run, so the run covers indices 0 to 4.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LDC_Opt_SafeMin"
                ' Count is 4, so Optimize_LDC_Safe_Min becomes 4.
                cChemicalCompEnum.Optimize_LDC_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' After this call the LDC run is complete, both in the list and in the datatable
                ' calls.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LDC_Safe_Min, "Y")

                'Optimize Supplements : LBC Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LBC_Default
                ' Entry 5 opens the LBC run. Each run starts at a multiple of five, because every
                ' run before it adds exactly five entries.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LBC_DefaultAmt"
                ' Five entries precede this one, so Optimize_LBC_Default is 5.
                cChemicalCompEnum.Optimize_LBC_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' Registers LBC Default with the datatable in the same order as the list.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LBC_Default, "Y")

                'Optimize Supplements : LBC Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LBC_Min
                ' Entry 6, LBC Min, follows the same seven-field pattern as the LDC entries.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LBC_Opt_Min"
                ' Count is 6, so Optimize_LBC_Min becomes 6.
                cChemicalCompEnum.Optimize_LBC_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LBC_Min, "Y")

                'Optimize Supplements : LBC Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LBC_Max
                ' Entry 7, LBC Max.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LBC_Opt_Max"
                ' Count is 7, so Optimize_LBC_Max becomes 7.
                cChemicalCompEnum.Optimize_LBC_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LBC_Max, "Y")

                'Optimize Supplements : LBC Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LBC_Safe_Max
                ' Entry 8. Here Safe Max still comes before Safe Min, as in the LDC run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LBC_Opt_SafeMax"
                ' Count is 8, so Optimize_LBC_Safe_Max becomes 8.
                cChemicalCompEnum.Optimize_LBC_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LBC_Safe_Max, "Y")

                'Optimize Supplements : LBC Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LBC_Safe_Min
                ' Entry 9 closes the LBC run, covering indices 5 to 9.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LBC_Opt_SafeMin"
                ' Count is 9, so Optimize_LBC_Safe_Min becomes 9.
                cChemicalCompEnum.Optimize_LBC_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LBC_Safe_Min, "Y")

                'Optimize Supplements : DC Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DC_Default
                ' Entry 10 opens the DC run at the third multiple of five.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DC_DefaultAmt"
                ' Ten entries precede this one, so Optimize_DC_Default is 10.
                cChemicalCompEnum.Optimize_DC_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' Registers DC Default with the datatable in list order.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DC_Default, "Y")


                'Optimize Supplements : DC Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DC_Min
                ' Entry 11, DC Min. The DB key "DC_Opt_Min" drives its max limit.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DC_Opt_Min"
                ' Count is 11, so Optimize_DC_Min becomes 11.
                cChemicalCompEnum.Optimize_DC_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DC_Min, "Y")

                'Optimize Supplements : DC Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DC_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DC_Opt_Max"
                ' Count is 12, so Optimize_DC_Max becomes 12.
                cChemicalCompEnum.Optimize_DC_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DC_Max, "Y")

                'Optimize Supplements : DC Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DC_Safe_Max
                ' Entry 13. Safe Max before Safe Min, matching the earlier runs.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DC_Opt_SafeMax"
                ' Count is 13, so Optimize_DC_Safe_Max becomes 13.
                cChemicalCompEnum.Optimize_DC_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DC_Safe_Max, "Y")

                'Optimize Supplements : DC Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DC_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DC_Opt_SafeMin"
                ' Count is 14, so Optimize_DC_Safe_Min becomes 14 and the DC run covers 10 to 14.
                cChemicalCompEnum.Optimize_DC_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DC_Safe_Min, "Y")

                'Optimize Supplements : RH Default

                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_RH_Default
                ' Entry 15 opens the RH run. As before, every field of the working row is
                ' reassigned before the Add.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "RH_DefaultAmt"
                ' Fifteen entries precede this one, so Optimize_RH_Default is 15.
                cChemicalCompEnum.Optimize_RH_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' Registers RH Default with the datatable; these calls keep the same sequence as
                ' the list.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_RH_Default, "Y")


                'Optimize Supplements : RH Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_RH_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "RH_Opt_Min"
                ' Count is 16, so Optimize_RH_Min becomes 16.
                cChemicalCompEnum.Optimize_RH_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_RH_Min, "Y")

                'Optimize Supplements : RH Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_RH_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "RH_Opt_Max"
                ' Count is 17, so Optimize_RH_Max becomes 17.
                cChemicalCompEnum.Optimize_RH_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_RH_Max, "Y")


                'Optimize Supplements : RH Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_RH_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "RH_Opt_SafeMax"
                ' Count is 18, so Optimize_RH_Safe_Max becomes 18.
                cChemicalCompEnum.Optimize_RH_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_RH_Safe_Max, "Y")

                'Optimize Supplements : RH Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_RH_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "RH_Opt_SafeMin"
                ' Count is 19, so Optimize_RH_Safe_Min becomes 19 and the RH run covers 15 to 19.
                cChemicalCompEnum.Optimize_RH_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_RH_Safe_Min, "Y")


                'Optimize Supplements : GF Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GF_Default
                ' Entry 20 opens the GF run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GF_DefaultAmt"
                ' Twenty entries precede this one, so Optimize_GF_Default is 20.
                cChemicalCompEnum.Optimize_GF_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GF_Default, "Y")

                'Optimize Supplements : GF Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GF_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GF_Opt_Min"
                ' Count is 21, so Optimize_GF_Min becomes 21.
                cChemicalCompEnum.Optimize_GF_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GF_Min, "Y")

                'Optimize Supplements : GF Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GF_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GF_Opt_Max"
                ' Count is 22, so Optimize_GF_Max becomes 22.
                cChemicalCompEnum.Optimize_GF_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GF_Max, "Y")

                'Optimize Supplements : GF Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GF_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GF_Opt_SafeMax"
                ' Count is 23, so Optimize_GF_Safe_Max becomes 23.
                cChemicalCompEnum.Optimize_GF_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GF_Safe_Max, "Y")

                'Optimize Supplements : GF Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GF_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GF_Opt_SafeMin"
                ' Count is 24, so Optimize_GF_Safe_Min becomes 24 and the GF run covers 20 to 24.
                cChemicalCompEnum.Optimize_GF_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GF_Safe_Min, "Y")

                'Optimize Supplements : DP Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DP_Default
                ' Entry 25 opens the DP run, the last run in which both safe bounds stay visible.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DP_DefaultAmt"
                ' Twenty-five entries precede this one, so Optimize_DP_Default is 25.
                cChemicalCompEnum.Optimize_DP_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DP_Default, "Y")


                'Optimize Supplements : DP Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DP_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DP_Opt_Min"
                ' Count is 26, so Optimize_DP_Min becomes 26.
                cChemicalCompEnum.Optimize_DP_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DP_Min, "Y")

                'Optimize Supplements : DP Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DP_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DP_Opt_Max"
                ' Count is 27, so Optimize_DP_Max becomes 27.
                cChemicalCompEnum.Optimize_DP_Max = oChemicalComponentList.Count
                ' Here the visibility flag is set before MaxLimit. The order of these two lines
                ' does not matter, because GetMaxLimit reads only the DB key, which is already
                ' set.
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DP_Max, "Y")

                'Optimize Supplements : DP Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DP_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DP_Opt_SafeMax"
                ' Count is 28, so Optimize_DP_Safe_Max becomes 28.
                cChemicalCompEnum.Optimize_DP_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DP_Safe_Max, "Y")

                'Optimize Supplements : DP Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DP_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DP_Opt_SafeMin"
                ' Count is 29, so Optimize_DP_Safe_Min becomes 29 and the DP run covers 25 to 29.
                cChemicalCompEnum.Optimize_DP_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DP_Safe_Min, "Y")

                'Optimize Supplements : LS Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LS_Default
                ' Entry 30 opens the LS run. From this run on, Safe Min is added before Safe Max
                ' and both safe bounds are hidden.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LS_DefaultAmt"
                ' Thirty entries precede this one, so Optimize_LS_Default is 30.
                cChemicalCompEnum.Optimize_LS_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LS_Default, "Y")

                'Optimize Supplements : LS Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LS_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LS_Opt_Min"
                ' Count is 31, so Optimize_LS_Min becomes 31.
                cChemicalCompEnum.Optimize_LS_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LS_Min, "Y")

                'Optimize Supplements : LS Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LS_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LS_Opt_Max"
                ' Count is 32, so Optimize_LS_Max becomes 32.
                cChemicalCompEnum.Optimize_LS_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LS_Max, "Y")


                'Optimize Supplements : LS Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LS_Safe_Min
                ' Entry 33. Safe Min now comes first, so its index is one below Safe Max, the
                ' reverse of the first six runs.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LS_Opt_SafeMin"
                ' Count is 33, so Optimize_LS_Safe_Min becomes 33.
                cChemicalCompEnum.Optimize_LS_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' The safe bounds of this run and of every run after it have ShowOnInterface
                ' False. Default, Min and Max stay visible.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                ' A hidden entry is still added to the list and still passed to the datatable
                ' call, so hiding it does not change any index.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LS_Safe_Min, "Y")

                'Optimize Supplements : LS Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LS_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LS_Opt_SafeMax"
                ' Count is 34, so Optimize_LS_Safe_Max becomes 34 and the LS run covers 30 to 34.
                cChemicalCompEnum.Optimize_LS_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden like LS Safe Min above.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LS_Safe_Max, "Y")

                'Optimize Supplements : DS Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DS_Default
                ' Entry 35 opens the DS run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DS_DefaultAmt"
                ' Thirty-five entries precede this one, so Optimize_DS_Default is 35.
                cChemicalCompEnum.Optimize_DS_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DS_Default, "Y")

                'Optimize Supplements : DS Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DS_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DS_Opt_Min"
                ' Visual Basic identifiers ignore case, so Optimize_Ds_Min names the same field as
                ' Optimize_DS_Min. It becomes 36.
                cChemicalCompEnum.Optimize_Ds_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DS_Min, "Y")

                'Optimize Supplements : DS Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DS_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DS_Opt_Max"
                ' Count is 37, so Optimize_DS_Max becomes 37.
                cChemicalCompEnum.Optimize_DS_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DS_Max, "Y")

                'Optimize Supplements : DS Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DS_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DS_Opt_SafeMin"
                ' Count is 38, so Optimize_DS_Safe_Min becomes 38, ahead of Safe Max as in the LS
                ' run.
                cChemicalCompEnum.Optimize_DS_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden from the interface, like every safe bound from the LS run onward.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DS_Safe_Min, "Y")

                'Optimize Supplements : DS Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DS_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DS_Opt_SafeMax"
                ' Count is 39, so Optimize_DS_Safe_Max becomes 39 and the DS run covers 35 to 39.
                cChemicalCompEnum.Optimize_DS_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DS_Safe_Max, "Y")

                'Optimize Supplements : GS Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GS_Default
                ' Entry 40 opens the GS run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GS_DefaultAmt"
                ' Forty entries precede this one, so Optimize_GS_Default is 40.
                cChemicalCompEnum.Optimize_GS_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GS_Default, "Y")

                'Optimize Supplements : GS Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GS_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GS_Opt_Min"
                ' Count is 41, so Optimize_GS_Min becomes 41.
                cChemicalCompEnum.Optimize_GS_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GS_Min, "Y")

                'Optimize Supplements : GS Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GS_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GS_Opt_Max"
                ' Count is 42, so Optimize_GS_Max becomes 42.
                cChemicalCompEnum.Optimize_GS_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GS_Max, "Y")

                'Optimize Supplements : GS Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GS_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GS_Opt_SafeMin"
                ' Count is 43, so Optimize_GS_Safe_Min becomes 43.
                cChemicalCompEnum.Optimize_GS_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden safe bound, which still occupies its list position.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GS_Safe_Min, "Y")

                'Optimize Supplements : GS Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GS_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GS_Opt_SafeMax"
                ' Count is 44, so Optimize_GS_Safe_Max becomes 44 and the GS run covers 40 to 44.
                cChemicalCompEnum.Optimize_GS_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GS_Safe_Max, "Y")

                'Optimize Supplements : LG Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LG_Default
                ' Entry 45 opens the LG run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LG_DefaultAmt"
                ' Forty-five entries precede this one, so Optimize_LG_Default is 45.
                cChemicalCompEnum.Optimize_LG_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LG_Default, "Y")

                'Optimize Supplements : LG Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LG_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LG_Opt_Min"
                ' Count is 46, so Optimize_LG_Min becomes 46.
                cChemicalCompEnum.Optimize_LG_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LG_Min, "Y")

                'Optimize Supplements : LG Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LG_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LG_Opt_Max"
                ' Count is 47, so Optimize_LG_Max becomes 47.
                cChemicalCompEnum.Optimize_LG_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LG_Max, "Y")

                'Optimize Supplements : LG Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LG_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LG_Opt_SafeMin"
                ' Count is 48, so Optimize_LG_Safe_Min becomes 48.
                cChemicalCompEnum.Optimize_LG_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden, matching the other late-run safe bounds.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LG_Safe_Min, "Y")

                'Optimize Supplements : LG Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_LG_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "LG_Opt_SafeMax"
                ' Count is 49, so Optimize_LG_Safe_Max becomes 49 and the LG run covers 45 to 49.
                cChemicalCompEnum.Optimize_LG_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_LG_Safe_Max, "Y")

                'Optimize Supplements : DG Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DG_Default
                ' Entry 50 opens the DG run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DG_DefaultAmt"
                ' Fifty entries precede this one, so Optimize_DG_Default is 50.
                cChemicalCompEnum.Optimize_DG_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DG_Default, "Y")

                'Optimize Supplements : DG Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DG_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DG_Opt_Min"
                ' Count is 51, so Optimize_DG_Min becomes 51.
                cChemicalCompEnum.Optimize_DG_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DG_Min, "Y")

                'Optimize Supplements : DG Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DG_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DG_Opt_Max"
                ' Count is 52, so Optimize_DG_Max becomes 52.
                cChemicalCompEnum.Optimize_DG_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DG_Max, "Y")


                'Optimize Supplements : DG Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DG_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DG_Opt_SafeMin"
                ' Count is 53, so Optimize_DG_Safe_Min becomes 53.
                cChemicalCompEnum.Optimize_DG_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden from the interface but kept in the list and sent to the datatable call.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DG_Safe_Min, "Y")


                'Optimize Supplements : DG Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_DG_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "DG_Opt_SafeMax"
                ' Count is 54, so Optimize_DG_Safe_Max becomes 54 and the DG run covers 50 to 54.
                cChemicalCompEnum.Optimize_DG_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_DG_Safe_Max, "Y")

                'Optimize Supplements : GG Default
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GG_Default
                ' Entry 55 opens GG, the last run.
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GG_DefaultAmt"
                ' Fifty-five entries precede this one, so Optimize_GG_Default is 55.
                cChemicalCompEnum.Optimize_GG_Default = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GG_Default, "Y")

                'Optimize Supplements : GG Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GG_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GG_Opt_Min"
                ' Count is 56, so Optimize_GG_Min becomes 56.
                cChemicalCompEnum.Optimize_GG_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GG_Min, "Y")

                'Optimize Supplements : GG Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GG_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GG_Opt_Max"
                ' Count is 57, so Optimize_GG_Max becomes 57.
                cChemicalCompEnum.Optimize_GG_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                oChemicalComponentDetailsRow.ShowOnInterface = True
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GG_Max, "Y")

                'Optimize Supplements : GG Safe Min
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GG_Safe_Min
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GG_Opt_SafeMin"
                ' Count is 58, so Optimize_GG_Safe_Min becomes 58.
                cChemicalCompEnum.Optimize_GG_Safe_Min = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' Hidden, like the other safe bounds from the LS run onward.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)

                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GG_Safe_Min, "Y")

                'Optimize Supplements : GG Safe Max
                oChemicalComponentDetailsRow.ComponentName = cConstantsChemcalComponents.Optimize_GG_Safe_Max
                oChemicalComponentDetailsRow.ComponentMetricUnit = ""
                oChemicalComponentDetailsRow.GroupID = sGroupID
                oChemicalComponentDetailsRow.IncludeInReport = False 'No Statistical report
                oChemicalComponentDetailsRow.ComponentNameFormDB = "GG_Opt_SafeMax"
                ' Count is 59, so Optimize_GG_Safe_Max becomes 59, the highest index. After the
                ' Add the list holds sixty entries.
                cChemicalCompEnum.Optimize_GG_Safe_Max = oChemicalComponentList.Count
                oChemicalComponentDetailsRow.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(oChemicalComponentDetailsRow.ComponentNameFormDB)
                ' The last entry added is hidden, so fewer than sixty entries are marked for the
                ' interface.
                oChemicalComponentDetailsRow.ShowOnInterface = False
                oChemicalComponentList.Add(oChemicalComponentDetailsRow)
                ' This is the sixtieth and last datatable call, made in the same position as the
                ' last list entry.
                AddRowIntoDatatable(cConstantsChemcalComponents.Optimize_GG_Safe_Max, "Y")


            End With

            ' The flag is set only when all sixty entries and datatable calls have completed. An
            ' exception at any entry skips this line, so the flag is never set for a partial
            ' build.
            mbChemCompDetails_Optimize = True

        Catch ex As System.Exception
            ' On failure the partly built list is dropped and the function returns Nothing. Index
            ' fields and datatable calls made before the failure are not rolled back.
            oChemicalComponentList = Nothing
            ' The exception goes to moException.HandleException. The Catch itself does not
            ' rethrow, so the Finally still runs and hands back Nothing.
            moException.HandleException(ex)
        Finally
            ' Runs on both paths and assigns through the function name. Success returns the full
            ' sixty-entry list; failure returns Nothing.
            AddChemicalComponentsToOptimizeGroup = oChemicalComponentList
        End Try

    End Function

#End Region

End Class
