' Copies one imported text value into one field of a feed's chemical components, with a separate
' routine for each component group: amino acids, vitamins and organic minerals, rates and
' digestion values, IDS carbohydrate and protein fractions, and IDS fatty acids. Each routine
' compares the component name with the cConstantsChemcalComponents constants, converts the text
' through moGlobalGen and writes the matching field. The routines share only the class's
' moGlobalGen converter and moException handler, keep no state between calls and need no call
' order, so a repeated call for the same name simply overwrites that field. With Option Strict
' Off, each converter's result is converted implicitly to the property's type at the assignment.
Option Strict Off
Option Explicit On

Partial Public Class cImportExportFeeds
    Inherits cFeed

#Region "JALNENEX"

    ''' <summary>
    ''' Sets at most one field of oCol's chemical components: the one whose constant equals
    ''' sJALNENEXComp. There is no Case Else, so a name matching none of the amino acid constants
    ''' changes nothing and raises no error, and passing a component from another group here is
    ''' harmless.
    ''' </summary>
    Private Sub AssignAAValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String) '11/16/11 added AAs
        ' Everything, including the walk through oCol.oFeedDetails.oChemicalComponents, runs
        ' inside this Try, so a Nothing anywhere along that chain raises a NullReferenceException
        ' that lands in the Catch below instead of leaving this method directly.
        Try
            'ABOUT THIS FUNCTION: Assign imported AA feed component values to appropriate mapped feed comp from the SSI results log file. 

            Select Case sJALNENEXComp
                ' Select Case tests the cases from top to bottom and runs only the first match, so
                ' if two constants ever held the same string, only the earlier field would be
                ' written. String matching follows the Option Compare setting, which this file
                ' leaves unset, so whether case differences match depends on the project default.
                Case cConstantsChemcalComponents.AA_MET
                    oCol.oFeedDetails.oChemicalComponents.AA_MET = moGlobalGen.CSng1(sResultValue)
                ' For example, with sJALNENEXComp equal to cConstantsChemcalComponents.AA_LYS and
                ' sResultValue "5.2", only AA_LYS receives CSng1("5.2") and every other amino acid
                ' field keeps its value.
                Case cConstantsChemcalComponents.AA_LYS
                    oCol.oFeedDetails.oChemicalComponents.AA_LYS = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_ARG
                    oCol.oFeedDetails.oChemicalComponents.AA_ARG = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_THR
                    oCol.oFeedDetails.oChemicalComponents.AA_THR = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_LEU
                    oCol.oFeedDetails.oChemicalComponents.AA_LEU = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_ILE
                    oCol.oFeedDetails.oChemicalComponents.AA_ILE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_VAL
                    oCol.oFeedDetails.oChemicalComponents.AA_VAL = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_HIS
                    oCol.oFeedDetails.oChemicalComponents.AA_HIS = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_PHE
                    oCol.oFeedDetails.oChemicalComponents.AA_PHE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_TRP
                    oCol.oFeedDetails.oChemicalComponents.AA_TRP = moGlobalGen.CSng1(sResultValue)
                ' AA_Leucine, AA_Isoleucine and AA_Valine are fields separate from AA_LEU, AA_ILE
                ' and AA_VAL, and each is written only when the name equals its own constant; if
                ' such a pair of constants ever shared a value, the short-name case above would
                ' win under the first-match rule.
                Case cConstantsChemcalComponents.AA_Leucine
                    oCol.oFeedDetails.oChemicalComponents.AA_Leucine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_Isoleucine
                    oCol.oFeedDetails.oChemicalComponents.AA_Isoleucine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.AA_Valine
                    oCol.oFeedDetails.oChemicalComponents.AA_Valine = moGlobalGen.CSng1(sResultValue)
            End Select

        Catch ex As Exception
            ' When the conversion or assignment fails, the field keeps its prior value and nothing
            ' is returned to show it, so any reporting rests with HandleException.
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' This routine follows the same pattern as AssignAAValues for the vitamin group, which here
    ''' also holds chromium and the organic trace minerals. The five group routines can be tried
    ''' with the same name and only the matching one takes effect, provided the constants differ
    ''' across groups.
    ''' </summary>
    Private Sub AssignVITValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String) '7/20/11 added Vits
        Try
            'ABOUT THIS FUNCTION: Assign imported vitamin feed component values to appropriate mapped feed comp from the SSI results log file. 

            Select Case sJALNENEXComp
                ' Each case converts sResultValue afresh with CSng1. A new vitamin needs both a
                ' constant and a case here, or its imported value is dropped without notice.
                Case cConstantsChemcalComponents.Vit_Vitamin_A
                    oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_A = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Vitamin_D
                    oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_D = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Vitamin_E
                    oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_E = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Niacin
                    oCol.oFeedDetails.oChemicalComponents.Vit_Niacin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Biotin
                    oCol.oFeedDetails.oChemicalComponents.Vit_Biotin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Choline
                    oCol.oFeedDetails.oChemicalComponents.Vit_Choline = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Chromium
                    oCol.oFeedDetails.oChemicalComponents.Vit_Chromium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Chromium
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Chromium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Zinc
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Zinc = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Copper
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Copper = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Manganese
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Manganese = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Selenium
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Selenium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Organic_Cobalt
                    oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Cobalt = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Beta_Carotene
                    oCol.oFeedDetails.oChemicalComponents.Vit_Beta_Carotene = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Carotene
                    oCol.oFeedDetails.oChemicalComponents.Vit_Carotene = moGlobalGen.CSng1(sResultValue)
                ' Vit_Natural_Vit_E is a field separate from Vit_Vitamin_E and is set only when
                ' the name equals its own constant.
                Case cConstantsChemcalComponents.Vit_Natural_Vit_E
                    oCol.oFeedDetails.oChemicalComponents.Vit_Natural_Vit_E = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Thiamine
                    oCol.oFeedDetails.oChemicalComponents.Vit_Thiamine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Menadione
                    oCol.oFeedDetails.oChemicalComponents.Vit_Menadione = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Vit_C
                    oCol.oFeedDetails.oChemicalComponents.Vit_Vit_C = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Riboflavin
                    oCol.oFeedDetails.oChemicalComponents.Vit_Riboflavin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_PantothenicAcid
                    oCol.oFeedDetails.oChemicalComponents.Vit_PantothenicAcid = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Pyridoxine
                    oCol.oFeedDetails.oChemicalComponents.Vit_Pyridoxine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_FolicAcid
                    oCol.oFeedDetails.oChemicalComponents.Vit_FolicAcid = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Vit_Vit_B12
                    oCol.oFeedDetails.oChemicalComponents.Vit_Vit_B12 = moGlobalGen.CSng1(sResultValue)
            End Select

        Catch ex As Exception
            ' As in the other routines, a failure leaves the vitamin field unchanged and is
            ' reported only through HandleException.
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' This routine maps rate constants, NDF digestibility values and the Ross fields. Unlike the
    ''' other groups, two fields here go through cBool1 instead of CSng1, so a new case must use the
    ''' converter that matches its property; with Option Strict Off a mismatch still compiles and
    ''' converts implicitly at run time.
    ''' </summary>
    Private Sub AssignRATESValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String) '3/9/10 added RATES
        Try
            'ABOUT THIS FUNCTION: Assign imported RATES feed component values to appropriate mapped feed comp from the SSI results log file. 

            Select Case sJALNENEXComp
                ' The kd cases cover the carbohydrate fractions A1 to A4, B1 to B3 and C, then the
                ' protein fractions A, B1 to B3 and C, with one field per fraction.
                Case cConstantsChemcalComponents.Rates_CHO_A1_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A1_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_A2_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A2_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_A3_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A3_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_A4_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A4_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_B1_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B1_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_B2_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B2_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_B3_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B3_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_CHO_C_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_CHO_C_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_PRT_A_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_PRT_A_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_PRT_B1_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B1_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_PRT_B2_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B2_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_PRT_B3_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B3_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_PRT_C_kd
                    oCol.oFeedDetails.oChemicalComponents.Rates_PRT_C_kd = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_uNDF_For_CHO_C
                    ' Rates_uNDF_For_CHO_C is read with cBool1, so which text counts as True is
                    ' decided by that converter rather than here.
                    oCol.oFeedDetails.oChemicalComponents.Rates_uNDF_For_CHO_C = moGlobalGen.cBool1(sResultValue)
                Case cConstantsChemcalComponents.Rates_dNDF_12HR
                    oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_12HR = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_dNDF_30HR
                    oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_30HR = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_dNDF_120HR
                    oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_120HR = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_dNDF_240HR
                    oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_240HR = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_Use_UN_Ross
                    ' Rates_Use_UN_Ross is also read with cBool1, while the two Ross values that
                    ' follow are read as numbers with CSng1.
                    oCol.oFeedDetails.oChemicalComponents.Rates_Use_UN_Ross = moGlobalGen.cBool1(sResultValue)
                Case cConstantsChemcalComponents.Rates_RUN_Ross
                    oCol.oFeedDetails.oChemicalComponents.Rates_RUN_Ross = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Rates_IUN_Ross
                    oCol.oFeedDetails.oChemicalComponents.Rates_IUN_Ross = moGlobalGen.CSng1(sResultValue)
                ' The 72-hour value sits after the Ross cases rather than with the other dNDF
                ' times. Its position matters only if two constants share a string.
                Case cConstantsChemcalComponents.Rates_dNDF_72HR
                    oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_72HR = moGlobalGen.CSng1(sResultValue)
            End Select

        Catch ex As Exception
            ' A failed conversion here leaves the rate or flag field at its prior value.
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' This routine follows the same pattern for IDS digestibility, using the same fraction labels
    ''' as the kd cases in AssignRATESValues but writing the IDS_*_ID fields. oCol is passed ByRef
    ''' but only its members are written, so ByRef matters only if ImportedFeedsDetails is a
    ''' structure, where it makes the writes reach the caller's copy.
    ''' </summary>
    Private Sub AssignIDsChoProalues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String) 'Added 3/26/12, changed to IDS 3/29/12
        Try
            'ABOUT THIS FUNCTION: Assign imported IDS CHO and Protein  feed component values to appropriate mapped feed comp from the SSI results log file. 

            Select Case sJALNENEXComp
                ' Every case in this group converts with CSng1, since none of its fields is a
                ' flag.
                Case cConstantsChemcalComponents.IDS_CHO_A1_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A1_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_A2_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A2_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_A3_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A3_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_A4_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A4_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_B1_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B1_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_B2_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B2_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_B3_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B3_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_CHO_C_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_CHO_C_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_PRT_A_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_PRT_A_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_PRT_B1_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B1_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_PRT_B2_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B2_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_PRT_B3_ID
                    oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B3_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDS_PRT_C_ID
                    ' The protein C fraction is the last case. A name with no matching IDS
                    ' constant leaves every field in the group untouched.
                    oCol.oFeedDetails.oChemicalComponents.IDS_PRT_C_ID = moGlobalGen.CSng1(sResultValue)

            End Select
        Catch ex As Exception
            ' A failure leaves the IDS field at its prior value, and the caller sees no sign of it
            ' apart from what HandleException does.
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' This routine follows the same pattern for IDS fatty-acid values. Besides the single acids
    ''' from C12 through C18:4 and DHA, EPA and DPA, the group carries fields for overall fat, other
    ''' lipid, lipolysis rate and an adjustment factor, all read with CSng1.
    ''' </summary>
    Private Sub AssignIDs_FAsValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String) 'Added 3/26/12, changed to IDS 3/29/12
        Try
            'ABOUT THIS FUNCTION: Assign imported IDS fatty acid feed component values to appropriate mapped feed comp from the SSI results log file. 

            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.IDFA_FAT
                    oCol.oFeedDetails.oChemicalComponents.IDFA_FAT = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C12_0
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C12_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C14_0
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C14_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C16_0
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C16_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C16_1
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C16_1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C18_0
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_0 = moGlobalGen.CSng1(sResultValue)
                ' C18:1 has separate trans and cis fields, and each is matched only by its own
                ' constant.
                Case cConstantsChemcalComponents.IDFA_C18_1_Trans
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_1_Trans = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C18_1_Cis
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_1_Cis = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C18_2
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C18_3
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_3 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_OtherLipid_ID
                    oCol.oFeedDetails.oChemicalComponents.IDFA_OtherLipid_ID = moGlobalGen.CSng1(sResultValue)
                ' IDFA_Lipolysis_Rate and IDFA_Adj_Factor belong to this group even though they
                ' are not single acids, so their names must be sent to this routine for the values
                ' to be stored.
                Case cConstantsChemcalComponents.IDFA_Lipolysis_Rate
                    oCol.oFeedDetails.oChemicalComponents.IDFA_Lipolysis_Rate = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_Adj_Factor
                    oCol.oFeedDetails.oChemicalComponents.IDFA_Adj_Factor = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_C18_4_ID
                    oCol.oFeedDetails.oChemicalComponents.IDFA_C18_4_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_DHA_ID
                    oCol.oFeedDetails.oChemicalComponents.IDFA_DHA_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_EPA_ID
                    oCol.oFeedDetails.oChemicalComponents.IDFA_EPA_ID = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.IDFA_DPA_ID
                    oCol.oFeedDetails.oChemicalComponents.IDFA_DPA_ID = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' As elsewhere, a failure leaves the fatty-acid field unchanged and shows up only
            ' through HandleException.
            moException.HandleException(ex)

        End Try
    End Sub

#End Region

End Class
