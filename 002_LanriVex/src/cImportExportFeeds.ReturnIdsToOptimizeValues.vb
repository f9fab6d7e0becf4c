' Reads one numeric field from a feed's chemical components, chosen by a component code string,
' and returns it as a Single. There is one lookup per group: carbohydrate and protein fractions,
' fatty acids, additives, bioavailability and optimization limits. Each lookup goes through
' oCol.oFeedDetails.oChemicalComponents and matches the code against constants in
' cConstantsChemcalComponents, so the caller picks the function by group and then passes the code.
' All five lookups share one contract: the value starts at zero, is set only by a matching Case,
' any exception goes to moException.HandleException, and the value is returned from a Finally
' block. A result of zero can therefore mean a stored zero, an unknown code or a failed read. The
' file also declares the per-instance state fields of the class and its parameterless constructor.
Imports SSI_Finance.BE.MultiCurrency
Imports System.Collections.ObjectModel
Imports SSI.CTS
Imports PriroZo.wcfLog

Partial Public Class cImportExportFeeds
    Inherits cFeed

    ''' <summary>
    ''' These message and path buffers start as empty strings rather than Nothing, and nothing in
    ''' this file writes to them.
    ''' </summary>
    Dim msErrorMessage As String = ""
    Dim msLogErrorMessage As String = ""
    Dim msFileNameToImport As String = ""
    Dim msFilePathToImport As String = ""

    Dim msMappingFileName As String = ""

    ''' <summary>
    ''' mbFetchMasterAlways starts True and mbAlreadyFetched starts False for each new instance;
    ''' this file only sets these defaults.
    ''' </summary>
    Dim mbFetchMasterAlways As Boolean = True
    Dim mbAlreadyFetched As Boolean = False

    ''' <summary>
    ''' Both collections are created with the instance, so they are non-null and empty before any
    ''' other member runs.
    ''' </summary>
    Dim muColComponentDetails As New Collection(Of ComponentDetails)
    Dim muColComponentCollection As New Collection(Of ChemComponents)
    Dim mbImportPriceFromXML As Boolean = False
    Dim mbChangeIngNameWithImportFile As Boolean = True
    Dim mbDuplicateMisMathcfound As Boolean = False
    Dim msDuplicateFeedsErrorMessage As String = ""

    ''' <summary>
    ''' The per-group index counters all start at zero on every new instance, and this file never
    ''' changes them.
    ''' </summary>
    Dim miGeneral_Index As Integer = 0
    Dim miPRT_Index As Integer = 0
    Dim miCHO_Index As Integer = 0
    Dim miFAT_Index As Integer = 0
    Dim miAA_Index As Integer = 0
    Dim miIDS_PRT_Index As Integer = 0
    Dim miIDS_FA_Index As Integer = 0
    Dim miRATES_Index As Integer = 0
    Dim miAdditives_Index As Integer = 0
    Dim miBioAvails_Index As Integer = 0
    Dim miMinerals_Index As Integer = 0
    Dim miVitamines_Index As Integer = 0
    Dim miOprtimzes_Index As Integer = 0
    Dim miMycotoxin_Index As Integer = 0
    ''' <summary>
    ''' The group name, component name and unit-conversion skip flag start empty or False here.
    ''' </summary>
    Dim msGrpName As String = ""
    Dim msJALNENEXCompName As String = ""
    Dim mbSkipUnitConversion As Boolean = False

    Dim msNutrient As String = ""
    Dim msComponentLogMessage As String = ""


    ''' <summary>
    ''' mbStop starts False with each new instance.
    ''' </summary>
    Dim msPriceFileToRead As String = ""
    Dim mbStop As Boolean = False


    ''' <summary>
    ''' Returns one carbohydrate or protein fraction value of the feed in oCol, picked by the
    ''' component code sJALNENEXComp. A code that matches no Case returns zero, and so does any
    ''' exception, including a null oCol, oFeedDetails or oChemicalComponents.
    ''' </summary>
    Private Function ReturnIDsChoProalues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single
        ' fValue stays zero unless a Case assigns it, so it is already the right result for the
        ' fall-through and exception paths.
        Dim fValue As Single = 0
        Try
            ' The code is compared with each constant in order, and the first equal one wins. For
            ' example, passing the value of IDS_PRT_B2_ID reads the same-named property. A
            ' fatty-acid code passes through all thirteen Cases untouched. Matching follows the
            ' Option Compare setting in effect for this file.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.IDS_CHO_A1_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A1_ID

                Case cConstantsChemcalComponents.IDS_CHO_A2_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A2_ID

                Case cConstantsChemcalComponents.IDS_CHO_A3_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A3_ID

                Case cConstantsChemcalComponents.IDS_CHO_A4_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_A4_ID

                Case cConstantsChemcalComponents.IDS_CHO_B1_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B1_ID

                Case cConstantsChemcalComponents.IDS_CHO_B2_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B2_ID

                Case cConstantsChemcalComponents.IDS_CHO_B3_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_B3_ID

                Case cConstantsChemcalComponents.IDS_CHO_C_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_CHO_C_ID

                Case cConstantsChemcalComponents.IDS_PRT_A_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_PRT_A_ID

                Case cConstantsChemcalComponents.IDS_PRT_B1_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B1_ID

                Case cConstantsChemcalComponents.IDS_PRT_B2_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B2_ID

                Case cConstantsChemcalComponents.IDS_PRT_B3_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_PRT_B3_ID

                Case cConstantsChemcalComponents.IDS_PRT_C_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDS_PRT_C_ID

            End Select
        Catch ex As Exception
            ' If moException is Nothing, this call throws. The Finally still runs, but that new
            ' exception leaves the function instead of a value being returned.
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name inside Finally makes fValue the returned value on
            ' both the normal path and the caught-exception path.
            ReturnIDsChoProalues = fValue
        End Try

    End Function

    ''' <summary>
    ''' Fatty-acid counterpart of ReturnIDsChoProalues, with the same zero default, the same
    ''' exception routing and the same Finally return. Its thirteen codes cover total fat, the
    ''' listed carbon-chain fractions, other lipid, lipolysis rate and the adjustment factor.
    ''' </summary>
    Private Function ReturnIDs_FAsValues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single
        Dim fValue As Single = 0

        Try

            ' Each Case reads the property that has the same name as its constant. For example,
            ' the IDFA_C18_1_Cis code returns IDFA_C18_1_Cis and never the Trans value. Any code
            ' outside these thirteen returns zero.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.IDFA_FAT
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_FAT

                Case cConstantsChemcalComponents.IDFA_C12_0
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C12_0

                Case cConstantsChemcalComponents.IDFA_C14_0
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C14_0

                Case cConstantsChemcalComponents.IDFA_C16_0
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C16_0

                Case cConstantsChemcalComponents.IDFA_C16_1
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C16_1

                Case cConstantsChemcalComponents.IDFA_C18_0
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C18_0

                Case cConstantsChemcalComponents.IDFA_C18_1_Trans
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C18_1_Trans

                Case cConstantsChemcalComponents.IDFA_C18_1_Cis
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C18_1_Cis

                Case cConstantsChemcalComponents.IDFA_C18_2
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C18_2

                Case cConstantsChemcalComponents.IDFA_C18_3
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_C18_3

                Case cConstantsChemcalComponents.IDFA_OtherLipid_ID
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_OtherLipid_ID

                Case cConstantsChemcalComponents.IDFA_Lipolysis_Rate
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_Lipolysis_Rate

                Case cConstantsChemcalComponents.IDFA_Adj_Factor
                    fValue = oCol.oFeedDetails.oChemicalComponents.IDFA_Adj_Factor

            End Select
        Catch ex As Exception
            ' The exception is handed on rather than rethrown, so callers see only the zero (or
            ' partial) fValue, never the error itself.
            moException.HandleException(ex)
        Finally
            ' Returning from Finally means the caller cannot tell a failed read from a stored
            ' zero.
            ReturnIDs_FAsValues = fValue
        End Try

    End Function

    ''' <summary>
    ''' Looks up one of fifteen additive amounts for the feed, following the same zero-default and
    ''' Finally-return pattern as the other lookups in this file.
    ''' </summary>
    Private Function ReturnAdditivesValues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single
        Dim fValue As Single = 0
        Try
            ' Each of the fifteen Cases copies the same-named additive property. Codes from other
            ' groups, such as a bioavailability code, fall through and leave zero.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.ADDITIVES_Monensin
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Monensin

                Case cConstantsChemcalComponents.ADDITIVES_Lasalocid
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Lasalocid

                Case cConstantsChemcalComponents.ADDITIVES_Decoquinate
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Decoquinate

                Case cConstantsChemcalComponents.ADDITIVES_Yeast
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Yeast

                Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Beta_Agonist

                Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Virginiamycin

                Case cConstantsChemcalComponents.ADDITIVES_Aureomycin
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Aureomycin

                Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Chlortetracycline

                Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Oxytetracycline

                Case cConstantsChemcalComponents.ADDITIVES_Salinomycin
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Salinomycin

                Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Zinc_Bacitracin

                Case cConstantsChemcalComponents.ADDITIVES_Enzymes
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Enzymes

                Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Toxin_Binders

                Case cConstantsChemcalComponents.ADDITIVES_Flavor
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Flavor

                Case cConstantsChemcalComponents.ADDITIVES_Pigment
                    fValue = oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Pigment

            End Select
        Catch ex As Exception
            ' An exception from any step of the property chain, such as a null oFeedDetails, is
            ' routed here and the zero default is kept.
            moException.HandleException(ex)
        Finally
            ReturnAdditivesValues = fValue
        End Try

    End Function

    ''' <summary>
    ''' Looks up one of nineteen bioavailability values: the mineral entries, the three vitamin
    ''' entries and the two DCAD entries. It follows the same contract as the other group lookups.
    ''' </summary>
    Private Function ReturnBioAvailsValues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single
        Dim fValue As Single = 0
        Try
            ' Matching is by exact code against each constant in turn, so a caller must pass the
            ' bioavailability constant, not a nutrient code from another group.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.BioAvails_Ca
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_Ca

                Case cConstantsChemcalComponents.BioAvails_P
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_P

                Case cConstantsChemcalComponents.BioAvails_Mg
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_Mg

                Case cConstantsChemcalComponents.BioAvails_K
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_K

                Case cConstantsChemcalComponents.BioAvails_S
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_S

                Case cConstantsChemcalComponents.BioAvails_Na
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_Na

                Case cConstantsChemcalComponents.BioAvails_CL
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_CL

                Case cConstantsChemcalComponents.BioAvails_FE
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_FE

                Case cConstantsChemcalComponents.BioAvails_ZN
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_ZN

                Case cConstantsChemcalComponents.BioAvails_CU
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_CU

                Case cConstantsChemcalComponents.BioAvails_ms
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_MN

                Case cConstantsChemcalComponents.BioAvails_SE
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_SE

                Case cConstantsChemcalComponents.BioAvails_CO
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_CO

                Case cConstantsChemcalComponents.BioAvails_I
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_I

                Case cConstantsChemcalComponents.BioAvails_VIT_A
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_A

                Case cConstantsChemcalComponents.BioAvails_VIT_D
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_D

                Case cConstantsChemcalComponents.BioAvails_VIT_E
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_E

                ' The two DCAD codes read their own same-named properties, so DCAD1 and DCAD2 are
                ' kept apart.
                Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_INOUTTED_DCAD1

                Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2
                    fValue = oCol.oFeedDetails.oChemicalComponents.BioAvails_INOUTTED_DCAD2
            End Select
        Catch ex As Exception
            ' Errors are reported but not rethrown, so the Finally below still returns whatever
            ' fValue held, which is zero when the read itself failed.
            moException.HandleException(ex)
        Finally
            ReturnBioAvailsValues = fValue
        End Try

    End Function

    ''' <summary>
    ''' Looks up one optimization limit. There are six groups (LDC, LBC, DC, RH, GF, DP), each with
    ''' Default, Min, Max, Safe_Max and Safe_Min codes, for thirty Cases in all.
    ''' </summary>
    Private Function ReturnOptimizeValues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single

        Dim fValue As Single = 0
        Try
            ' The code picks both the group and the limit kind at once. For example,
            ' Optimize_RH_Safe_Min returns only that property. Any code outside the thirty returns
            ' zero.
            Select Case sJALNENEXComp

                ' LDC limits, in the order Default, Min, Max, Safe_Max, Safe_Min; every later
                ' group repeats this order.
                Case cConstantsChemcalComponents.Optimize_LDC_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Default

                Case cConstantsChemcalComponents.Optimize_LDC_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Min

                Case cConstantsChemcalComponents.Optimize_LDC_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Max

                Case cConstantsChemcalComponents.Optimize_LDC_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Safe_Max

                Case cConstantsChemcalComponents.Optimize_LDC_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Safe_Min

                ' LBC limits, with the same five kinds as LDC.
                Case cConstantsChemcalComponents.Optimize_LBC_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Default

                Case cConstantsChemcalComponents.Optimize_LBC_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Min

                Case cConstantsChemcalComponents.Optimize_LBC_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Max

                Case cConstantsChemcalComponents.Optimize_LBC_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Safe_Max

                Case cConstantsChemcalComponents.Optimize_LBC_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Safe_Min

                ' DC limits, with the same five kinds.
                Case cConstantsChemcalComponents.Optimize_DC_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Default

                Case cConstantsChemcalComponents.Optimize_DC_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Min

                Case cConstantsChemcalComponents.Optimize_DC_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Max

                Case cConstantsChemcalComponents.Optimize_DC_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Safe_Max

                Case cConstantsChemcalComponents.Optimize_DC_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Safe_Min

                ' RH limits, with the same five kinds.
                Case cConstantsChemcalComponents.Optimize_RH_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Default

                Case cConstantsChemcalComponents.Optimize_RH_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Min

                Case cConstantsChemcalComponents.Optimize_RH_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Max

                Case cConstantsChemcalComponents.Optimize_RH_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Safe_Max

                Case cConstantsChemcalComponents.Optimize_RH_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Safe_Min

                ' GF limits, with the same five kinds.
                Case cConstantsChemcalComponents.Optimize_GF_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Default

                Case cConstantsChemcalComponents.Optimize_GF_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Min

                Case cConstantsChemcalComponents.Optimize_GF_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Max

                Case cConstantsChemcalComponents.Optimize_GF_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Safe_Max

                Case cConstantsChemcalComponents.Optimize_GF_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Safe_Min


                ' DP limits close the list. A new group would need its own five Cases in this same
                ' pattern.
                Case cConstantsChemcalComponents.Optimize_DP_Default
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Default

                Case cConstantsChemcalComponents.Optimize_DP_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Min

                Case cConstantsChemcalComponents.Optimize_DP_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Max

                Case cConstantsChemcalComponents.Optimize_DP_Safe_Max
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Safe_Max

                Case cConstantsChemcalComponents.Optimize_DP_Safe_Min
                    fValue = oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Safe_Min

            End Select
        Catch ex As Exception
            ' As in the other lookups, the exception is logged through moException and swallowed,
            ' so the zero default is what reaches the caller.
            moException.HandleException(ex)
        Finally
            ' The Finally assignment makes fValue the result whether the Select matched, fell
            ' through or was cut short by an exception.
            ReturnOptimizeValues = fValue
        End Try

    End Function

    ''' <summary>
    ''' The only constructor shown takes no arguments. It runs after the base constructor and after
    ''' the field initializers above, so all the defaults are in place before InitializeCommonObject
    ''' is called.
    ''' </summary>
    Public Sub New()
        InitializeCommonObject()
    End Sub


End Class
