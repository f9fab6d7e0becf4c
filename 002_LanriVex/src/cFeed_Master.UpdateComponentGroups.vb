' Copies the chemical-component values of one feed, chosen by index from FeedChemicalComponent,
' into the columns of DataRows supplied by the caller, with one private function per group of
' values. Most groups write only to the main row. The rates, fat and additive functions also write
' to a second row, oFeedData3, and the rates function first looks in moFeed_Data3 for values
' already stored for the same feed. Column names come from the class's ms fields, and two
' functions write newer fatty-acid columns only when the row's table has them. All nine functions
' return True once every write has finished. On any exception they store a localized message in
' msErrorMessage, pass the exception to moException and return False, and any writes already made
' stay in place.
Partial Public Class cFeed_Master
    Inherits cFeed

#Region " Update Chemical Components "

    ''' <summary>
    ''' Writes the carbohydrate fractions of feed iIndex into oDataRow, which is changed in place.
    ''' Each column named by an ms field must exist in the row's table: a missing column makes the
    ''' DataRow indexer throw, the Catch runs, and the function returns False with the earlier
    ''' columns already set.
    ''' </summary>
    Private Function UpdateChemicalComponents_CHO(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try

            ' With evaluates FeedChemicalComponent(iIndex) once, so every read below comes from
            ' the same component object.
            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msCHO_Acetic) = .CHO_Acetic
                oDataRow(msCHO_ADF) = .CHO_ADF
                oDataRow(msCHO_ASH) = .CHO_ASH
                oDataRow(msCHO_Butyric) = .CHO_Butyric
                oDataRow(msCHO_Lactic) = .CHO_Lactic
                ' The Lignin column takes the DM-suffixed property rather than one with a matching
                ' name, so keep this pairing if either side is renamed.
                oDataRow(msCHO_Lignin) = .CHO_Lignin_DM
                oDataRow(msCHO_NDF) = .CHO_NDF
                oDataRow(msCHO_Other_OAs) = .CHO_Other_OAs
                oDataRow(msCHO_peNDF) = .CHO_peNDF
                oDataRow(msCHO_Propionic) = .CHO_Propionic
                oDataRow(msCHO_Starch) = .CHO_Starch
                oDataRow(msCHO_Sugar) = .CHO_Sugar
                oDataRow(msCHO_Soluble_Fiber) = .CHO_Soluble_Fiber
                oDataRow(msCHO_NFC) = .CHO_NFC
            End With
            ' Set only after every assignment has succeeded, so a caller can treat True as a fully
            ' written group.
            bAns = True
        Catch ex As Exception
            ' Each function passes its own number to GetLangString (102 to 110 in this file), so
            ' the stored message shows which group failed. The row is not rolled back.
            Me.msErrorMessage = GetLangString(102)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Writes the kd rate values to oDataRow and the NDF-related rate values to oFeedData3. When
    ''' moFeed_Data3 already holds a row for the same feed, that row's values win over the
    ''' component's for uNDF_For_CHO_C and Use_UN_Ross.
    ''' </summary>
    Private Function UpdateChemicalComponents_Rates(ByRef oDataRow As DataRow, ByRef oFeedData3 As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        ' Holds the rows matched in moFeed_Data3 and stays Nothing when that table is absent.
        Dim oDataRows As DataRow() = Nothing
        Try
            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msRates_CHO_A1_kd) = .Rates_CHO_A1_kd
                oDataRow(msRates_CHO_A2_kd) = .Rates_CHO_A2_kd
                oDataRow(msRates_CHO_A3_kd) = .Rates_CHO_A3_kd
                oDataRow(msRates_CHO_A4_kd) = .Rates_CHO_A4_kd
                oDataRow(msRates_CHO_B1_kd) = .Rates_CHO_B1_kd
                oDataRow(msRates_CHO_B2_kd) = .Rates_CHO_B2_kd
                oDataRow(msRates_CHO_B3_kd) = .Rates_CHO_B3_kd
                oDataRow(msRates_CHO_C_kd) = .Rates_CHO_C_kd
                ' The protein columns are spelled PROT while the component properties are spelled
                ' PRT, and the five pairs below line up one to one.
                oDataRow(msRates_PROT_A_kd) = .Rates_PRT_A_kd
                oDataRow(msRates_PROT_B1_kd) = .Rates_PRT_B1_kd
                oDataRow(msRates_PROT_B2_kd) = .Rates_PRT_B2_kd
                oDataRow(msRates_PROT_B3_kd) = .Rates_PRT_B3_kd
                oDataRow(msRates_PROT_C_kd) = .Rates_PRT_C_kd
                ' With no moFeed_Data3 there is nothing to look up, so the component values are
                ' used directly, the same as when no row matches.
                If moFeed_Data3 IsNot Nothing Then
                    ' The filter needs all three keys to match: the name from the class's default
                    ' indexer, SourceID and Mill_ID, all read at the same iIndex. Each key is
                    ' trimmed first, so a stored name without trailing spaces still matches a feed
                    ' name with them. A Nothing source or mill ID throws on Trim, and the function
                    ' then returns False after the kd columns are already written.
                    oDataRows = moFeed_Data3.Select("Name=" & moGlobalGen.QuotedString(Me(iIndex).Trim, False) & " AND " & _
                                                    "SourceID=" & moGlobalGen.QuotedString(Me.FeedSourceID(iIndex).Trim, False) & " AND " & _
                                                    "Mill_ID=" & moGlobalGen.QuotedString(Me.FeedMillID(iIndex).Trim, False))
                    ' Only the first match is used, so if several stored rows share the three
                    ' keys, the rest are ignored.
                    If oDataRows.Length > 0 Then
                        oFeedData3(msRates_uNDF_For_CHO_C) = oDataRows(0)(msRates_uNDF_For_CHO_C)
                        oFeedData3(msRates_Use_UN_Ross) = oDataRows(0)(msRates_Use_UN_Ross)
                    Else
                        oFeedData3(msRates_uNDF_For_CHO_C) = .Rates_uNDF_For_CHO_C
                        oFeedData3(msRates_Use_UN_Ross) = .Rates_Use_UN_Ross
                    End If
                Else
                    oFeedData3(msRates_uNDF_For_CHO_C) = .Rates_uNDF_For_CHO_C
                    oFeedData3(msRates_Use_UN_Ross) = .Rates_Use_UN_Ross
                End If
                ' The dNDF and Ross values from here on always come from the component, whatever
                ' the lookup found. Only uNDF_For_CHO_C and Use_UN_Ross depend on the lookup.
                oFeedData3(msRates_dNDF_12HR) = .Rates_dNDF_12HR
                oFeedData3(msRates_dNDF_30HR) = .Rates_dNDF_30HR
                oFeedData3(msRates_dNDF_120HR) = .Rates_dNDF_120HR
                oFeedData3(msRates_dNDF_240HR) = .Rates_dNDF_240HR

                oFeedData3(msRates_RUN_Ross) = .Rates_RUN_Ross
                oFeedData3(msRates_IUN_Ross) = .Rates_IUN_Ross
                oFeedData3(msRates_dNDF_72HR) = .Rates_dNDF_72HR
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(103)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Writes the fatty-acid profile: most values go to oDataRow, while EPA and DHA go to
    ''' oFeedData3. C18_4 and DPA are written only when the main row's table has a C18_4 column, so
    ''' tables without those columns still succeed.
    ''' </summary>
    Private Function UpdateChemicalComponents_FAT(ByRef oDataRow As DataRow, ByRef oFeedData3 As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try
            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msFAT_C12_0) = .FAT_C12_0
                oDataRow(msFAT_C14_0) = .FAT_C14_0
                oDataRow(msFAT_C16_0) = .FAT_C16_0
                oDataRow(msFAT_C16_1) = .FAT_C16_1
                oDataRow(msFAT_C18_0) = .FAT_C18_0
                oDataRow(msFAT_C18_1_Trans) = .FAT_C18_1_Trans
                oDataRow(msFAT_C18_1_Cis) = .FAT_C18_1_Cis
                oDataRow(msFAT_C18_2) = .FAT_C18_2
                oDataRow(msFAT_C18_3) = .FAT_C18_3
                oDataRow(msFAT_EE) = .FAT_EE
                oDataRow(msFAT_Glycerol) = .FAT_Glycerol
                oDataRow(msFAT_Other_Lipid) = .FAT_Other_Lipid
                oDataRow(msFAT_TFA_EE) = .FAT_TFA_EE
                oDataRow(msFAT_TFA_DM) = .FAT_TFA_DM

                ' EPA and DHA are written with no column check, so the table behind oFeedData3
                ' must always have both columns.
                oFeedData3(msFAT_EPA) = .FAT_EPA
                oFeedData3(msFAT_DHA) = .FAT_DHA
                ' Only the C18_4 column is tested, and its presence is taken to mean DPA exists
                ' too. A table with C18_4 but no DPA would throw on the next line and return False
                ' with C18_4 already set.
                If oDataRow.Table.Columns.Contains(msFAT_C18_4) Then
                    oDataRow(msFAT_C18_4) = .FAT_C18_4
                    oDataRow(msFAT_DPA) = .FAT_DPA
                End If

            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(104)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Copies additive amounts split across two rows: fifteen go to oDataRow and eighteen go to
    ''' oFeedData3. Neither row is checked for its columns, so each table must carry every column
    ''' written to it.
    ''' </summary>
    Private Function UpdateChemicalComponents_Additives(ByRef oDataRow As DataRow, ByRef oFeedData3 As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try

            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msAdditive_Aureomycin) = .ADDITIVES_Aureomycin
                oDataRow(msAdditive_Beta_Agonist) = .ADDITIVES_Beta_Agonist
                oDataRow(msAdditive_Decoquinate) = .ADDITIVES_Decoquinate
                oDataRow(msAdditive_Chlortetracycline) = .ADDITIVES_Chlortetracycline
                oDataRow(msAdditive_Enzymes) = .ADDITIVES_Enzymes
                oDataRow(msAdditive_Flavor) = .ADDITIVES_Flavor
                oDataRow(msAdditive_Lasalocid) = .ADDITIVES_Lasalocid
                oDataRow(msAdditive_Monensin) = .ADDITIVES_Monensin
                oDataRow(msAdditive_Oxytetracycline) = .ADDITIVES_Oxytetracycline
                oDataRow(msAdditive_Pigment) = .ADDITIVES_Pigment
                oDataRow(msAdditive_Salinomycin) = .ADDITIVES_Salinomycin
                oDataRow(msAdditive_Toxin_Binders) = .ADDITIVES_Toxin_Binders
                oDataRow(msAdditive_Virginiamycin) = .ADDITIVES_Virginiamycin
                oDataRow(msAdditive_Yeast) = .ADDITIVES_Yeast
                oDataRow(msAdditive_Zinc_Bacitracin) = .ADDITIVES_Zinc_Bacitracin

                ' From here on the values go to the second row, so moving an additive to the other
                ' table means moving its line across this point.
                oFeedData3(msAdditive_Altosid) = .ADDITIVES_Altosid
                oFeedData3(msAdditive_Amprolium) = .ADDITIVES_Amprolium
                oFeedData3(msAdditive_Bambermycin) = .ADDITIVES_Bambermycin
                oFeedData3(msAdditive_Clarifly) = .ADDITIVES_Clarifly
                oFeedData3(msAdditive_EDDI) = .ADDITIVES_EDDI
                oFeedData3(msAdditive_Fenbendazole) = .ADDITIVES_Fenbendazole
                oFeedData3(msAdditive_MGA) = .ADDITIVES_MGA
                oFeedData3(msAdditive_Neomycin_Base) = .ADDITIVES_Neomycin_Base
                oFeedData3(msAdditive_Rabon) = .ADDITIVES_Rabon
                oFeedData3(msAdditive_Rumatel) = .ADDITIVES_Rumatel
                oFeedData3(msAdditive_Tilmicosin) = .ADDITIVES_Tilmicosin
                oFeedData3(msAdditive_Tylosin) = .ADDITIVES_Tylosin
                oFeedData3(msAdditive_Zilpaterol) = .ADDITIVES_Zilpaterol
                oFeedData3(msAdditive_BMD) = .ADDITIVES_BMD
                oFeedData3(msAdditive_Sulfamethazine) = .ADDITIVES_Sulfamethazine
                oFeedData3(msAdditive_Laidlomycin) = .ADDITIVES_Laidlomycin
                oFeedData3(msAdditive_Poloxalene) = .ADDITIVES_Poloxalene
                oFeedData3(msAdditive_Ractopamine) = .ADDITIVES_Ractopamine
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(105)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Writes the default, Max and Min optimizer values for twelve groups (DC, DP, GF, RH, LBC,
    ''' LDC, DS, DG, LS, LG, GS and GG), 36 columns in all. Both branches fill the same columns; the
    ''' only difference is whether each value passes through ConvertValueToMetricUnit.
    ''' </summary>
    Private Function UpdateChemicalComponents_Optimizers(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try

            With Me.FeedChemicalComponent(iIndex)
                ' Values are copied unchanged when the program's current unit is the metric label
                ' or when mbSkipUnitConversion is set. Otherwise each value is converted with the
                ' ForOther conversion kind.
                If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion Then
                    oDataRow(msOptimize_DC_default) = .Optimize_DC_Default
                    oDataRow(msOptimize_DP_default) = .Optimize_DP_Default
                    oDataRow(msOptimize_GF_default) = .Optimize_GF_Default
                    oDataRow(msOptimize_RH_default) = .Optimize_RH_Default
                    oDataRow(msOptimize_LBC_default) = .Optimize_LBC_Default
                    oDataRow(msOptimize_LDC_default) = .Optimize_LDC_Default

                    oDataRow(msOptimize_DC_Max) = .Optimize_DC_Max
                    oDataRow(msOptimize_DC_Min) = .Optimize_DC_Min

                    oDataRow(msOptimize_DP_Max) = .Optimize_DP_Max
                    oDataRow(msOptimize_DP_Min) = .Optimize_DP_Min

                    oDataRow(msOptimize_GF_Max) = .Optimize_GF_Max
                    oDataRow(msOptimize_GF_Min) = .Optimize_GF_Min

                    oDataRow(msOptimize_RH_Max) = .Optimize_RH_Max
                    oDataRow(msOptimize_RH_Min) = .Optimize_RH_Min

                    oDataRow(msOptimize_LBC_Max) = .Optimize_LBC_Max
                    oDataRow(msOptimize_LBC_Min) = .Optimize_LBC_Min

                    oDataRow(msOptimize_LDC_Max) = .Optimize_LDC_Max
                    oDataRow(msOptimize_LDC_Min) = .Optimize_LDC_Min

                    oDataRow(msOptimize_DS_default) = .Optimize_DS_Default
                    oDataRow(msOptimize_DG_default) = .Optimize_DG_Default
                    oDataRow(msOptimize_LS_default) = .Optimize_LS_Default
                    oDataRow(msOptimize_LG_default) = .Optimize_LG_Default
                    oDataRow(msOptimize_GS_default) = .Optimize_GS_Default
                    oDataRow(msOptimize_GG_default) = .Optimize_GG_Default

                    oDataRow(msOptimize_DS_Max) = .Optimize_DS_Max
                    ' Optimize_Ds_Min is the same member as Optimize_DS_Min, because Visual Basic
                    ' names are not case-sensitive.
                    oDataRow(msOptimize_DS_Min) = .Optimize_Ds_Min

                    oDataRow(msOptimize_DG_Max) = .Optimize_DG_Max
                    oDataRow(msOptimize_DG_Min) = .Optimize_DG_Min

                    oDataRow(msOptimize_LS_Max) = .Optimize_LS_Max
                    oDataRow(msOptimize_LS_Min) = .Optimize_LS_Min

                    oDataRow(msOptimize_GS_Max) = .Optimize_GS_Max
                    oDataRow(msOptimize_GS_Min) = .Optimize_GS_Min

                    oDataRow(msOptimize_LG_Max) = .Optimize_LG_Max
                    oDataRow(msOptimize_LG_Min) = .Optimize_LG_Min

                    oDataRow(msOptimize_GG_Max) = .Optimize_GG_Max
                    oDataRow(msOptimize_GG_Min) = .Optimize_GG_Min
                Else
                    ' Each value is converted on its own with the same ForOther kind. When adding
                    ' a column here, add its unconverted twin in the branch above, so that both
                    ' unit settings write the same set of columns.
                    oDataRow(msOptimize_DC_default) = ConvertValueToMetricUnit(.Optimize_DC_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DP_default) = ConvertValueToMetricUnit(.Optimize_DP_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GF_default) = ConvertValueToMetricUnit(.Optimize_GF_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_RH_default) = ConvertValueToMetricUnit(.Optimize_RH_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LBC_default) = ConvertValueToMetricUnit(.Optimize_LBC_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LDC_default) = ConvertValueToMetricUnit(.Optimize_LDC_Default, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_DC_Max) = ConvertValueToMetricUnit(.Optimize_DC_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DC_Min) = ConvertValueToMetricUnit(.Optimize_DC_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_DP_Max) = ConvertValueToMetricUnit(.Optimize_DP_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DP_Min) = ConvertValueToMetricUnit(.Optimize_DP_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_GF_Max) = ConvertValueToMetricUnit(.Optimize_GF_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GF_Min) = ConvertValueToMetricUnit(.Optimize_GF_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_RH_Max) = ConvertValueToMetricUnit(.Optimize_RH_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_RH_Min) = ConvertValueToMetricUnit(.Optimize_RH_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_LBC_Max) = ConvertValueToMetricUnit(.Optimize_LBC_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LBC_Min) = ConvertValueToMetricUnit(.Optimize_LBC_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_LDC_Max) = ConvertValueToMetricUnit(.Optimize_LDC_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LDC_Min) = ConvertValueToMetricUnit(.Optimize_LDC_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_DS_default) = ConvertValueToMetricUnit(.Optimize_DS_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DG_default) = ConvertValueToMetricUnit(.Optimize_DG_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LS_default) = ConvertValueToMetricUnit(.Optimize_LS_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LG_default) = ConvertValueToMetricUnit(.Optimize_LG_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GS_default) = ConvertValueToMetricUnit(.Optimize_GS_Default, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GG_default) = ConvertValueToMetricUnit(.Optimize_GG_Default, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_DS_Max) = ConvertValueToMetricUnit(.Optimize_DS_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DS_Min) = ConvertValueToMetricUnit(.Optimize_Ds_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_DG_Max) = ConvertValueToMetricUnit(.Optimize_DG_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_DG_Min) = ConvertValueToMetricUnit(.Optimize_DG_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_LS_Max) = ConvertValueToMetricUnit(.Optimize_LS_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LS_Min) = ConvertValueToMetricUnit(.Optimize_LS_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_GS_Max) = ConvertValueToMetricUnit(.Optimize_GS_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GS_Min) = ConvertValueToMetricUnit(.Optimize_GS_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_LG_Max) = ConvertValueToMetricUnit(.Optimize_LG_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_LG_Min) = ConvertValueToMetricUnit(.Optimize_LG_Min, mGlobal.ConverionFor.ForOther)

                    oDataRow(msOptimize_GG_Max) = ConvertValueToMetricUnit(.Optimize_GG_Max, mGlobal.ConverionFor.ForOther)
                    oDataRow(msOptimize_GG_Min) = ConvertValueToMetricUnit(.Optimize_GG_Min, mGlobal.ConverionFor.ForOther)
                End If
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(106)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Copies the thirteen IDS values into oDataRow: eight carbohydrate fractions (A1 to A4, B1 to
    ''' B3 and C) and five protein fractions. As in the rates function, the PROT columns take the
    ''' PRT properties.
    ''' </summary>
    Private Function UpdateChemicalComponents_IDs(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try

            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msIDS_CHO_A1_ID) = .IDS_CHO_A1_ID
                oDataRow(msIDS_CHO_A2_ID) = .IDS_CHO_A2_ID
                oDataRow(msIDS_CHO_A3_ID) = .IDS_CHO_A3_ID
                oDataRow(msIDS_CHO_A4_ID) = .IDS_CHO_A4_ID
                oDataRow(msIDS_CHO_B1_ID) = .IDS_CHO_B1_ID
                oDataRow(msIDS_CHO_B2_ID) = .IDS_CHO_B2_ID
                oDataRow(msIDS_CHO_B3_ID) = .IDS_CHO_B3_ID
                oDataRow(msIDS_CHO_C_ID) = .IDS_CHO_C_ID
                oDataRow(msIDS_PROT_A_ID) = .IDS_PRT_A_ID
                oDataRow(msIDS_PROT_B1_ID) = .IDS_PRT_B1_ID
                oDataRow(msIDS_PROT_B2_ID) = .IDS_PRT_B2_ID
                oDataRow(msIDS_PROT_B3_ID) = .IDS_PRT_B3_ID
                oDataRow(msIDS_PROT_C_ID) = .IDS_PRT_C_ID
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(107)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Copies the nineteen BioAvails values into oDataRow: the minerals, vitamins A, D and E, and
    ''' the two inputted DCAD entries. No column is optional, so the table must have all nineteen.
    ''' </summary>
    Private Function UpdateChemicalComponents_BioAvails(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try
            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msBioAvails_I) = .BioAvails_I
                oDataRow(msBioAvails_P) = .BioAvails_P
                oDataRow(msBioAvails_S) = .BioAvails_S
                oDataRow(msBioAvails_K) = .BioAvails_K
                oDataRow(msBioAvails_Mg) = .BioAvails_Mg
                oDataRow(msBioAvails_Mn) = .BioAvails_MN
                oDataRow(msBioAvails_Na) = .BioAvails_Na
                oDataRow(msBioAvails_Ca) = .BioAvails_Ca
                oDataRow(msBioAvails_Cl) = .BioAvails_CL
                oDataRow(msBioAvails_Co) = .BioAvails_CO
                oDataRow(msBioAvails_Cu) = .BioAvails_CU
                oDataRow(msBioAvails_Fe) = .BioAvails_FE
                oDataRow(msBioAvails_Se) = .BioAvails_SE
                oDataRow(msBioAvails_Zn) = .BioAvails_ZN
                oDataRow(msBioAvails_VitA) = .BioAvails_VIT_A
                oDataRow(msBioAvails_VitD) = .BioAvails_VIT_D
                oDataRow(msBioAvails_VitE) = .BioAvails_VIT_E
                ' The property is spelled INOUTTED while the column is spelled Inputted, and DCAD1
                ' and DCAD2 map to each other one to one.
                oDataRow(msBioAvails_Inputted_DCAD1) = .BioAvails_INOUTTED_DCAD1
                oDataRow(msBioAvails_Inputted_DCAD2) = .BioAvails_INOUTTED_DCAD2
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(108)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Copies the amino-acid values into oDataRow, using iFeedChemIndex the way the other functions
    ''' use iIndex. The three-letter columns and the spelled-out Leucine, Isoleucine and Valine
    ''' columns are separate, each filled from its own property, so the table must have both sets.
    ''' </summary>
    Private Function UpdateChemicalComponents_AmioAcids(ByRef oDataRow As DataRow, ByVal iFeedChemIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try
            With Me.FeedChemicalComponent(iFeedChemIndex)
                oDataRow(msAA_ARG) = .AA_ARG
                oDataRow(msAA_HIS) = .AA_HIS
                oDataRow(msAA_ILE) = .AA_ILE
                oDataRow(msAA_LEU) = .AA_LEU
                oDataRow(msAA_LYS) = .AA_LYS
                oDataRow(msAA_MET) = .AA_MET
                oDataRow(msAA_PHE) = .AA_PHE
                oDataRow(msAA_THR) = .AA_THR
                oDataRow(msAA_TRP) = .AA_TRP
                oDataRow(msAA_VAL) = .AA_VAL
                oDataRow(msAA_Leucine) = .AA_Leucine
                oDataRow(msAA_Isoleucine) = .AA_Isoleucine
                oDataRow(msAA_Valine) = .AA_Valine
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(109)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Copies the fatty-acid ID values and related factors into oDataRow. As in the fat function, a
    ''' newer group of columns is written only when the table has the C18_4 ID column.
    ''' </summary>
    Private Function UpdateChemicalComponents_FAIDs(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Try
            With Me.FeedChemicalComponent(iIndex)
                oDataRow(msIDFAT_C12_0) = .IDFA_C12_0
                oDataRow(msIDFAT_C14_0) = .IDFA_C14_0
                oDataRow(msIDFAT_C16_0) = .IDFA_C16_0
                oDataRow(msIDFAT_C16_1) = .IDFA_C16_1
                oDataRow(msIDFAT_C18_0) = .IDFA_C18_0
                oDataRow(msIDFAT_C18_1_Cis) = .IDFA_C18_1_Cis
                oDataRow(msIDFAT_C18_1_Trans) = .IDFA_C18_1_Trans
                oDataRow(msIDFAT_C18_2) = .IDFA_C18_2
                oDataRow(msIDFAT_C18_3) = .IDFA_C18_3
                ' Fat_ID takes IDFA_FAT and Other_Lipid takes IDFA_OtherLipid_ID, so the column
                ' and property names do not follow one pattern here.
                oDataRow(msIDFAT_Fat_ID) = .IDFA_FAT
                oDataRow(msIDFAT_Lipolysis_Rate) = .IDFA_Lipolysis_Rate
                oDataRow(msIDFAT_Other_Lipid) = .IDFA_OtherLipid_ID
                oDataRow(msIDFAT_Adj_Factor) = .IDFA_Adj_Factor
                oDataRow(msIDFAT_Ash) = .IDFA_Ash
                ' Here the DHA and EPA IDs go to the main row under the same check, unlike the fat
                ' function, which always writes EPA and DHA to oFeedData3. Only the C18_4 ID
                ' column is tested, so all four columns must be added to a table together.
                If oDataRow.Table.Columns.Contains(msIDFAT_C18_4_ID) Then
                    oDataRow(msIDFAT_C18_4_ID) = .IDFA_C18_4_ID
                    oDataRow(msIDFAT_DHA_ID) = .IDFA_DHA_ID
                    oDataRow(msIDFAT_EPA_ID) = .IDFA_EPA_ID
                    oDataRow(msIDFAT_DPA_ID) = .IDFA_DPA_ID
                End If
            End With
            bAns = True
        Catch ex As Exception
            Me.msErrorMessage = GetLangString(110)
            Me.moException.HandleException(ex)
        End Try
        Return bAns
    End Function

#End Region
End Class
