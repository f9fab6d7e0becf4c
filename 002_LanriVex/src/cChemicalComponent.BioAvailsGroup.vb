' Builds the fixed list of bioavailability entries for the nutrient catalogue: one
' ChemicalComponentDetails per element, vitamin or DCAD input, all tagged with a single localized
' group label. Each block runs the same sequence. It fills the shared detail object, records the
' entry's future position in the matching cChemicalCompEnum field, looks up its MaxLimit by
' database name, appends it, then registers its name through AddRowIntoDatatable. Other code finds
' an entry in the returned collection through the positions written to cChemicalCompEnum, so the
' order of the blocks defines those indexes. On success the flag mbChemCompDetails_BioAvails is
' raised; on any exception the caller receives Nothing instead of a list.
Imports PriroZo.cGeneralUtils
Imports System.Collections.ObjectModel
Imports PriroZo

Partial Public Class cChemicalComponent

    ''' <summary>
    ''' Shared, so its effects land in state outside this method (cChemicalCompEnum fields, whatever
    ''' AddRowIntoDatatable writes to, and mbChemCompDetails_BioAvails) as well as in the returned
    ''' collection. Nineteen entries are produced, taking positions 0 through 18.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToBioAvailsGroup() As Collection(Of ChemicalComponentDetails)
        ' One detail object is filled and added for every entry. Any property a block does not set
        ' keeps the value left by the block before it. A property that must differ for some entry
        ' has to be set explicitly in every later block that needs a different value.
        Dim brdDet As New ChemicalComponentDetails
        ' Starts as Nothing so that, if the Try fails before or during construction, the Finally
        ' hands back Nothing.
        Dim brdDetails As Collection(Of ChemicalComponentDetails) = Nothing
        Try
            ' The same label is reused as GroupID for every entry, so all nineteen belong to one
            ' group. The argument is passed straight to GetLangString.
            Dim sGroup As String = GetLangString(39)
            brdDetails = New Collection(Of ChemicalComponentDetails)

            With brdDetails
                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_Ca
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.ComponentNameFormDB = "Ca_BioAvail"
                ' IncludeInReport is False in every block of this group, while ShowOnInterface
                ' varies.
                brdDet.IncludeInReport = False
                brdDet.ShowOnInterface = True
                ' Count is read before Add, so it equals the zero-based slot the entry is about to
                ' occupy: Ca gets 0, P gets 1, Mg gets 2. Moving this line after Add would shift
                ' every stored index up by one and make lookups by these fields hit the
                ' neighbouring entry.
                cChemicalCompEnum.BioAvails_Ca = .Count
                ' ComponentNameFormDB is the lookup key for this call, so it must be assigned
                ' earlier in the block. Every block here sets it before the GetMaxLimit line.
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                ' The second argument mirrors ShowOnInterface: "Y" for the visible entries and "N"
                ' for the two DCAD inputs at the end. Rows added here remain even if a later block
                ' throws.
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_Ca, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_P
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "P_BioAvail"
                cChemicalCompEnum.BioAvails_P = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_P, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_Mg
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Mg_BioAvail"
                cChemicalCompEnum.BioAvails_Mg = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_Mg, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_K
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "K_BioAvail"
                cChemicalCompEnum.BioAvails_K = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_K, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_S
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "S_BioAvail"
                cChemicalCompEnum.BioAvails_S = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_S, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_Na
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False

                brdDet.ComponentNameFormDB = "Na_BioAvail"
                cChemicalCompEnum.BioAvails_Na = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_Na, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_CL
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Cl_BioAvail"
                cChemicalCompEnum.BioAvails_CL = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_CL, "Y")
                'Not sure about below units
                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_FE
                ' Fe is the first of six entries (Fe, Zn, Cu, the Mn_BioAvail entry, Se and Co)
                ' labelled "(mg/mg)"; as in every block, the metric and English strings are
                ' identical. Fe lands at index 7, Zn at 8, Cu at 9.
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Fe_BioAvail"
                cChemicalCompEnum.BioAvails_FE = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_FE, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_ZN
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Zn_BioAvail"
                cChemicalCompEnum.BioAvails_ZN = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_ZN, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_CU
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.ComponentNameFormDB = "Cu_BioAvail"
                cChemicalCompEnum.BioAvails_CU = .Count
                brdDet.IncludeInReport = False
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_CU, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_ms
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Mn_BioAvail"
                ' The index for the entry whose database name is "Mn_BioAvail" is stored in
                ' BioAvails_mi, while its display name comes from BioAvails_ms. Code reading this
                ' slot must use BioAvails_mi; the value is 10.
                cChemicalCompEnum.BioAvails_mi = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_ms, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_SE
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Se_BioAvail"
                cChemicalCompEnum.BioAvails_SE = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_SE, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_CO
                brdDet.ComponentMetricUnit = "(mg/mg)"
                brdDet.ComponentEnglishUnit = "(mg/mg)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Co_BioAvail"
                cChemicalCompEnum.BioAvails_CO = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_CO, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_I
                ' Iodine returns to "(g/g)" after the mg/mg run and takes index 13, following Se
                ' at 11 and Co at 12.
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "I_BioAvail"
                cChemicalCompEnum.BioAvails_I = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_I, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_VIT_A
                ' The three vitamin entries use "(IU/IU)" for both unit systems and take indexes
                ' 14, 15 and 16.
                brdDet.ComponentMetricUnit = "(IU/IU)"
                brdDet.ComponentEnglishUnit = "(IU/IU)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "VitA_BioAvail"
                cChemicalCompEnum.BioAvails_VIT_A = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_VIT_A, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_VIT_D
                brdDet.ComponentMetricUnit = "(IU/IU)"
                brdDet.ComponentEnglishUnit = "(IU/IU)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "VitD_BioAvail"
                cChemicalCompEnum.BioAvails_VIT_D = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_VIT_D, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_VIT_E
                brdDet.ComponentMetricUnit = "(IU/IU)"
                brdDet.ComponentEnglishUnit = "(IU/IU)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "VitE_BioAvail"
                cChemicalCompEnum.BioAvails_VIT_E = .Count
                brdDet.ShowOnInterface = True
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_VIT_E, "Y")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Inputted_DCAD1"
                cChemicalCompEnum.BioAvails_INOUTTED_DCAD1 = .Count
                ' Both DCAD input entries are hidden from the interface and registered with "N".
                ' They are still appended to the collection and take indexes 17 and 18, so hiding
                ' them does not change any other entry's position.
                brdDet.ShowOnInterface = False
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1, "N")

                brdDet.ComponentName = cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2
                brdDet.ComponentMetricUnit = "(g/g)"
                brdDet.ComponentEnglishUnit = "(g/g)"
                brdDet.GroupID = sGroup
                brdDet.IncludeInReport = False
                brdDet.ComponentNameFormDB = "Inputted_DCAD2"
                cChemicalCompEnum.BioAvails_INOUTTED_DCAD2 = .Count
                brdDet.ShowOnInterface = False
                brdDet.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(brdDet.ComponentNameFormDB)
                .Add(brdDet)
                AddRowIntoDatatable(cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2, "N")
            End With
            ' Reached only after all nineteen blocks complete, so an exception in any block leaves
            ' this flag as it was.
            mbChemCompDetails_BioAvails = True
        Catch ex As Exception
            ' A partly built list is discarded rather than returned. Enum indexes and table rows
            ' written before the failure are not undone, so a retry writes them again.
            brdDetails = Nothing
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name inside Finally makes this the return value on both
            ' the success and failure paths.
            AddChemicalComponentsToBioAvailsGroup = brdDetails
        End Try
    End Function
End Class
