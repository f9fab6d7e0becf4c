' Copies nutrient values from up to two database rows into the chemical-component entry selected
' by an index, one function per nutrient group: vitamins, minerals, carbohydrates, rates and fats.
' Each function reads the main row first and the second row after it, and skips either row when it
' is Nothing. Each cell is turned into a String and parsed to Single by moGlobalGen.CSng1. The
' functions share msErrorMessage and moException for failures, and they read muSourceToGetFeeds
' and the current unit setting to decide which columns to read or convert. A function returns True
' only when every read in its Try block succeeds.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.ComponentModel
Imports PriroZo
Imports ZenroMex

Partial Public Class cFeed_UserFeedBank : Inherits cFeed

#Region " Constants "

#End Region


#Region "Members"
#End Region

#Region "Functions"


    ''' <summary>
    ''' Fills the vitamin fields of entry iIndex, taking vitamins A, D and E plus the organic trace
    ''' minerals from oDataRow and the carotenes and the B/C group from oFeedData_II. Fields already
    ''' assigned before an exception keep their new values even though the function returns False.
    ''' </summary>
    Private Function AssignChemicalComponents_Vitamins(ByVal oDataRow As DataRow, _
                                                        ByVal oFeedData_II As DataRow, _
                                                        ByVal iIndex As Integer) As Boolean
        ' Stays False unless control reaches the end of the Try block, so any failed column lookup
        ' or conversion makes the caller see False.
        Dim Result As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)
                If oDataRow IsNot Nothing Then
                    ' Concatenating with "" turns the cell, including a DBNull one, into a String
                    ' before CSng1 parses it, so a DBNull cell is never passed on as an object.
                    .Vit_Biotin = moGlobalGen.CSng1("" & oDataRow(msVit_Biotin))
                    .Vit_Choline = moGlobalGen.CSng1("" & oDataRow(msVit_Choline))
                    .Vit_Chromium = moGlobalGen.CSng1("" & oDataRow(msVit_Chromium))
                    .Vit_Niacin = moGlobalGen.CSng1("" & oDataRow(msVit_Niacin))
                    .Vit_Organic_Chromium = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Chromium))
                    .Vit_Organic_Cobalt = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Cobalt))
                    .Vit_Organic_Copper = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Copper))
                    .Vit_Organic_Manganese = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Manganese))
                    .Vit_Organic_Selenium = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Selenium))
                    .Vit_Organic_Zinc = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Zinc))
                        ' Vitamins A, D and E are stored unchanged only when the current unit is
                        ' Metric_Label. Under any other unit they pass through
                        ' ConvertValueToEnglishUnit with the ForVit_NEL factor, so the stored
                        ' value follows the user's unit setting rather than the row's.
                        If cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Then
                            .Vit_Vitamin_A = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_A))
                            .Vit_Vitamin_D = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_D))
                            .Vit_Vitamin_E = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_E))
                        Else
                            .Vit_Vitamin_A = Me.ConvertValueToEnglishUnit(moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_A)), mGlobal.ConverionFor.ForVit_NEL)
                            .Vit_Vitamin_D = Me.ConvertValueToEnglishUnit(moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_D)), mGlobal.ConverionFor.ForVit_NEL)
                            .Vit_Vitamin_E = Me.ConvertValueToEnglishUnit(moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_E)), mGlobal.ConverionFor.ForVit_NEL)
                        End If
                End If

                ' The second row supplies vitamins that the main row does not carry.
                If oFeedData_II IsNot Nothing Then
                    .Vit_Beta_Carotene = moGlobalGen.CSng1("" & oFeedData_II(msVit_Beta_Carotene))
                    .Vit_Carotene = moGlobalGen.CSng1("" & oFeedData_II(msVit_Carotene))
                    .Vit_Natural_Vit_E = moGlobalGen.CSng1("" & oFeedData_II(msVit_Natural_Vit_E))
                    .Vit_Thiamine = moGlobalGen.CSng1("" & oFeedData_II(msVit_Thiamine))

                    ' The presence of the PantothenicAcid column stands for the whole group of
                    ' seven, so the other six columns must exist whenever it does. When the column
                    ' is absent, these seven fields are left untouched.
                    If oFeedData_II.Table.Columns.Contains(msVit_PantothenicAcid) = True Then
                        .Vit_PantothenicAcid = moGlobalGen.CSng1("" & oFeedData_II(msVit_PantothenicAcid))
                        .Vit_Pyridoxine = moGlobalGen.CSng1("" & oFeedData_II(msVit_Pyridoxine))
                        .Vit_Riboflavin = moGlobalGen.CSng1("" & oFeedData_II(msVit_Riboflavin))
                        .Vit_Vit_C = moGlobalGen.CSng1("" & oFeedData_II(msVit_Vit_C))
                        .Vit_Vit_B12 = moGlobalGen.CSng1("" & oFeedData_II(msVit_Vit_B12))
                        .Vit_Menadione = moGlobalGen.CSng1("" & oFeedData_II(msVit_Menadione))
                        .Vit_FolicAcid = moGlobalGen.CSng1("" & oFeedData_II(msVit_FolicAcid))
                    End If

                End If

            End With

            Result = True
        Catch ex As Exception
            ' The message joins two language strings, and the exception goes to moException.
            ' Result stays False, so the caller can stop loading this feed.
            msErrorMessage = GetLangString(93) & GetLangString(174) 'Error assigning Vitamins chemical componente
            moException.HandleException(ex)
        Finally
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Fills mineral fields of entry iIndex, taking the main minerals from oDataRow and molybdenum,
    ''' organic iron and available phosphorus from oFeedData_II. Either row may be Nothing, and its
    ''' fields are then skipped.
    ''' </summary>
    Private Function AssignChemicalComponents_Minerals(ByVal oDataRow As DataRow, _
                                                        ByVal oFeedData_II As DataRow, _
                                                        ByVal iIndex As Integer) As Boolean
        Dim Result As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)
                If oDataRow IsNot Nothing Then
                    .Mineral_Calcium = moGlobalGen.CSng1("" & oDataRow(msMineral_Calcium))
                    .Mineral_Chlorine = moGlobalGen.CSng1("" & oDataRow(msMineral_Chlorine))
                    .Mineral_Cobolt = moGlobalGen.CSng1("" & oDataRow(msMineral_Cobolt))
                    .Mineral_Copper = moGlobalGen.CSng1("" & oDataRow(msMineral_Copper))
                    ' Iodine, phosphorus, potassium and sulfur are read from the literal column
                    ' names "I", "P", "K" and "S" instead of member constants, so renaming those
                    ' columns means editing these literals.
                    .Mineral_Iodine = moGlobalGen.CSng1("" & oDataRow("I"))
                    .Mineral_Iron = moGlobalGen.CSng1("" & oDataRow(msMineral_Iron))
                    .Mineral_Magnesium = moGlobalGen.CSng1("" & oDataRow(msMineral_Magnesium))
                    .Mineral_Manganese = moGlobalGen.CSng1("" & oDataRow(msMineral_Manganese))
                    .Mineral_Phosphorus = moGlobalGen.CSng1("" & oDataRow("P"))
                    .Mineral_Potassium = moGlobalGen.CSng1("" & oDataRow("K"))
                    .Mineral_Selenium = moGlobalGen.CSng1("" & oDataRow(msMineral_Selenium))
                    .Mineral_Sodium = moGlobalGen.CSng1("" & oDataRow(msMineral_Sodium))
                    .Mineral_Sulfur = moGlobalGen.CSng1("" & oDataRow("S"))
                    .Mineral_Zinc = moGlobalGen.CSng1("" & oDataRow(msMineral_Zinc))
                End If

                ' These three minerals exist only in the second row. A feed loaded without it
                ' keeps whatever values these fields already held.
                If oFeedData_II IsNot Nothing Then
                    .Mineral_Molybdenum = moGlobalGen.CSng1("" & oFeedData_II(msMineral_Molybdenum))
                    .Mineral_Organic_Fe = moGlobalGen.CSng1("" & oFeedData_II(msMineral_Organic_Fe))
                    .Mineral_P_avail = moGlobalGen.CSng1("" & oFeedData_II(msMineral_P_avail))
                End If

            End With

            Result = True

        Catch ex As Exception
            ' Same failure path as the vitamins function, with the minerals message prefix.
            msErrorMessage = GetLangString(94) & GetLangString(174) 'Error assigning Minerals chemical componente
            moException.HandleException(ex)
        Finally
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Reads carbohydrate fields from the main row only. When oDataRow is Nothing, nothing is
    ''' assigned and the function still returns True.
    ''' </summary>
    Private Function AssignChemicalComponents_CHO(ByVal oDataRow As DataRow, _
                                                    ByVal iIndex As Integer) As Boolean
        Dim Result As Boolean = False

        Try
            If oDataRow IsNot Nothing Then
                With Me.FeedChemicalComponent(iIndex)
                    .CHO_Acetic = moGlobalGen.CSng1("" & oDataRow(msCHO_Acetic))
                    .CHO_ADF = moGlobalGen.CSng1("" & oDataRow(msCHO_ADF))
                    .CHO_ASH = moGlobalGen.CSng1("" & oDataRow(msCHO_ASH))
                    .CHO_Butyric = moGlobalGen.CSng1("" & oDataRow(msCHO_Butyric))
                    .CHO_Lactic = moGlobalGen.CSng1("" & oDataRow(msCHO_Lactic))
                    ' The lignin column fills the field named CHO_Lignin_DM, so the field and
                    ' column names differ here.
                    .CHO_Lignin_DM = moGlobalGen.CSng1("" & oDataRow(msCHO_Lignin))
                    .CHO_NDF = moGlobalGen.CSng1("" & oDataRow(msCHO_NDF))
                    .CHO_Other_OAs = moGlobalGen.CSng1("" & oDataRow(msCHO_Other_OAs))
                    .CHO_peNDF = moGlobalGen.CSng1("" & oDataRow(msCHO_peNDF))
                    .CHO_Propionic = moGlobalGen.CSng1("" & oDataRow(msCHO_Propionic))
                    ' Soluble fiber is read only when feeds come from the feed library. For any
                    ' other source the column is not touched, and the field keeps its prior value.
                    If muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                        .CHO_Soluble_Fiber = moGlobalGen.CSng1("" & oDataRow(msCHO_Soluble_Fiber))
                    End If
                    ' Starch, sugar and NFC are read for every source, after the conditional
                    ' soluble-fiber step.
                    .CHO_Starch = moGlobalGen.CSng1("" & oDataRow(msCHO_Starch))
                    .CHO_Sugar = moGlobalGen.CSng1("" & oDataRow(msCHO_Sugar))
                    .CHO_NFC = moGlobalGen.CSng1("" & oDataRow(msCHO_NFC))
                End With
            End If

            Result = True

        Catch ex As Exception
            msErrorMessage = GetLangString(95) & GetLangString(174) 'Error assigning CHO chemical componente
            moException.HandleException(ex)
        Finally
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Reads digestion rates for entry iIndex, taking eight carbohydrate and five protein kd values
    ''' from the main row and the NDF digestibility and Ross-related settings from the second row.
    ''' </summary>
    Private Function AssignChemicalComponents_Rates(ByVal oDataRow As DataRow, _
                                                        ByVal oFeedData_II As DataRow, _
                                                        ByVal iIndex As Integer) As Boolean
        Dim Result As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)

                If oDataRow IsNot Nothing Then
                    .Rates_CHO_A1_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_A1_kd))
                    .Rates_CHO_A2_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_A2_kd))
                    .Rates_CHO_A3_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_A3_kd))
                    .Rates_CHO_A4_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_A4_kd))
                    .Rates_CHO_B1_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_B1_kd))
                    .Rates_CHO_B2_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_B2_kd))
                    .Rates_CHO_B3_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_B3_kd))
                    .Rates_CHO_C_kd = moGlobalGen.CSng1("" & oDataRow(msRates_CHO_C_kd))

                    ' Protein rate fields are named PRT while their column constants are named
                    ' PROT, so both spellings must be kept in step when editing.
                    .Rates_PRT_A_kd = moGlobalGen.CSng1("" & oDataRow(msRates_PROT_A_kd))
                    .Rates_PRT_B1_kd = moGlobalGen.CSng1("" & oDataRow(msRates_PROT_B1_kd))
                    .Rates_PRT_B2_kd = moGlobalGen.CSng1("" & oDataRow(msRates_PROT_B2_kd))
                    .Rates_PRT_B3_kd = moGlobalGen.CSng1("" & oDataRow(msRates_PROT_B3_kd))
                    .Rates_PRT_C_kd = moGlobalGen.CSng1("" & oDataRow(msRates_PROT_C_kd))
                End If

                If oFeedData_II IsNot Nothing Then
                    ' The Boolean flag goes through CBool only when the cell's text is non-empty.
                    ' An empty or DBNull cell gives False instead of reaching CBool, which would
                    ' throw on DBNull. For example, a cell "True" gives True, and DBNull gives ""
                    ' and so False.
                    If "" & oFeedData_II(msRates_uNDF_For_CHO_C) <> "" Then
                        .Rates_uNDF_For_CHO_C = CBool(oFeedData_II(msRates_uNDF_For_CHO_C))
                    Else
                        .Rates_uNDF_For_CHO_C = False
                    End If
                    ' The five dNDF values are keyed by hour point (12, 30, 120, 240, 72). The
                    ' assignment order has no effect because each reads its own column.
                    .Rates_dNDF_12HR = moGlobalGen.CSng1("" & oFeedData_II(msRates_dNDF_12HR))
                    .Rates_dNDF_30HR = moGlobalGen.CSng1("" & oFeedData_II(msRates_dNDF_30HR))
                    .Rates_dNDF_120HR = moGlobalGen.CSng1("" & oFeedData_II(msRates_dNDF_120HR))
                    .Rates_dNDF_240HR = moGlobalGen.CSng1("" & oFeedData_II(msRates_dNDF_240HR))
                    .Rates_dNDF_72HR = moGlobalGen.CSng1("" & oFeedData_II(msRates_dNDF_72HR))
                    ' Same empty-cell rule as above: a blank or DBNull cell sets the flag to
                    ' False.
                    If "" & oFeedData_II(msRates_Use_UN_Ross) <> "" Then
                        .Rates_Use_UN_Ross = CBool(oFeedData_II(msRates_Use_UN_Ross))
                    Else
                        .Rates_Use_UN_Ross = False
                    End If
                    ' RUN and IUN values are read whatever the flag holds, so they are stored even
                    ' when the flag is False.
                    .Rates_RUN_Ross = moGlobalGen.CSng1("" & oFeedData_II(msRates_RUN_Ross))
                    .Rates_IUN_Ross = moGlobalGen.CSng1("" & oFeedData_II(msRates_IUN_Ross))
                End If

            End With

            Result = True
        Catch ex As Exception
            ' Same failure path, with the rates message prefix.
            msErrorMessage = GetLangString(116) & GetLangString(174) ' Error assigning Rates chem components
            moException.HandleException(ex)
        Finally
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Reads fatty acid fields for entry iIndex from the main row, then reads DHA and EPA from
    ''' whichever row carries them. The main row wins when both do.
    ''' </summary>
    Private Function AssignChemicalComponents_FAT(ByVal oDataRow As DataRow, _
                                                    ByVal oFeedData_II As DataRow, _
                                                    ByVal iIndex As Integer) As Boolean
        Dim Result As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)
                If oDataRow IsNot Nothing Then
                    .FAT_C12_0 = moGlobalGen.CSng1("" & oDataRow(msFAT_C12_0))
                    .FAT_C14_0 = moGlobalGen.CSng1("" & oDataRow(msFAT_C14_0))
                    .FAT_C16_0 = moGlobalGen.CSng1("" & oDataRow(msFAT_C16_0))
                    .FAT_C16_1 = moGlobalGen.CSng1("" & oDataRow(msFAT_C16_1))
                    .FAT_C18_0 = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_0))
                    .FAT_C18_1_Trans = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_1_Trans))
                    .FAT_C18_1_Cis = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_1_Cis))
                    .FAT_C18_2 = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_2))
                    .FAT_C18_3 = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_3))
                    .FAT_EE = moGlobalGen.CSng1("" & oDataRow(msFAT_EE))
                    .FAT_Glycerol = moGlobalGen.CSng1("" & oDataRow(msFAT_Glycerol))
                    .FAT_Other_Lipid = moGlobalGen.CSng1("" & oDataRow(msFAT_Other_Lipid))
                    ' TFA on a DM basis is read only for feed-library sources, matching the
                    ' soluble-fiber rule. For other sources it keeps its prior value.
                    If muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                        .FAT_TFA_DM = moGlobalGen.CSng1("" & oDataRow(msFAT_TFA_DM))
                    End If
                    .FAT_TFA_EE = moGlobalGen.CSng1("" & oDataRow(msFAT_TFA_EE))
                End If

                ' DHA and EPA come from the second row only when its table has a DHA column, and
                ' EPA is assumed to exist alongside it.
                If oFeedData_II IsNot Nothing Then
                    If oFeedData_II.Table.Columns.Contains(msFAT_DHA) = True Then
                        .FAT_DHA = moGlobalGen.CSng1("" & oFeedData_II(msFAT_DHA))
                        .FAT_EPA = moGlobalGen.CSng1("" & oFeedData_II(msFAT_EPA))
                    End If

                End If

                ' This runs after the second-row block, so when the main row's table has a C18_4
                ' column, its DHA and EPA overwrite the second-row values. For example, DHA 0.5
                ' from the second row and 0.7 from the main row ends as 0.7. DHA, EPA and DPA
                ' columns must exist with C18_4.
                If oDataRow IsNot Nothing AndAlso oDataRow.Table.Columns.Contains(msFAT_C18_4) = True Then
                    .FAT_DHA = moGlobalGen.CSng1("" & oDataRow(msFAT_DHA))
                    .FAT_EPA = moGlobalGen.CSng1("" & oDataRow(msFAT_EPA))
                    .FAT_C18_4 = moGlobalGen.CSng1("" & oDataRow(msFAT_C18_4))
                    .FAT_DPA = moGlobalGen.CSng1("" & oDataRow(msFAT_DPA))
                End If

            End With

            ' Reached only after both row blocks and the C18_4 block finish without an exception.
            Result = True
        Catch ex As Exception
            ' Same failure path, with the fat message prefix. Fields assigned before the failure
            ' are not rolled back.
            msErrorMessage = GetLangString(104) & GetLangString(174) ' Error assigning FAT chem component
            moException.HandleException(ex)
        Finally
        End Try

        Return Result
    End Function



#End Region

End Class
