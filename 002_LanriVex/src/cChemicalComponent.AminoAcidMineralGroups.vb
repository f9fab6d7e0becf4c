' Builds the fixed lists of chemical-component descriptors for the amino-acid group and the
' mineral group of cChemicalComponent. Each of the two shared functions fills one reused
' ChemicalComponentDetails variable field by field. It stores the entry's position in the list
' into the matching cChemicalCompEnum field, looks up the entry's upper limit from
' cNutrientsMaxLimits by its DB name, appends it to a new collection and then passes the component
' name to AddRowIntoDatatable. After the last entry each function raises its own shared flag; on
' any exception it reports through moException and returns Nothing instead of a list.
Imports System.Collections.ObjectModel

Partial Public Class cChemicalComponent
#Region "Declaration"
#End Region

#Region "Functions/Methods"

#Region "Amino Acids"
    ''' <summary>
    ''' Returns thirteen amino-acid entries in a fixed order, all in the group named by language
    ''' string 32. The order of the blocks matters: each block's cChemicalCompEnum field receives
    ''' its zero-based position, so Met gets 0, Lys 1 and so on up to Trp 9, then Leucine 10,
    ''' Isoleucine 11 and Valine 12. Inserting, removing or reordering a block shifts every later
    ''' index.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToAAGroup() As System.Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Dim sGroupID As String
        ' Reused for every entry, and every block here sets the same eight fields. A field that a
        ' block does not reassign keeps the value from the previous block, so any field later
        ' added to ChemicalComponentDetails must be set in each block.
        Dim uDetail As ChemicalComponentDetails
        Dim oDetailList As Collection(Of ChemicalComponentDetails)

        ' All entries are built inside one Try, so an exception in any single block abandons the
        ' whole list rather than skipping that entry.
        Try
            ' Read once and shared by all thirteen entries, so every amino-acid entry gets the
            ' identical GroupID string. A failure here goes to the Catch before any entry is
            ' built.
            sGroupID = GetLangString(32)   'Group - Amino Acid
            ' Created fresh on each call, so two calls produce two separate lists, while the
            ' cChemicalCompEnum indices and the flag are rewritten on each call.
            oDetailList = New Collection(Of ChemicalComponentDetails)

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_MET
            ' Metric and English units are the same "(%CP)" string for every amino-acid entry, so
            ' reading either unit field gives the same label for this group.
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            ' Count is read before Add, so it equals the index this entry is about to take. Here
            ' the list is empty, giving AA_MET = 0. Placed after Add, it would store 1, one past
            ' the entry's real position.
            cChemicalCompEnum.AA_MET = oDetailList.Count
            uDetail.ComponentNameFormDB = "Met_CP"
            ' Every amino-acid entry keeps IncludeInReport False; within this group only
            ' ShowOnInterface varies between entries.
            uDetail.IncludeInReport = False
            uDetail.ShowOnInterface = True
            ' GetMaxLimit is keyed by ComponentNameFormDB, so that field must already be assigned
            ' in the block, as "Met_CP" is above. If this lookup ran before that assignment, it
            ' would use the previous entry's DB name.
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            ' Runs after the entry is already in oDetailList. If this call throws, the Catch
            ' discards the list, but the index stored above and the effects of earlier
            ' AddRowIntoDatatable calls are not undone here.
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_MET, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_LYS
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Lys_CP"
            ' Met is already in the list, so Count is 1 and AA_LYS = 1. Within a block, assignment
            ' order is free except that this line must precede Add and ComponentNameFormDB must
            ' precede the MaxLimit lookup.
            cChemicalCompEnum.AA_LYS = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            ' Add appends at the end, which is what makes the Count read before it equal to the
            ' new entry's position.
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_LYS, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_ARG
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Arg_CP"
            ' Third entry, so Count is 2 and AA_ARG = 2.
            cChemicalCompEnum.AA_ARG = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_ARG, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_THR
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Thr_CP"
            cChemicalCompEnum.AA_THR = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_THR, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_LEU
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Leu_CP"
            cChemicalCompEnum.AA_LEU = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_LEU, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_ILE
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Ile_CP"
            ' Count is 5 here, giving AA_ILE = 5, distinct from the later AA_Isoleucine entry.
            cChemicalCompEnum.AA_ILE = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_ILE, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_VAL
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Val_CP"
            cChemicalCompEnum.AA_VAL = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_VAL, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_HIS
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "His_CP"
            cChemicalCompEnum.AA_HIS = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_HIS, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_PHE
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Phe_CP"
            cChemicalCompEnum.AA_PHE = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_PHE, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.AA_TRP
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Trp_CP"
            ' Trp is the tenth entry, so Count is 9 here. It is the last amino-acid entry with
            ' ShowOnInterface True.
            cChemicalCompEnum.AA_TRP = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_TRP, "Y")

            'Add Array
            uDetail.ComponentName = cConstantsChemcalComponents.AA_Leucine
            ' The three remaining entries use their own DB keys, "Leucine", "Isoleucine" and
            ' "Valine", separate from the earlier "Leu_CP", "Ile_CP" and "Val_CP". Each therefore
            ' gets its own index (10, 11, 12) and its own MaxLimit lookup, and all three set
            ' ShowOnInterface False.
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Leucine"
            cChemicalCompEnum.AA_Leucine = oDetailList.Count
            uDetail.ShowOnInterface = False
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_Leucine, "Y")

            ' No marker comment precedes this block, but it follows the same pattern; Count is 11
            ' here, giving AA_Isoleucine = 11.
            uDetail.ComponentName = cConstantsChemcalComponents.AA_Isoleucine
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Isoleucine"
            cChemicalCompEnum.AA_Isoleucine = oDetailList.Count
            uDetail.ShowOnInterface = False
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_Isoleucine, "Y")

            ' Last amino-acid entry; Count is 12 here, so a call with no exception returns 13
            ' items.
            uDetail.ComponentName = cConstantsChemcalComponents.AA_Valine
            uDetail.ComponentMetricUnit = "(%CP)"
            uDetail.ComponentEnglishUnit = "(%CP)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Valine"
            cChemicalCompEnum.AA_Valine = oDetailList.Count
            uDetail.ShowOnInterface = False
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.AA_Valine, "Y")

            'Need below flag for newly added Chemicals components so that it will be delete/insert in consideration is perform befora save.
            mbChemCompDetails_AA = True
        Catch ex As Exception
            ' On failure the caller gets Nothing rather than a partial list. Any cChemicalCompEnum
            ' fields assigned before the failure keep their new values, and mbChemCompDetails_AA
            ' is left unchanged because its assignment is skipped.
            oDetailList = Nothing
            moException.HandleException(ex)
        Finally
            ' Assigning the function name in Finally makes it the return value on both paths: the
            ' filled list on success, or Nothing after the Catch.
            AddChemicalComponentsToAAGroup = oDetailList
        End Try
    End Function
#End Region

#Region "Minerals"
    Private Shared Function AddChemicalComponentsToMinGroup() As System.Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Dim sGroupID As String
        Dim uDetail As ChemicalComponentDetails
        Dim oDetailList As Collection(Of ChemicalComponentDetails)

        Try
            ' Read once and shared by every mineral entry. Indices here count positions within
            ' this list only, so Mineral_Calcium and AA_MET both become 0.
            sGroupID = GetLangString(33)   'MIneral 
            oDetailList = New Collection(Of ChemicalComponentDetails)

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Calcium
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            ' IncludeInReport is True for the major and trace minerals, unlike every amino-acid
            ' entry.
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Ca"
            ' Count is 0 before the first Add, so Mineral_Calcium = 0; the following blocks take 1
            ' through 16 in order.
            cChemicalCompEnum.Mineral_Calcium = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Calcium, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Phosphorus
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "P"
            cChemicalCompEnum.Mineral_Phosphorus = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Phosphorus, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Magnesium
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Mg"
            cChemicalCompEnum.Mineral_Magnesium = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Magnesium, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Potassium
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "K"
            ' Fourth entry, so Count is 3 and Mineral_Potassium = 3.
            cChemicalCompEnum.Mineral_Potassium = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Potassium, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Sulfur
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "S"
            cChemicalCompEnum.Mineral_Sulfur = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Sulfur, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Sodium
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            ' Sodium is the sixth entry, so Count is 5. Here the index is stored before
            ' ComponentNameFormDB is set, which has no effect on it because only MaxLimit depends
            ' on that field.
            cChemicalCompEnum.Mineral_Sodium = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Na"
            ' "Na" was assigned just above, so the lookup uses this entry's key and not "S" left
            ' over from the sulfur block.
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Sodium, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Chlorine
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Cl"
            cChemicalCompEnum.Mineral_Chlorine = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Chlorine, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Iron
            ' First entry measured in (ppm) rather than (%DM); Count is 7 here, giving
            ' Mineral_Iron = 7.
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Fe"
            cChemicalCompEnum.Mineral_Iron = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Iron, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Zinc
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Zn"
            ' Count is 8 here, so Mineral_Zinc = 8.
            cChemicalCompEnum.Mineral_Zinc = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Zinc, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Copper
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Cu"
            cChemicalCompEnum.Mineral_Copper = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Copper, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Manganese
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Mn"
            cChemicalCompEnum.Mineral_Manganese = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Manganese, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Selenium
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Se"
            cChemicalCompEnum.Mineral_Selenium = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Selenium, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Cobolt
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            ' Count is 12 here, so Mineral_Cobolt = 12.
            cChemicalCompEnum.Mineral_Cobolt = oDetailList.Count
            uDetail.IncludeInReport = True
            uDetail.ComponentNameFormDB = "Co"
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Cobolt, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Iodine
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            uDetail.IncludeInReport = True
            cChemicalCompEnum.Mineral_Iodine = oDetailList.Count
            uDetail.ShowOnInterface = True
            uDetail.ComponentNameFormDB = "I"
            ' ComponentNameFormDB was set to "I" on the line above, so the limit is read for this
            ' entry rather than for "Co" from the previous block.
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Iodine, "Y")

            'Add Array
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_P_avail
            ' Uses the same (%DM) unit as the major minerals but is the first mineral entry with
            ' IncludeInReport False; Count is 14 here.
            uDetail.ComponentMetricUnit = "(%DM)"
            uDetail.ComponentEnglishUnit = "(%DM)"
            uDetail.GroupID = sGroupID
            cChemicalCompEnum.Mineral_P_avail = oDetailList.Count
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "P_avail"
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_P_avail, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Organic_Fe
            ' The only entry in either list whose unit is "(%Fe)"; it takes index 15.
            uDetail.ComponentMetricUnit = "(%Fe)"
            uDetail.ComponentEnglishUnit = "(%Fe)"
            uDetail.GroupID = sGroupID
            cChemicalCompEnum.Mineral_Organic_Fe = oDetailList.Count
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Organic_Fe"
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Organic_Fe, "Y")

            'Add Array-
            uDetail.ComponentName = cConstantsChemcalComponents.Mineral_Molybdenum
            ' Last mineral entry, index 16, so a successful call returns 17 items.
            uDetail.ComponentMetricUnit = "(ppm)"
            uDetail.ComponentEnglishUnit = "(ppm)"
            uDetail.GroupID = sGroupID
            cChemicalCompEnum.Mineral_Molybdenum = oDetailList.Count
            uDetail.IncludeInReport = False
            uDetail.ComponentNameFormDB = "Mo"
            uDetail.ShowOnInterface = True
            uDetail.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uDetail.ComponentNameFormDB)
            oDetailList.Add(uDetail)
            AddRowIntoDatatable(cConstantsChemcalComponents.Mineral_Molybdenum, "Y")

            'Need below flag for newly added Chemicals components-Mineral so that it will be delete/insert in consideration is perform befora save.
            mbGetChemCompDetails_Min = True

        Catch ex As Exception
            ' As in the amino-acid list, the caller gets Nothing. Mineral indices already stored
            ' stay set, and mbGetChemCompDetails_Min is not raised because its assignment is
            ' skipped.
            oDetailList = Nothing
            moException.HandleException(ex)
        Finally
            ' Returns the filled list on success or Nothing after the Catch, since the Finally
            ' assignment runs on both paths.
            AddChemicalComponentsToMinGroup = oDetailList
        End Try
    End Function
#End Region

#End Region

End Class
