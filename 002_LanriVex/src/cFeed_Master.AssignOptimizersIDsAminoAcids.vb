' Copies one DataRow's optimizer bounds, component IDs, bioavailability factors and amino-acid
' values into the chemical-component entry at a given index of FeedChemicalComponent. Each cell is
' converted to a Single with moGlobalGen.CSng1. All four functions share one shape. Each opens the
' entry with a With block and skips every assignment when the row is Nothing. Each reports True
' once the block finishes; on any exception it stores a language string in msErrorMessage, hands
' the exception to moException and reports False. Only the optimizer function reads shared
' settings: muSourceToGetFeeds, the current unit and mbSkipUnitConversion decide which columns it
' reads and whether values pass through ConvertValueToEnglishUnit.
Option Strict Off
Option Explicit On

Imports SharedDataEntity.Feed
Imports CANNUTRIENTEXPSOLV_NET

Partial Public Class cFeed_Master
    Inherits cFeed
#Region "OPTIMIZER"
    '---------------------------------------------------------------------------------------
    ' Procedure : AssignChemicalComponents_Optimizers
    ' DateTime  : 12/05/2008
    ' Purpose   : To assign chemical components from a datarow to this object
    '---------------------------------------------------------------------------------------
    Friend Function AssignChemicalComponents_Optimizers(ByVal oDataRow As System.Data.DataRow, _
                                                        ByVal iIndex As Integer) As Boolean

        ' Stays False unless the With block runs to its end, so the Finally block reports False
        ' for any exception raised while reading or assigning.
        Dim bRetVal As Boolean = False
        ' Scratch holder for the raw value read from a cell before it is converted; the conversion
        ' branch reuses it for every field.
        Dim fTempVal As Single = 0
        ' Decides whether the six optimizer groups LS, LG, DS, DG, GS and GG are read; the If
        ' below always overwrites this starting value.
        Dim bFromDb As Boolean = True

        Try
            ' Only rows from the feed library are checked for the extra columns. For any other
            ' source the row is expected to carry all 36 optimizer columns, and a missing one
            ' makes the DataRow indexer throw, so the function returns False.
            If muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                ' The LS default column alone stands for all six extra groups. For example, a
                ' library row without it sets bFromDb to False, so 18 fields are assigned (DC, DP,
                ' GF, LBC, LDC and RH, three each) and the other 18 keep whatever values the entry
                ' already held.
                If oDataRow.Table.Columns.Contains(msOptimize_LS_default) Then
                    bFromDb = True
                Else
                    bFromDb = False
                End If
            Else
                bFromDb = True
            End If

            ' The With target is evaluated once; an index the component collection rejects throws
            ' here and lands in the Catch block.
            With FeedChemicalComponent(iIndex)
                ' A Nothing row assigns nothing but still lets the function return True, leaving
                ' the entry as it was.
                If (Not oDataRow Is Nothing) Then
                    ' Values are copied unchanged when the program is in metric units or when
                    ' mbSkipUnitConversion is set; otherwise every value passes through
                    ' ConvertValueToEnglishUnit. VB's Or evaluates both operands here, not just
                    ' the first.
                    If cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Or mbSkipUnitConversion Then
                        ' Concatenating with the empty string turns each cell, including a
                        ' database null, into a string before CSng1 parses it, so CSng1 is never
                        ' handed a DBNull object directly.
                        .Optimize_DC_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_default))
                        .Optimize_DC_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_Max))
                        .Optimize_DC_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_Min))
                        .Optimize_DP_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_default))
                        .Optimize_DP_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_Max))
                        .Optimize_DP_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_Min))
                        .Optimize_GF_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_default))
                        .Optimize_GF_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_Max))
                        .Optimize_GF_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_Min))
                        .Optimize_LBC_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_default))
                        .Optimize_LBC_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_Max))
                        .Optimize_LBC_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_Min))
                        .Optimize_LDC_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_default))
                        .Optimize_LDC_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_Max))
                        .Optimize_LDC_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_Min))
                        .Optimize_RH_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_default))
                        .Optimize_RH_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_Max))
                        .Optimize_RH_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_Min))
                        ' The same column-presence flag gates this block in both unit branches, so
                        ' metric and English loading read identical column sets.
                        If bFromDb Then
                            .Optimize_LS_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_default))
                            .Optimize_LS_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_Max))
                            .Optimize_LS_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_Min))
                            .Optimize_LG_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_default))
                            .Optimize_LG_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_Max))
                            .Optimize_LG_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_Min))
                            .Optimize_DS_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_default))
                            .Optimize_DS_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_Max))
                            ' Optimize_Ds_Min differs from its siblings only in letter case;
                            ' Visual Basic names are case-insensitive, so it is the same member
                            ' the conversion branch assigns.
                            .Optimize_Ds_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_Min))
                            .Optimize_DG_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_default))
                            .Optimize_DG_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_Max))
                            .Optimize_DG_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_Min))
                            .Optimize_GS_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_default))
                            .Optimize_GS_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_Max))
                            .Optimize_GS_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_Min))
                            .Optimize_GG_Default = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_default))
                            .Optimize_GG_Max = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_Max))
                            .Optimize_GG_Min = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_Min))
                        End If
                    Else
                        ' Each value is parsed first and converted second, always with
                        ' ConverionFor.ForOther, so every default, maximum and minimum gets the
                        ' same conversion whatever its group.
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_default))
                        .Optimize_DC_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_Max))
                        .Optimize_DC_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DC_Min))
                        .Optimize_DC_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_default))
                        .Optimize_DP_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_Max))
                        .Optimize_DP_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DP_Min))
                        .Optimize_DP_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_default))
                        .Optimize_GF_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_Max))
                        .Optimize_GF_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GF_Min))
                        .Optimize_GF_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_default))
                        .Optimize_LBC_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_Max))
                        .Optimize_LBC_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LBC_Min))
                        .Optimize_LBC_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_default))
                        .Optimize_LDC_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_Max))
                        .Optimize_LDC_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LDC_Min))
                        .Optimize_LDC_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_default))
                        .Optimize_RH_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_Max))
                        .Optimize_RH_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_RH_Min))
                        .Optimize_RH_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        ' Mirrors the gate in the metric branch, so when the LS column is absent
                        ' from a library row the 18 skipped fields are also left untouched while
                        ' converting.
                        If bFromDb Then
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_default))
                            .Optimize_LS_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_Max))
                            .Optimize_LS_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LS_Min))
                            .Optimize_LS_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_default))
                            .Optimize_LG_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_Max))
                            .Optimize_LG_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_LG_Min))
                            .Optimize_LG_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_default))
                            .Optimize_DS_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_Max))
                            .Optimize_DS_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DS_Min))
                            .Optimize_Ds_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_default))
                            .Optimize_DG_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_Max))
                            .Optimize_DG_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_DG_Min))
                            .Optimize_DG_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_default))
                            .Optimize_GS_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_Max))
                            .Optimize_GS_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GS_Min))
                            .Optimize_GS_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_default))
                            .Optimize_GG_Default = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_Max))
                            .Optimize_GG_Max = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                            fTempVal = moGlobalGen.CSng1("" & oDataRow(msOptimize_GG_Min))
                            .Optimize_GG_Min = ConvertValueToEnglishUnit(fTempVal, mGlobal.ConverionFor.ForOther)
                        End If
                    End If

                End If
            End With


            ' Reached only when every read and assignment succeeded, or when the row was Nothing.
            ' A throw partway through leaves the fields assigned before it with their new values
            ' and the rest unchanged.
            bRetVal = True
        Catch ex As Exception
            ' Each of the four functions uses its own language-string index, so msErrorMessage
            ' tells which group of values failed to load.
            msErrorMessage = mGlobal.GetLangString(112)
            moException.HandleException(ex)
        Finally
            ' Assigning the function name in Finally sets the return value on both the success and
            ' the exception path; the exception itself is not rethrown.
            AssignChemicalComponents_Optimizers = bRetVal
        End Try
    End Function
#End Region
    '---------------------------------------------------------------------------------------
    ' Procedure : AssignChemicalComponents_IDs
    ' DateTime  : 12/03/2008
    ' Purpose   : To assign chemical component IDs from a datarow to this object
    '---------------------------------------------------------------------------------------
    '
#Region "Import Feeds Error, Chanding dbl data type to sng, As trying to insert 68953.378131 to single"
    ''' <summary>
    ''' Copies the thirteen carbohydrate and protein ID columns of the row into the entry, each
    ''' stored as a Single through CSng1. A Single keeps about seven significant digits, so longer
    ''' values are rounded when stored.
    ''' </summary>
    Private Function AssignChemicalComponents_IDs(ByVal oDataRow As System.Data.DataRow, _
                                                  ByVal iIndex As Integer) As Boolean
        Dim bRetVal As Boolean = False
        Try
            ' The entry is chosen by the same index convention as the optimizer function, so both
            ' functions fill the same component when called with the same index.
            With FeedChemicalComponent(iIndex)

                ' As with the optimizers, a Nothing row leaves every ID field unchanged and the
                ' function still reports True.
                If (Not oDataRow Is Nothing) Then
                    .IDS_CHO_A1_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_A1_ID))
                    .IDS_CHO_A2_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_A2_ID))
                    .IDS_CHO_A3_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_A3_ID))
                    .IDS_CHO_A4_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_A4_ID))
                    .IDS_CHO_B1_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_B1_ID))
                    .IDS_CHO_B2_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_B2_ID))
                    .IDS_CHO_B3_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_B3_ID))
                    .IDS_CHO_C_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_CHO_C_ID))
                    ' The property names use PRT while the column-name fields use PROT; each
                    ' property reads the column field listed beside it, one to one.
                    .IDS_PRT_A_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_PROT_A_ID))
                    .IDS_PRT_B1_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_PROT_B1_ID))
                    .IDS_PRT_B2_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_PROT_B2_ID))
                    .IDS_PRT_B3_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_PROT_B3_ID))
                    .IDS_PRT_C_ID = moGlobalGen.CSng1("" & oDataRow(msIDS_PROT_C_ID))
                End If

            End With

            ' Set only after all thirteen assignments complete; a missing column makes the DataRow
            ' indexer throw, the remaining fields stay as they were, and the function returns
            ' False.
            bRetVal = True
        Catch ex As Exception
            ' Language-string index specific to the ID load, set before the exception is passed on
            ' to moException.
            msErrorMessage = mGlobal.GetLangString(113)
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_IDs = bRetVal
        End Try
    End Function
#End Region
    '---------------------------------------------------------------------------------------
    ' Procedure : AssignChemicalComponents_BioAvails
    ' DateTime  : 12/03/2008
    ' Purpose   : To assign chemical components bio avails from a datarow to this object
    '---------------------------------------------------------------------------------------
    '
    Private Function AssignChemicalComponents_BioAvails(ByVal oDataRow As System.Data.DataRow, _
                                                        ByVal iIndex As Integer) As Boolean
        ' Follows the same success contract as the other functions: True after the With block
        ' completes, False after any exception.
        Dim bRetVal As Boolean = False
        Try
            ' Nineteen bioavailability fields are read, one per column. Unlike the optimizer
            ' bounds, none of them is converted, whatever the current unit setting.
            With FeedChemicalComponent(iIndex)
                If (Not oDataRow Is Nothing) Then
                    .BioAvails_Ca = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Ca))
                    .BioAvails_CL = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Cl))
                    .BioAvails_CO = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Co))
                    .BioAvails_CU = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Cu))
                    .BioAvails_FE = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Fe))
                    .BioAvails_I = moGlobalGen.CSng1("" & oDataRow(msBioAvails_I))
                    ' The INOUTTED property names pair with the Inputted column-name fields; the
                    ' two DCAD values come from separate columns and are stored independently.
                    .BioAvails_INOUTTED_DCAD1 = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Inputted_DCAD1))
                    .BioAvails_INOUTTED_DCAD2 = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Inputted_DCAD2))
                    .BioAvails_K = moGlobalGen.CSng1("" & oDataRow(msBioAvails_K))
                    .BioAvails_Mg = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Mg))
                    .BioAvails_MN = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Mn))
                    .BioAvails_Na = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Na))
                    .BioAvails_P = moGlobalGen.CSng1("" & oDataRow(msBioAvails_P))
                    .BioAvails_S = moGlobalGen.CSng1("" & oDataRow(msBioAvails_S))
                    .BioAvails_SE = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Se))
                    .BioAvails_VIT_A = moGlobalGen.CSng1("" & oDataRow(msBioAvails_VitA))
                    .BioAvails_VIT_D = moGlobalGen.CSng1("" & oDataRow(msBioAvails_VitD))
                    .BioAvails_VIT_E = moGlobalGen.CSng1("" & oDataRow(msBioAvails_VitE))
                    .BioAvails_ZN = moGlobalGen.CSng1("" & oDataRow(msBioAvails_Zn))
                End If
            End With

            ' Marks success only after all nineteen assignments; a row lacking any listed column
            ' throws and ends up in the Catch block instead.
            bRetVal = True
        Catch ex As Exception
            msErrorMessage = mGlobal.GetLangString(114)
            moException.HandleException(ex)
        Finally
            ' The Boolean is only a success flag; the loaded values live in the
            ' FeedChemicalComponent entry.
            AssignChemicalComponents_BioAvails = bRetVal
        End Try
    End Function
    '---------------------------------------------------------------------------------------
    ' Procedure : AssignChemicalComponents_AmioAcids
    ' DateTime  : 12/03/2008
    ' Purpose   : To assign chemical components amino acids from a datarow to this object
    '---------------------------------------------------------------------------------------
    '
    Private Function AssignChemicalComponents_AmioAcids(ByVal oDataRow As System.Data.DataRow, _
                                                        ByVal iFeedChemIndex As Integer) As Boolean

        ' As in the other three functions, the flag becomes True only after the With block
        ' finishes.
        Dim bRetVal As Boolean = False

        Try
            ' iFeedChemIndex plays the same role as iIndex in the other three functions: it
            ' selects which FeedChemicalComponent entry receives the values.
            With FeedChemicalComponent(iFeedChemIndex)
                ' A Nothing row assigns no amino-acid values and the function still returns True.
                If (Not oDataRow Is Nothing) Then
                    ' Amino-acid values are copied as parsed, with no unit conversion in either
                    ' unit setting.
                    .AA_ARG = moGlobalGen.CSng1("" & oDataRow(msAA_ARG))
                    .AA_HIS = moGlobalGen.CSng1("" & oDataRow(msAA_HIS))
                    .AA_ILE = moGlobalGen.CSng1("" & oDataRow(msAA_ILE))
                    .AA_LEU = moGlobalGen.CSng1("" & oDataRow(msAA_LEU))
                    .AA_LYS = moGlobalGen.CSng1("" & oDataRow(msAA_LYS))
                    .AA_MET = moGlobalGen.CSng1("" & oDataRow(msAA_MET))
                    .AA_PHE = moGlobalGen.CSng1("" & oDataRow(msAA_PHE))
                    .AA_THR = moGlobalGen.CSng1("" & oDataRow(msAA_THR))
                    .AA_TRP = moGlobalGen.CSng1("" & oDataRow(msAA_TRP))
                    .AA_VAL = moGlobalGen.CSng1("" & oDataRow(msAA_VAL))
                    ' AA_Leucine, AA_Isoleucine and AA_Valine are filled from their own columns,
                    ' separate from AA_LEU, AA_ILE and AA_VAL, so each pair can hold different
                    ' values.
                    .AA_Leucine = moGlobalGen.CSng1("" & oDataRow(msAA_Leucine))
                    .AA_Isoleucine = moGlobalGen.CSng1("" & oDataRow(msAA_Isoleucine))
                    .AA_Valine = moGlobalGen.CSng1("" & oDataRow(msAA_Valine))
                End If
            End With

            ' Reached only when all thirteen amino-acid assignments succeed or the row is Nothing.
            bRetVal = True
        Catch ex As Exception
            ' As in the other functions, msErrorMessage is set from a language string and the
            ' exception goes to moException rather than propagating to the caller.
            msErrorMessage = mGlobal.GetLangString(115)
            moException.HandleException(ex)
        Finally
            ' Setting the function name in Finally guarantees the flag is returned on both paths.
            AssignChemicalComponents_AmioAcids = bRetVal
        End Try
    End Function
End Class
