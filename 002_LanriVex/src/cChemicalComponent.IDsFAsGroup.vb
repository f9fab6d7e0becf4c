' Builds the fixed list of component descriptors for one component group and returns it to the
' caller. Each entry fills the same shared detail variable, then records the entry's zero-based
' position in a matching field of cChemicalCompEnum, then looks up its maximum limit by database
' column name, then adds it to the local collection. A row is also added to a data table through
' AddRowIntoDatatable. A shared flag is set only after every entry has been added, and the result
' is handed back from the Finally block, so a failure yields Nothing instead of a partial list.
Option Strict Off
Option Explicit On
Imports System.Collections.ObjectModel
Imports PriroZo

Partial Public Class cChemicalComponent



#Region "Adding chem. components in chem. components list "


    ''' <summary>
    ''' Returns 18 entries in a fixed order, FAT first and Adj_Factor last, all under one group
    ''' heading. The positions written into cChemicalCompEnum depend on this order, so inserting,
    ''' removing or reordering a block shifts every later index. Any code that reads the collection
    ''' by those indices must then agree with the new order.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToIDs_FAsGroup() As Collection(Of ChemicalComponentDetails)
        ' One variable is reused for every entry, so each block below sets all nine fields again.
        ' A field skipped in a new block would keep the value left by the previous entry.
        Dim moChemComp As ChemicalComponentDetails
        Dim lsHeadingText As String
        ' Starts as Nothing so that the Finally assignment returns Nothing if the collection is
        ' never created or the Catch clears it.
        Dim mocIDChemComponentsDetails As Collection(Of cChemicalComponent.ChemicalComponentDetails) = Nothing
        Try
            ' This single heading string becomes the GroupID of every entry, which puts all 18
            ' entries in one group.
            lsHeadingText = GetLangString(CStr(37))
            mocIDChemComponentsDetails = New Collection(Of cChemicalComponent.ChemicalComponentDetails)
            ' Every entry follows the same pattern. Display name and units come first, then group
            ' and flags, then the database column name, then the index capture, the max-limit
            ' lookup and the Add, and finally the data-table row.
            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_FAT
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "Fat_ID"
            ' Count is read before Add, so it equals the index this entry will take in the
            ' collection. FAT is added to an empty collection and gets 0, C12_0 gets 1, and so on
            ' up to Adj_Factor, which gets 17.
            cChemicalCompEnum.IDFA_FAT = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            ' The limit lookup is keyed by ComponentNameFormDB, so that field must already hold
            ' this entry's column name. If it did not, the limit of the previous entry's column
            ' would be used.
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            ' The flag passed here matches ShowOnInterface in each block. Entries shown on the
            ' interface pass "Y", and the one hidden entry, Ash, passes "N".
            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_FAT, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C12_0
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C12_0_ID"
            cChemicalCompEnum.IDFA_C12_0 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C12_0, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C14_0
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C14_0_ID"
            cChemicalCompEnum.IDFA_C14_0 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C14_0, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C16_0
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C16_0_ID"
            cChemicalCompEnum.IDFA_C16_0 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C16_0, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C16_1
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C16_1_ID"
            cChemicalCompEnum.IDFA_C16_1 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C16_1, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_0
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_0_ID"
            cChemicalCompEnum.IDFA_C18_0 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_0, "Y")

            ' The trans and cis forms are kept as two separate entries, each with its own column
            ' and its own index field.
            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_1_Trans
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_1_Trans_ID"
            cChemicalCompEnum.IDFA_C18_1_Trans = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_1_Trans, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_1_Cis
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_1_Cis_ID"
            cChemicalCompEnum.IDFA_C18_1_Cis = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_1_Cis, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_2
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_2_ID"
            cChemicalCompEnum.IDFA_C18_2 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_2, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_3
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_3_ID"
            cChemicalCompEnum.IDFA_C18_3 = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_3, "Y")

            ' Unlike the earlier blocks, this constant and its index field carry an _ID suffix,
            ' and so do the DHA, EPA, DPA and OtherLipid blocks that follow. The column name still
            ' follows the same pattern as before.
            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_C18_4_ID
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "C18_4_ID"
            cChemicalCompEnum.IDFA_C18_4_ID = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_C18_4_ID, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_DHA_ID
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "DHA_ID"
            cChemicalCompEnum.IDFA_DHA_ID = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_DHA_ID, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_EPA_ID
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "EPA_ID"
            cChemicalCompEnum.IDFA_EPA_ID = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_EPA_ID, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_DPA_ID
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "DPA_ID"
            cChemicalCompEnum.IDFA_DPA_ID = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_DPA_ID, "Y")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_OtherLipid_ID
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "OtherLipid_ID"
            cChemicalCompEnum.IDFA_OtherLipid_ID = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_OtherLipid_ID, "Y")

            ' Ash sits at index 15 but is the only entry with ShowOnInterface False. It still gets
            ' an index, a max limit and a data-table row, with the flag "N".
            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_Ash
            moChemComp.ComponentMetricUnit = "(%DM)"
            moChemComp.ComponentEnglishUnit = "(%DM)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "Ash_ID"
            cChemicalCompEnum.IDFA_Ash = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = False
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_Ash, "N")

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_Lipolysis_Rate
            ' This is the only entry measured per hour instead of as a percentage of dry matter.
            moChemComp.ComponentMetricUnit = "(%hr)"
            moChemComp.ComponentEnglishUnit = "(%hr)"
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "LipolysisRate"
            cChemicalCompEnum.IDFA_Lipolysis_Rate = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            ' The row is added before the Add here, while every other block adds it after. The
            ' index was already taken from Count above, so the value 16 does not depend on this
            ' order.
            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_Lipolysis_Rate, "Y")
            mocIDChemComponentsDetails.Add(moChemComp)

            moChemComp.ComponentName = cConstantsChemcalComponents.IDFA_Adj_Factor
            ' The adjustment factor has no unit, so both unit strings are empty.
            moChemComp.ComponentMetricUnit = ""
            moChemComp.ComponentEnglishUnit = ""
            moChemComp.GroupID = lsHeadingText
            moChemComp.IncludeInReport = False
            moChemComp.ComponentNameFormDB = "AdjFactor"
            ' This is the last entry. Its index is 17, which makes the collection's final Count
            ' 18.
            cChemicalCompEnum.IDFA_Adj_Factor = mocIDChemComponentsDetails.Count
            moChemComp.ShowOnInterface = True
            moChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(moChemComp.ComponentNameFormDB)
            mocIDChemComponentsDetails.Add(moChemComp)

            AddRowIntoDatatable(cConstantsChemcalComponents.IDFA_Adj_Factor, "Y")

            ' This line is reached only when all 18 entries were added without an exception. If
            ' any exception occurs, the flag keeps whatever value it had before.
            mbChemCompDetails_IDs_FAs = True
        Catch ex As Exception
            ' The list is discarded on any exception, so the caller never receives a partial list.
            ' Index fields and data-table rows that were already written before the failure are
            ' not undone.
            mocIDChemComponentsDetails = Nothing
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name in Finally sets the return value on both the normal
            ' path and the exception path. On success it is the full collection, and after an
            ' error it is Nothing.
            AddChemicalComponentsToIDs_FAsGroup = mocIDChemComponentsDetails
        End Try
    End Function

#End Region

End Class
