' Builds the list of mycotoxin components and provides lazy, cached getters for every component
' group. Each getter checks a shared flag. While the flag is False, the getter calls that group's
' builder and stores the result in a shared field. It then returns that field from its Finally
' block. The mycotoxin builder fills a new collection with eighteen entries. For each one it
' records the entry's position in cChemicalCompEnum, looks up its limit through
' cNutrientsMaxLimits and registers it with AddRowIntoDatatable. It sets its flag only after the
' last entry is added, so the indexes in cChemicalCompEnum are only assigned once the mycotoxin
' getter has run at least once.
Imports PriroZo
Imports System.Data.SqlClient
Partial Public Class cChemicalComponent

#Region "Data Structures"
    ''' <summary>
    ''' Describes one component: its group label, display name, units, report and interface
    ''' switches, database key and upper limit. It is a value type, so adding an instance to a
    ''' collection stores a copy of its current field values.
    ''' </summary>
    Public Structure ChemicalComponentDetails
        ''' <summary>
        ''' In the mycotoxin builder this holds the localized text from GetLangString(219), the same
        ''' for every entry.
        ''' </summary>
        Dim GroupID As String
        Dim ComponentName As String
        Dim ComponentMetricUnit As String
        Dim ComponentEnglishUnit As String
        Dim IncludeInReport As Boolean
        ''' <summary>
        ''' Key used to look up the component's limit through cNutrientsMaxLimits.GetMaxLimit. It
        ''' must be set before MaxLimit is derived from it.
        ''' </summary>
        Dim ComponentNameFormDB As String
        Dim ShowOnInterface As Boolean
        ''' <summary>
        ''' Filled from cNutrientsMaxLimits.GetMaxLimit(ComponentNameFormDB), not typed in by hand.
        ''' </summary>
        Dim MaxLimit As Double
    End Structure


#End Region

    'Chemical Composition Groups


    Private Shared Function AddChemicalComponentsToMycotoxinGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        ' One working structure is reused for all eighteen entries. Because the structure is a
        ' value type, each .Add keeps a separate copy, so changing the fields for the next entry
        ' does not alter entries already added. Every block overwrites all eight fields, so no
        ' value carries over from the previous component.
        Dim uChemCompDetails As New ChemicalComponentDetails
        ' Starts as Nothing so that, if the exception path discards the collection, the Finally
        ' block returns Nothing rather than a partly filled list.
        Dim LocalcChemicalCompDetails As Collections.ObjectModel.Collection(Of ChemicalComponentDetails) = Nothing
        Try
            ' The group label is fetched once and shared by every entry in this group.
            Dim moLang As String = GetLangString(219)

            ' A fresh, empty collection means .Count starts at 0, which the index assignments
            ' below rely on.
            LocalcChemicalCompDetails = New Collections.ObjectModel.Collection(Of ChemicalComponentDetails)

            With LocalcChemicalCompDetails
                'Addd string (Mycotoxin_Aflatoxin_B1). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1
                ' The four aflatoxins and vomitoxin are in ppb. Metric and English units are the
                ' same string for every mycotoxin, so no conversion applies.
                uChemCompDetails.ComponentMetricUnit = "(ppb)"
                uChemCompDetails.ComponentEnglishUnit = "(ppb)"
                uChemCompDetails.GroupID = moLang
                ' All eighteen mycotoxin entries have IncludeInReport False and ShowOnInterface
                ' True.
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "AFBb1"
                ' The index is read from .Count before .Add, so it equals the position the entry
                ' is about to take: Aflatoxin_B1 gets 0, B2 gets 1, G1 gets 2, and so on. Moving
                ' this assignment after .Add would shift every index up by one and point lookups
                ' at the following component.
                cChemicalCompEnum.Mycotoxin_Aflatoxin_B1 = .Count
                ' This depends on ComponentNameFormDB having been set just above. Reordering these
                ' lines would look up the previous component's key.
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                ' Each component is also registered through AddRowIntoDatatable with its display
                ' constant and "Y", in the same order as the collection.
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1, "Y")

                'Addd string (Mycotoxin_Aflatoxin_B2). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2
                uChemCompDetails.ComponentMetricUnit = "(ppb)"
                uChemCompDetails.ComponentEnglishUnit = "(ppb)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "AFBb2"
                cChemicalCompEnum.Mycotoxin_Aflatoxin_B2 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2, "Y")

                'Addd string (Mycotoxin_Aflatoxin_G1). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1
                uChemCompDetails.ComponentMetricUnit = "(ppb)"
                uChemCompDetails.ComponentEnglishUnit = "(ppb)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "AFBg1"
                cChemicalCompEnum.Mycotoxin_Aflatoxin_G1 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1, "Y")

                'Addd string (Mycotoxin_Aflatoxin_G2). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2
                uChemCompDetails.ComponentMetricUnit = "(ppb)"
                uChemCompDetails.ComponentEnglishUnit = "(ppb)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "AFBg2"
                cChemicalCompEnum.Mycotoxin_Aflatoxin_G2 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2, "Y")

                'Addd string (Mycotoxin_Vomitoxin). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Vomitoxin
                uChemCompDetails.ComponentMetricUnit = "(ppb)"
                uChemCompDetails.ComponentEnglishUnit = "(ppb)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Vomitoxin"
                ' Vomitoxin takes index 4, after the four aflatoxins at 0 to 3.
                cChemicalCompEnum.Mycotoxin_Vomitoxin = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Vomitoxin, "Y")

                'Addd string (Mycotoxin_DON_3_Acetyl). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl
                ' From the DON acetyl forms onward the unit switches to ppm. Mold, with its own
                ' unit, is the only exception.
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "DON_3Ac"
                ' Index 5. DON_15_Acetyl follows at 6 and Zearalenone at 7.
                cChemicalCompEnum.Mycotoxin_DON_3_Acetyl = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl, "Y")

                'Addd string (Mycotoxin_DON_15_Acetyl). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "DON_15Ac"
                cChemicalCompEnum.Mycotoxin_DON_15_Acetyl = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl, "Y")

                'Addd string (Mycotoxin_Zearalenone). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Zearalenone
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "ZEA"
                cChemicalCompEnum.Mycotoxin_Zearalenone = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Zearalenone, "Y")

                'Addd string (Mycotoxin_Ochratoxin). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Ochratoxin
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Ochratoxin"
                ' Ochratoxin takes index 8 and T2 takes 9.
                cChemicalCompEnum.Mycotoxin_Ochratoxin = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Ochratoxin, "Y")

                'Addd string (Mycotoxin_T2). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_T2
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "T2tox"
                cChemicalCompEnum.Mycotoxin_T2 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_T2, "Y")

                'Addd string (Mycotoxin_Fumonisin_B1). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Fumonisin_B1"
                ' The three fumonisins take indexes 10, 11 and 12.
                cChemicalCompEnum.Mycotoxin_Fumonisin_B1 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1, "Y")

                'Addd string (Mycotoxin_Fumonisin_B2). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Fumonisin_B2"
                ' This entry calls AddRowIntoDatatable before .Add, unlike its neighbours. Its
                ' index is still read before .Add, so it is 11 either way.
                cChemicalCompEnum.Mycotoxin_Fumonisin_B2 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2, "Y")
                .Add(uChemCompDetails)

                'Addd string (Mycotoxin_Fumonisin_B3). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Fumonisin_B3"
                cChemicalCompEnum.Mycotoxin_Fumonisin_B3 = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3, "Y")

                'Addd string (Mycotoxin_Mold). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Mold
                ' Mold is the only mycotoxin entry measured in colony-forming units per gram
                ' rather than ppb or ppm.
                uChemCompDetails.ComponentMetricUnit = "(cfu/g)"
                uChemCompDetails.ComponentEnglishUnit = "(cfu/g)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Mold"
                ' Index 13. Ergot, Slaframine and Patulin follow at 14, 15 and 16.
                cChemicalCompEnum.Mycotoxin_Mold = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Mold, "Y")

                'Addd string (Mycotoxin_Ergot). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Ergot
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Ergot"
                cChemicalCompEnum.Mycotoxin_Ergot = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Ergot, "Y")

                'Addd string (Mycotoxin_Slaframine). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Slaframine
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Slaframine"
                cChemicalCompEnum.Mycotoxin_Slaframine = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Slaframine, "Y")

                'Addd string (Mycotoxin_Patulin). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Patulin
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Patulin"
                cChemicalCompEnum.Mycotoxin_Patulin = .Count
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Patulin, "Y")

                'Addd string (Mycotoxin_Citrinin). Single in group ID(Mycotoxin)
                uChemCompDetails.ComponentName = cConstantsChemcalComponents.Mycotoxin_Citrinin
                uChemCompDetails.ComponentMetricUnit = "(ppm)"
                uChemCompDetails.ComponentEnglishUnit = "(ppm)"
                uChemCompDetails.GroupID = moLang
                uChemCompDetails.IncludeInReport = False
                uChemCompDetails.ComponentNameFormDB = "Citrinin"
                uChemCompDetails.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemCompDetails.ComponentNameFormDB)
                ' Here the index is set after the limit lookup but still before .Add, so Citrinin
                ' gets 17, the last position. The collection ends with eighteen entries.
                cChemicalCompEnum.Mycotoxin_Citrinin = .Count
                uChemCompDetails.ShowOnInterface = True
                .Add(uChemCompDetails)
                AddRowIntoDatatable(cConstantsChemcalComponents.Mycotoxin_Citrinin, "Y")
            End With
            ' The flag is set only after every entry has been added. If an exception occurs
            ' partway through, this line is skipped, the flag keeps its earlier value, and
            ' GetComponentsFromMycotoxinGroup will run the builder again on its next call.
            mbChemCompDetails_Mycotoxin = True
        Catch ex As Exception
            ' On failure the partly built collection is discarded, so callers get Nothing instead
            ' of a list whose indexes stop partway through.
            LocalcChemicalCompDetails = Nothing
            ' The exception is passed to moException and not rethrown, so callers must be prepared
            ' for a Nothing result.
            moException.HandleException(ex)
        Finally
            ' The return value is set in Finally, so both the normal and the exception path return
            ' through this single assignment.
            AddChemicalComponentsToMycotoxinGroup = LocalcChemicalCompDetails
        End Try
    End Function

    ''' <summary>
    ''' Returns the cached FAT group, building it on first use. Every getter below follows the same
    ''' pattern with its own flag, shared field and builder.
    ''' </summary>
    Private Shared Function GetComponentsFromFATGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            ' This early Nothing is always replaced in Finally by the shared field. If the group
            ' was never built, the field's own value is what is returned.
            GetComponentsFromFATGroup = Nothing
            ' The builder runs only while mbChemCompDetails_FAT is False. This getter never sets
            ' the flag itself; the builder is expected to set it, as the mycotoxin builder does.
            If Not mbChemCompDetails_FAT Then
                muaChemCompDetails_FAT = AddChemicalComponentsToFATGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The shared field is returned, not a copy. Every caller receives the same collection
            ' instance, so a change one caller makes is visible to all the others.
            GetComponentsFromFATGroup = muaChemCompDetails_FAT
        End Try
    End Function

    ''' <summary>
    ''' Same lazy pattern for the CHO group, keyed on mbChemCompDetails_CHO and cached in
    ''' muaChemCompDetails_CHO.
    ''' </summary>
    Private Shared Function GetComponentsFromCHOGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromCHOGroup = Nothing
            If Not mbChemCompDetails_CHO Then
                muaChemCompDetails_CHO = AddChemicalComponentsToCHOGroup()
            End If
        Catch ex As Exception
            ' Exceptions from the check or the builder are logged through moException, and the
            ' cached field is still returned below.
            moException.HandleException(ex)
        Finally
            GetComponentsFromCHOGroup = muaChemCompDetails_CHO
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the General group. Its builder runs only while mbChemCompDetails_General is
    ''' False.
    ''' </summary>
    Private Shared Function GetComponentsFromGeneralGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromGeneralGroup = Nothing
            If Not mbChemCompDetails_General Then
                muaChemCompDetails_General = AddChemicalComponentsToGeneralGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromGeneralGroup = muaChemCompDetails_General
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the protein group, backed by muaChemCompDetails_PRT and the
    ''' mbChemCompDetails_PRT flag.
    ''' </summary>
    Private Shared Function GetComponentsFromProtineGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromProtineGroup = Nothing
            If Not mbChemCompDetails_PRT Then
                muaChemCompDetails_PRT = AddChemicalComponentsToProtineGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromProtineGroup = muaChemCompDetails_PRT
        End Try
    End Function


    ''' <summary>
    ''' Lazy getter for the AA group. The first call builds it and later calls return the cached
    ''' muaChemCompDetails_AA.
    ''' </summary>
    Private Shared Function GetComponentsFromAAGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromAAGroup = Nothing
            If Not mbChemCompDetails_AA Then
                muaChemCompDetails_AA = AddChemicalComponentsToAAGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromAAGroup = muaChemCompDetails_AA
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the Min group. Unlike the others, it keys on a flag named
    ''' mbGetChemCompDetails_Min, so the Min builder must set that flag for caching to hold.
    ''' </summary>
    Private Shared Function GetComponentsFromMinGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromMinGroup = Nothing
            ' The empty Else does nothing: when the flag is set, the cached collection is returned
            ' unchanged from Finally.
            If Not mbGetChemCompDetails_Min Then
                muaChemCompDetails_Min = AddChemicalComponentsToMinGroup()
            Else
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromMinGroup = muaChemCompDetails_Min
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the Rates group, cached in muaChemCompDetails_Rates once
    ''' mbChemCompDetails_Rates is True.
    ''' </summary>
    Private Shared Function GetComponentsFromRatesGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromRatesGroup = Nothing
            If Not mbChemCompDetails_Rates Then
                muaChemCompDetails_Rates = AddChemicalComponentsToRatesGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromRatesGroup = muaChemCompDetails_Rates
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the additives group. The getter name says Additive but its builder is
    ''' AddChemicalComponentsToAdditivesGroup.
    ''' </summary>
    Private Shared Function GetComponentsFromAdditiveGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromAdditiveGroup = Nothing
            If Not mbChemCompDetails_Additives Then
                muaChemCompDetails_Additives = AddChemicalComponentsToAdditivesGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromAdditiveGroup = muaChemCompDetails_Additives
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the BioAvails group, using mbChemCompDetails_BioAvails and
    ''' muaChemCompDetails_BioAvails.
    ''' </summary>
    Private Shared Function GetComponentsFromBioAvailsGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromBioAvailsGroup = Nothing
            If Not mbChemCompDetails_BioAvails Then
                muaChemCompDetails_BioAvails = AddChemicalComponentsToBioAvailsGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromBioAvailsGroup = muaChemCompDetails_BioAvails
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the Optimize group, using mbChemCompDetails_Optimize and
    ''' muaChemCompDetails_Optimize.
    ''' </summary>
    Private Shared Function GetComponentsFromOptimizeGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromOptimizeGroup = Nothing
            If Not mbChemCompDetails_Optimize Then
                muaChemCompDetails_Optimize = AddChemicalComponentsToOptimizeGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromOptimizeGroup = muaChemCompDetails_Optimize
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the mycotoxin group built above. Its first call also fills the
    ''' cChemicalCompEnum mycotoxin indexes, so code that reads those indexes depends on this having
    ''' run.
    ''' </summary>
    Private Shared Function GetComponentsFromMycotoxinGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromMycotoxinGroup = Nothing
            ' If the builder failed earlier, the flag is still False and the builder runs again
            ' here. If it succeeded, it sets the flag, so it is not rebuilt.
            If Not mbChemCompDetails_Mycotoxin Then
                muaChemCompDetails_Mycotoxin = AddChemicalComponentsToMycotoxinGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromMycotoxinGroup = muaChemCompDetails_Mycotoxin
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the vitamin group. Its builder is AddChemicalComponentsToVitGroup and its
    ''' cache is muaChemCompDetails_Vit.
    ''' </summary>
    Private Shared Function GetComponentsFromVitaminesGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromVitaminesGroup = Nothing
            If Not mbChemCompDetails_Vit Then
                muaChemCompDetails_Vit = AddChemicalComponentsToVitGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromVitaminesGroup = muaChemCompDetails_Vit
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the IDs_CHO_PRT group, cached in muaChemCompDetails_IDs_CHO_PRT behind
    ''' mbChemCompDetails_IDs_CHO_PRT.
    ''' </summary>
    Private Shared Function GetComponentsFromIDs_CHO_PRTGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromIDs_CHO_PRTGroup = Nothing
            If Not mbChemCompDetails_IDs_CHO_PRT Then
                muaChemCompDetails_IDs_CHO_PRT = AddChemicalComponentsToIDs_CHO_PRTGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromIDs_CHO_PRTGroup = muaChemCompDetails_IDs_CHO_PRT
        End Try
    End Function

    ''' <summary>
    ''' Lazy getter for the IDs_FAs group. As with every getter here, a failed build is logged and
    ''' the current value of the shared field is returned.
    ''' </summary>
    Private Shared Function GetComponentsFromIDs_FAsGroup() As Collections.ObjectModel.Collection(Of ChemicalComponentDetails)
        Try
            GetComponentsFromIDs_FAsGroup = Nothing
            If Not mbChemCompDetails_IDs_FAs Then
                muaChemCompDetails_IDs_FAs = AddChemicalComponentsToIDs_FAsGroup()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetComponentsFromIDs_FAsGroup = muaChemCompDetails_IDs_FAs
        End Try
    End Function

End Class
