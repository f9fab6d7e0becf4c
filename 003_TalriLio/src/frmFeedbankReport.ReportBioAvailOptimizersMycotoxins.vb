' Copies one stored value for one feed into one cell of the report section that is open at the
' time of the call. Each of the three helpers covers its own family of component keys:
' bioavailability values, optimizer default/maximum/minimum values, and mycotoxin values. Each one
' matches the key string against constants from the imported constants classes, reads the property
' of the same family from moUserFeedbank.FeedChemicalComponent(iFeedIndex), formats it with
' msNumberFormat and writes it at the given column and row. All three use the form's shared fields
' moReport, moUserFeedbank, msNumberFormat and moException, so the caller must position
' moReport.CurrentSection before it calls them. Exceptions are handled inside each helper and come
' back to the caller only as a False result.
Imports ElsaNix
Imports PriroZo
Imports LanriVex
Imports LanriVex.cConstantsFeedbank
Imports LanriVex.cConstantsChemcalComponents
Imports ElsaNix.cBorderLine

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"

#End Region

#Region "Main Feedbank Infomation Section"

#Region "Cost of Raw Materials"

    ''' <summary>
    ''' Writes the bioavailability value named by sChemicalComp for feed iFeedIndex into cell
    ''' (iRptColumnIndex, iReportRowIndex) of the current report section. It returns True when the
    ''' Select finishes without an exception, including when the key matches no case and nothing is
    ''' written. It returns False after an exception has been passed to moException.
    ''' </summary>
    Private Function FillChemicalComponent_BioAvails_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        ' Starts as False, so any exception before the success assignment leaves the result at
        ' False.
        Dim bResult As Boolean = False

        Try

            ' Cell writes go to whichever section moReport holds as current when the call runs, so
            ' the caller's section positioning decides where the value appears.
            With moReport.CurrentSection
                ' Matching compares the string values of the imported constants under the
                ' project's Option Compare setting. A key from another family, such as an
                ' optimizer or mycotoxin key, matches no case, so the cell keeps its earlier
                ' content.
                Select Case sChemicalComp
                    Case BioAvails_Ca
                        ' Format applies msNumberFormat to the numeric property. For example, if
                        ' msNumberFormat were "0.00", a stored 1.5 would be written as "1.50". The
                        ' same pattern formats every case below.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_Ca, msNumberFormat)
                    Case BioAvails_CL
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_CL, msNumberFormat)
                    Case BioAvails_CO
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_CO, msNumberFormat)
                    Case BioAvails_CU
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_CU, msNumberFormat)
                    Case BioAvails_FE
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_FE, msNumberFormat)
                    Case BioAvails_I
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_I, msNumberFormat)
                    ' The two INOUTTED_DCAD keys are separate cases, and each one reads its own
                    ' property.
                    Case BioAvails_INOUTTED_DCAD1
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_INOUTTED_DCAD1, msNumberFormat)
                    Case BioAvails_INOUTTED_DCAD2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_INOUTTED_DCAD2, msNumberFormat)
                    Case BioAvails_K
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_K, msNumberFormat)
                    Case BioAvails_Mg
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_Mg, msNumberFormat)
                    Case BioAvails_ms
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_MN, msNumberFormat)
                    Case BioAvails_Na
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_Na, msNumberFormat)
                    Case BioAvails_P
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_P, msNumberFormat)
                    Case BioAvails_S
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_S, msNumberFormat)
                    Case BioAvails_SE
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_SE, msNumberFormat)
                    Case BioAvails_VIT_A
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_A, msNumberFormat)
                    Case BioAvails_VIT_D
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_D, msNumberFormat)
                    Case BioAvails_VIT_E
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_VIT_E, msNumberFormat)
                    Case BioAvails_ZN
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).BioAvails_ZN, msNumberFormat)
                End Select

            End With
            ' This line is reached both when a case wrote a value and when no case matched, so
            ' True does not prove that a cell was filled.
            bResult = True

        Catch ex As Exception
            ' An out-of-range iFeedIndex or a bad cell position ends up here, together with any
            ' other failure inside the Select.
            bResult = False
            ' The exception goes to the shared handler and is not rethrown, so the caller sees the
            ' failure only as False.
            moException.HandleException(ex)
        Finally
            ' Assigning the function name inside Finally makes the returned value whatever bResult
            ' holds on either path.
            FillChemicalComponent_BioAvails_InReport = bResult
        End Try
    End Function

    ''' <summary>
    ''' Writes one optimizer value for feed iFeedIndex into the given cell of the current section.
    ''' There are eighteen keys: six groups (DC, DP, GF, RH, LDC, LBC), each with a Default, a Max
    ''' and a Min. The True/False result follows the same rules as the bioavailability helper.
    ''' </summary>
    Private Function FillChemicalComponent_Optimeze_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        ' Starts as False so that a failure path never reports success.
        Dim bResult As Boolean = False

        Try

            ' The target is the current section at call time, in the same way as for the other two
            ' helpers.
            With moReport.CurrentSection
                ' Only the eighteen Optimize_ constants are matched here. Any other key writes
                ' nothing and still returns True.
                Select Case sChemicalComp
                    Case Optimize_DC_Default
                        ' Each group's Default, Max and Min keys read the property with the same
                        ' name from the feed's component object, formatted with the shared
                        ' msNumberFormat.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DC_Default, msNumberFormat)
                    Case Optimize_DC_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DC_Max, msNumberFormat)
                    Case Optimize_DC_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DC_Min, msNumberFormat)
                    Case Optimize_DP_Default
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DP_Default, msNumberFormat)
                    Case Optimize_DP_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DP_Max, msNumberFormat)
                    Case Optimize_DP_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_DP_Min, msNumberFormat)
                    Case Optimize_GF_Default
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_GF_Default, msNumberFormat)
                    Case Optimize_GF_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_GF_Max, msNumberFormat)
                    Case Optimize_GF_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_GF_Min, msNumberFormat)
                    ' The RH, LDC and LBC groups repeat the same Default/Max/Min pattern as DC, DP
                    ' and GF above.
                    Case Optimize_RH_Default
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_RH_Default, msNumberFormat)
                    Case Optimize_RH_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_RH_Max, msNumberFormat)
                    Case Optimize_RH_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_RH_Min, msNumberFormat)
                    Case Optimize_LDC_Default
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LDC_Default, msNumberFormat)
                    Case Optimize_LDC_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LDC_Max, msNumberFormat)
                    Case Optimize_LDC_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LDC_Min, msNumberFormat)
                    Case Optimize_LBC_Default
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LBC_Default, msNumberFormat)
                    Case Optimize_LBC_Max
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LBC_Max, msNumberFormat)
                    Case Optimize_LBC_Min
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Optimize_LBC_Min, msNumberFormat)

                End Select

            End With
            ' Success means only that no exception was raised; it does not confirm that a key
            ' matched.
            bResult = True

        Catch ex As Exception
            ' This is reached if, for example, FeedChemicalComponent rejects iFeedIndex or the
            ' section rejects the cell coordinates.
            bResult = False
            ' Error handling is delegated to moException, and the exception does not propagate.
            moException.HandleException(ex)
        Finally
            ' The result is set in Finally, so both the normal and the exception paths return
            ' through this assignment.
            FillChemicalComponent_Optimeze_InReport = bResult
        End Try
    End Function

    ''' <summary>
    ''' Writes one mycotoxin value for feed iFeedIndex into the given cell of the current section.
    ''' Eighteen keys are handled, each mapped to the property of the same name. The result rules
    ''' match the other two helpers.
    ''' </summary>
    Private Function FillChemicalComponent_MyCotoxin_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        ' The default of False is kept only when an exception skips the success assignment.
        Dim bResult As Boolean = False

        Try

            ' The cell is written in moReport.CurrentSection, so the caller must select the right
            ' section first.
            With moReport.CurrentSection
                ' Each Mycotoxin_ constant is matched by its string value. A key outside these
                ' eighteen leaves the cell as it was.
                Select Case sChemicalComp
                    Case Mycotoxin_Aflatoxin_B1
                        ' The stored number is formatted with msNumberFormat before it is placed
                        ' in the cell, so every mycotoxin column shares the form's number format.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_B1, msNumberFormat)
                    Case Mycotoxin_Aflatoxin_B2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_B2, msNumberFormat)
                    Case Mycotoxin_Aflatoxin_G1
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_G1, msNumberFormat)
                    Case Mycotoxin_Aflatoxin_G2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Aflatoxin_G2, msNumberFormat)
                    Case Mycotoxin_Citrinin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Citrinin, msNumberFormat)
                    Case Mycotoxin_DON_15_Acetyl
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_DON_15_Acetyl, msNumberFormat)
                    Case Mycotoxin_DON_3_Acetyl
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_DON_3_Acetyl, msNumberFormat)
                    Case Mycotoxin_Ergot
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Ergot, msNumberFormat)
                    Case Mycotoxin_Fumonisin_B1
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B1, msNumberFormat)
                    Case Mycotoxin_Fumonisin_B2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B2, msNumberFormat)
                    Case Mycotoxin_Fumonisin_B3
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Fumonisin_B3, msNumberFormat)
                    ' Mold and Ergot use the same formatting path as the named toxins.
                    Case Mycotoxin_Mold
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Mold, msNumberFormat)
                    Case Mycotoxin_Ochratoxin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Ochratoxin, msNumberFormat)
                    Case Mycotoxin_Patulin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Patulin, msNumberFormat)
                    Case Mycotoxin_Slaframine
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Slaframine, msNumberFormat)
                    Case Mycotoxin_T2
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_T2, msNumberFormat)
                    Case Mycotoxin_Vomitoxin
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Vomitoxin, msNumberFormat)
                    Case Mycotoxin_Zearalenone
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Mycotoxin_Zearalenone, msNumberFormat)

                End Select

            End With
            ' True is returned whether a case matched or not, as long as nothing threw.
            bResult = True

        Catch ex As Exception
            ' Any exception from reading the feed data, formatting or writing the cell leads here.
            bResult = False
            ' The shared handler receives the exception, and the method then returns False instead
            ' of rethrowing.
            moException.HandleException(ex)
        Finally
            ' The function's return value is taken from bResult in Finally on both the success and
            ' the failure paths.
            FillChemicalComponent_MyCotoxin_InReport = bResult
        End Try
    End Function

#End Region

#End Region

End Class
