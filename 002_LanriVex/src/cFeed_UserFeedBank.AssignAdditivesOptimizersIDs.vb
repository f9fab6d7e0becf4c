' Copies one feed's additive, optimizer-limit, IDS and bioavailability values from database rows
' into the FeedChemicalComponent entry at a given index. Each of the four private functions takes
' a DataRow, turns every cell into a Single through moGlobalGen.CSng1, and writes it onto the same
' FeedChemicalComponent(iIndex) entry, so their calls can come in any order and only fill their
' own fields. Each returns True when it finishes or when its row is Nothing. If anything throws,
' it returns False after storing a localized message in msErrorMessage and passing the exception
' to moException.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

    ''' <summary>
    ''' Fills the additive fields from two rows that are checked separately, so either may be
    ''' Nothing and only the other row's fields change. It returns True even when both are Nothing
    ''' and nothing is written.
    ''' </summary>
    Private Function AssignChemicalComponents_Additives(ByVal oDataRow As System.Data.DataRow, ByVal oFeedData_II As DataRow, ByVal iIndex As Integer) As Boolean
        ' Starts False so that the Finally block reports failure for any exception raised before
        ' the last step of the Try.
        Dim bRetrunValue As Boolean = False
        Try

            ' The With target is evaluated once, so an iIndex outside the FeedChemicalComponent
            ' range throws here and the method returns False without writing anything.
            With Me.FeedChemicalComponent(iIndex)

                If Not oDataRow Is Nothing Then
                    ' Concatenating with "" turns a DBNull cell into an empty string before CSng1
                    ' sees it, so null columns do not raise a cast error at this point. A column
                    ' name missing from the table still makes Item throw.
                    .ADDITIVES_Aureomycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Aureomycin))
                    .ADDITIVES_Beta_Agonist = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Beta_Agonist))
                    .ADDITIVES_Chlortetracycline = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Chlortetracycline))
                    .ADDITIVES_Decoquinate = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Decoquinate))
                    .ADDITIVES_Enzymes = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Enzymes))
                    .ADDITIVES_Flavor = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Flavor))
                    .ADDITIVES_Lasalocid = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Lasalocid))
                    .ADDITIVES_Monensin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Monensin))
                    .ADDITIVES_Oxytetracycline = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Oxytetracycline))
                    ' Pigment is read only when feeds come from the feed library. For any other
                    ' source the field keeps whatever value the entry already held, and the column
                    ' need not exist in that row.
                    If Me.muSourceToGetFeeds = SourceForFeed.FromFeedLibrary Then
                        .ADDITIVES_Pigment = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Pigment))
                    End If
                    .ADDITIVES_Salinomycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Salinomycin))
                    .ADDITIVES_Toxin_Binders = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Toxin_Binders))
                    .ADDITIVES_Virginiamycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Virginiamycin))
                    .ADDITIVES_Yeast = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Yeast))
                    .ADDITIVES_Zinc_Bacitracin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Zinc_Bacitracin))
                End If

                ' These fields come from the second row, so a caller holding only the main row can
                ' pass Nothing here and still get the first block filled.
                If Not oFeedData_II Is Nothing Then
                    .ADDITIVES_Altosid = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Altosid))
                    .ADDITIVES_Amprolium = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Amprolium))
                    .ADDITIVES_Bambermycin = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Bambermycin))
                    .ADDITIVES_Fenbendazole = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Fenbendazole))
                    .ADDITIVES_MGA = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_MGA))
                    .ADDITIVES_Neomycin_Base = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Neomycin_Base))
                    .ADDITIVES_Rabon = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Rabon))
                    .ADDITIVES_Rumatel = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Rumatel))
                    .ADDITIVES_Tilmicosin = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Tilmicosin))
                    .ADDITIVES_EDDI = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_EDDI))
                    .ADDITIVES_Tylosin = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Tylosin))
                    .ADDITIVES_Clarifly = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Clarifly))
                    .ADDITIVES_Zilpaterol = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Zilpaterol))
                    ' Only the BMD column is tested, but the four lines after it read Poloxalene,
                    ' Sulfamethazine, Laidlomycin and Ractopamine under the same check. A table
                    ' with BMD is therefore expected to have all five columns.
                    If oFeedData_II.Table.Columns.Contains(msAdditive_BMD) Then
                        ' Allow for the posibility that this column doesn't exist
                        .ADDITIVES_BMD = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_BMD))
                        ' If one of these columns is absent even though BMD is present, Item
                        ' throws, the method returns False, and every field assigned before this
                        ' line stays set.
                        .ADDITIVES_Poloxalene = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Poloxalene))
                        .ADDITIVES_Sulfamethazine = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Sulfamethazine))
                        .ADDITIVES_Laidlomycin = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Laidlomycin))
                        .ADDITIVES_Ractopamine = moGlobalGen.CSng1("" & oFeedData_II.Item(msAdditive_Ractopamine))
                    End If
                End If
            End With
            ' Reached only when no assignment threw, including the case where both rows were
            ' Nothing.
            bRetrunValue = True
        Catch ex As Exception
            ' The message joins a section-specific language string (105 for additives) with the
            ' shared string 174. The Optimizers, IDs and BioAvails functions use 106, 107 and 108
            ' with the same suffix.
            msErrorMessage = GetLangString(105) & GetLangString(174) '"Error while AssignChemicalComponents additives values for selected Feed. "
            moException.HandleException(ex)
        Finally
            ' Setting the return value in Finally makes both the success and the caught-exception
            ' paths return bRetrunValue.
            AssignChemicalComponents_Additives = bRetrunValue
        End Try
    End Function

    ''' <summary>
    ''' Fills the eighteen optimizer values, a Default, Max and Min for each of six groups (DC, DP,
    ''' GF, LBC, LDC, RH). Each value is either stored as read or converted first, depending on the
    ''' program's current unit setting.
    ''' </summary>
    Private Function AssignChemicalComponents_Optimizers(ByVal oDataRow As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
        Dim bRetrunValue As Boolean = False
        ' Scratch holder reused for every field in the converting branch. Each read replaces the
        ' previous value before it is converted and stored.
        Dim sngTemp As Single = 0
        Try

            If Not oDataRow Is Nothing Then
                With Me.FeedChemicalComponent(iIndex)
                    ' When the current unit is the metric label, the row values are copied
                    ' unchanged. Otherwise every value goes through ConvertValueToEnglishUnit, so
                    ' switching units between loads changes what is stored for the same row.
                    If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                        .Optimize_DC_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_default))
                        .Optimize_DC_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_Max))
                        .Optimize_DC_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_Min))
                        .Optimize_DP_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_default))
                        .Optimize_DP_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_Max))
                        .Optimize_DP_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_Min))
                        .Optimize_GF_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_default))
                        .Optimize_GF_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_Max))
                        .Optimize_GF_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_Min))
                        .Optimize_LBC_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_default))
                        .Optimize_LBC_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_Max))
                        .Optimize_LBC_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_Min))
                        .Optimize_LDC_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_default))
                        .Optimize_LDC_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_Max))
                        .Optimize_LDC_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_Min))
                        .Optimize_RH_Default = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_default))
                        .Optimize_RH_Max = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_Max))
                        .Optimize_RH_Min = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_Min))

                    Else

                        ' Each field is read, converted with the ForOther conversion kind, and
                        ' then assigned. All eighteen fields use that same kind, so adding a field
                        ' here means repeating this read-then-convert pair.
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_default))
                        .Optimize_DC_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_Max))
                        .Optimize_DC_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DC_Min))
                        .Optimize_DC_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_default))
                        .Optimize_DP_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_Max))
                        .Optimize_DP_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_DP_Min))
                        .Optimize_DP_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_default))
                        .Optimize_GF_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_Max))
                        .Optimize_GF_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_GF_Min))
                        .Optimize_GF_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)

                        ' The LBC, LDC and RH groups follow the same Default, Max, Min order as
                        ' the groups above, and each mirrors a line in the metric branch.
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_default))
                        .Optimize_LBC_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_Max))
                        .Optimize_LBC_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LBC_Min))
                        .Optimize_LBC_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_default))
                        .Optimize_LDC_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_Max))
                        .Optimize_LDC_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_LDC_Min))
                        .Optimize_LDC_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_default))
                        .Optimize_RH_Default = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_Max))
                        .Optimize_RH_Max = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                        sngTemp = moGlobalGen.CSng1("" & oDataRow.Item(msOptimize_RH_Min))
                        .Optimize_RH_Min = ConvertValueToEnglishUnit(sngTemp, ConverionFor.ForOther)
                    End If

                End With
            End If
            ' A Nothing row skips the whole block and still counts as success, so True here does
            ' not mean any optimizer value was written.
            bRetrunValue = True
        Catch ex As Exception
            ' The 106 prefix identifies the optimizer section, so the resulting message shows
            ' which of the four loaders failed.
            msErrorMessage = GetLangString(106) & GetLangString(174) '"Error while AssignChemicalComponents Optimizers values for selected Feed. "
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_Optimizers = bRetrunValue
        End Try
    End Function

    ''' <summary>
    ''' Copies the thirteen IDS values, eight CHO entries and five protein entries, from one row
    ''' without any unit conversion. A Nothing row leaves the entry untouched and returns True.
    ''' </summary>
    Private Function AssignChemicalComponents_IDs(ByVal oDataRow As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
        Dim bRetrunValue As Boolean = False
        Try

            If Not oDataRow Is Nothing Then
                With Me.FeedChemicalComponent(iIndex)
                    ' Each value goes through CSng1 like the other sections, so these ID fields
                    ' hold Single values taken from the row.
                    .IDS_CHO_A1_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_A1_ID))
                    .IDS_CHO_A2_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_A2_ID))
                    .IDS_CHO_A3_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_A3_ID))
                    .IDS_CHO_A4_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_A4_ID))
                    .IDS_CHO_B1_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_B1_ID))
                    .IDS_CHO_B2_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_B2_ID))
                    .IDS_CHO_B3_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_B3_ID))
                    .IDS_CHO_C_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_CHO_C_ID))
                    ' The PRT properties are filled from the PROT column-name fields, so a search
                    ' on one prefix will not find the other.
                    .IDS_PRT_A_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_PROT_A_ID))
                    .IDS_PRT_B1_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_PROT_B1_ID))
                    .IDS_PRT_B2_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_PROT_B2_ID))
                    .IDS_PRT_B3_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_PROT_B3_ID))
                    .IDS_PRT_C_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDS_PROT_C_ID))
                End With
            End If
            ' Success is reported once all thirteen assignments complete. An exception partway
            ' through leaves the earlier IDS fields already written.
            bRetrunValue = True
        Catch ex As Exception
            msErrorMessage = GetLangString(107) & GetLangString(174) '"Error while AssignChemicalComponents IDS values for selected Feed. "
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_IDs = bRetrunValue
        End Try
    End Function

    ''' <summary>
    ''' Copies the per-nutrient bioavailability values, minerals and vitamins A, D and E, from one
    ''' row into the entry. The two DCAD input fields are read only for feed-library sources.
    ''' </summary>
    Private Function AssignChemicalComponents_BioAvails(ByVal oDataRow As System.Data.DataRow, ByVal iIndex As Integer) As Boolean
        Dim bRetrunValue As Boolean = False
        Try

            If Not oDataRow Is Nothing Then
                With Me.FeedChemicalComponent(iIndex)
                    .BioAvails_Ca = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Ca))
                    .BioAvails_CL = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Cl))
                    .BioAvails_CO = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Co))
                    .BioAvails_CU = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Cu))
                    .BioAvails_FE = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Fe))
                    .BioAvails_I = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_I))
                    ' For sources other than the feed library, the two inputted DCAD values are
                    ' neither read nor reset, so they keep any earlier value on this entry.
                    If Me.muSourceToGetFeeds = SourceForFeed.FromFeedLibrary Then
                        .BioAvails_INOUTTED_DCAD1 = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Inputted_DCAD1))
                        .BioAvails_INOUTTED_DCAD2 = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Inputted_DCAD2))
                    End If
                    .BioAvails_K = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_K))
                    .BioAvails_Mg = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Mg))
                    .BioAvails_MN = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Mn))
                    .BioAvails_Na = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Na))
                    .BioAvails_P = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_P))
                    .BioAvails_S = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_S))
                    .BioAvails_SE = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Se))
                    .BioAvails_VIT_A = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_VitA))
                    .BioAvails_VIT_D = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_VitD))
                    .BioAvails_VIT_E = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_VitE))
                    .BioAvails_ZN = moGlobalGen.CSng1("" & oDataRow.Item(msBioAvails_Zn))
                End With
            End If
            ' As in the other loaders, True is returned for a Nothing row as well as for a
            ' completed copy.
            bRetrunValue = True
        Catch ex As Exception
            msErrorMessage = GetLangString(108) & GetLangString(174) '"Error while AssignChemicalComponents BioAvails values for selected Feed. "
            moException.HandleException(ex)
        Finally
            ' Returns False only when an exception was caught above, for example from a missing
            ' column or a bad index.
            AssignChemicalComponents_BioAvails = bRetrunValue
        End Try
    End Function

End Class
