' Writes one mineral or vitamin value for one feed into a cell of the report's current section.
' Each function takes a feed index, a component key and a column and row index. A Select Case maps
' the key to the matching property of moUserFeedbank.FeedChemicalComponent(iFeedIndex), formats
' that value with msNumberFormat, and stores the text in oSection.CellValue. Both functions rely
' on the form fields moReport, moUserFeedbank, msNumberFormat and moException, so these must be
' set before either is called. A key that matches no case leaves the cell untouched and still
' counts as success.
Option Strict Off
Option Explicit On

Imports ZenroMex.cGeneralUtils
Imports ElsaNix.cReporterEventArgs

Imports LanriVex.cConstantsChemcalComponents


Partial Public Class frmFeedbankReport
	Inherits System.Windows.Forms.Form


#Region "Minerals Components"

    ''' <summary>
    ''' Fills a single report cell with a mineral value for the feed at iFeedIndex. It returns True
    ''' when no exception occurs and False when one is caught, so the caller can stop or continue
    ''' filling the report.
    ''' </summary>
    Private Function FillChemicalComponent_Mineral_InReport(ByVal iFeedIndex As Integer, _
        ByVal sChemicalComp As String, _
        ByVal iRptColumnIndex As Integer, _
        ByVal iReportRowIndex As Integer) As Boolean

        Const sProcName As String = "FillChemicalComponent_Mineral_InReport"

        Dim oSection As ElsaNix.cSection

        Try

            ' The section is read once per call, so the value lands in whichever section the
            ' report has current at that moment. The caller must move the report to the right
            ' section before filling its cells.
            oSection = moReport.CurrentSection

            With moUserFeedbank

                ' There is no Case Else. A key outside this list, such as a vitamin key, writes
                ' nothing, and the function still returns True.
                Select Case sChemicalComp

                    ' For example, if sChemicalComp equals Mineral_Calcium, feed 3's
                    ' Mineral_Calcium value is formatted with msNumberFormat and written to cell
                    ' (iRptColumnIndex, iReportRowIndex). With a format of "0.00", a value of 1.5
                    ' would appear as "1.50".
                    Case Mineral_Calcium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Calcium, msNumberFormat)
                    Case Mineral_Chlorine : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Chlorine, msNumberFormat)
                    Case Mineral_Cobolt : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Cobolt, msNumberFormat)
                    Case Mineral_Copper : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Copper, msNumberFormat)
                    Case Mineral_Iodine : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Iodine, msNumberFormat)
                    Case Mineral_Iron : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Iron, msNumberFormat)
                    Case Mineral_Magnesium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Magnesium, msNumberFormat)
                    Case Mineral_Manganese : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Manganese, msNumberFormat)
                    Case Mineral_Phosphorus : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Phosphorus, msNumberFormat)
                    Case Mineral_Potassium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Potassium, msNumberFormat)
                    Case Mineral_Selenium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Selenium, msNumberFormat)
                    Case Mineral_Sodium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Sodium, msNumberFormat)
                    Case Mineral_Sulfur : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Sulfur, msNumberFormat)
                    Case Mineral_Zinc : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Zinc, msNumberFormat)
                    Case Mineral_Molybdenum : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Molybdenum, msNumberFormat)
                    ' The organic iron and available phosphorus keys are handled here as minerals.
                    ' Their vitamin-group counterparts, such as organic zinc, are handled by the
                    ' vitamin function instead.
                    Case Mineral_Organic_Fe : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_Organic_Fe, msNumberFormat)
                    Case Mineral_P_avail : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Mineral_P_avail, msNumberFormat)

                End Select

            End With

            ' Clearing this variable only drops the local reference. The report's own section
            ' object is not affected.
            oSection = Nothing

            ' True means no exception was raised. It does not mean a cell was written, because an
            ' unmatched key also reaches this line.
            FillChemicalComponent_Mineral_InReport = True

        Catch ex As Exception

            ' Any exception raised while reading moReport, the feed's component value, or while
            ' writing the cell ends here. The partly filled report is left as it is.
            FillChemicalComponent_Mineral_InReport = False

            ' The error is passed to the form's shared exception handler rather than rethrown, so
            ' the caller only sees the False result.
            moException.HandleException(ex)

        End Try

    End Function

#End Region


#Region "Vitamines Components"

    ''' <summary>
    ''' Fills a single report cell with a vitamin or vitamin-group value for the feed at iFeedIndex.
    ''' It follows the same pattern and return convention as the mineral function, so the caller
    ''' picks one function or the other by the key's group.
    ''' </summary>
    Private Function FillChemicalComponent_Vitamines_InReport(ByVal iFeedIndex As Integer, _
        ByVal sChemicalComp As String, _
        ByVal iRptColumnIndex As Integer, _
        ByVal iReportRowIndex As Integer) As Boolean

        Const sProcName As String = "FillChemicalComponent_Vitamines_InReport"

        Dim oSection As ElsaNix.cSection

        Try

            ' As in the mineral function, the target is the report's section that is current at
            ' call time. The position is fixed by iRptColumnIndex and iReportRowIndex within that
            ' section.
            oSection = moReport.CurrentSection

            With moUserFeedbank

                ' Only keys from the vitamin set match here. A mineral key falls through without
                ' writing and still yields True.
                Select Case sChemicalComp

                    Case Vit_Vitamin_A : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_A, msNumberFormat)
                    Case Vit_Vitamin_D : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_D, msNumberFormat)
                    Case Vit_Vitamin_E : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Vitamin_E, msNumberFormat)
                    Case Vit_Niacin : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Niacin, msNumberFormat)
                    Case Vit_Biotin : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Biotin, msNumberFormat)
                    Case Vit_Choline : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Choline, msNumberFormat)
                    ' Chromium and the organic trace elements below are read from Vit_-prefixed
                    ' properties. A caller must therefore route keys such as Vit_Organic_Zinc to
                    ' this function, not to the mineral one.
                    Case Vit_Chromium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Chromium, msNumberFormat)
                    Case Vit_Organic_Chromium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Chromium, msNumberFormat)
                    Case Vit_Organic_Zinc : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Zinc, msNumberFormat)
                    Case Vit_Organic_Copper : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Copper, msNumberFormat)
                    Case Vit_Organic_Manganese : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Manganese, msNumberFormat)
                    Case Vit_Organic_Selenium : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Selenium, msNumberFormat)
                    Case Vit_Organic_Cobalt : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Organic_Cobalt, msNumberFormat)
                    Case Vit_Beta_Carotene : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Beta_Carotene, msNumberFormat)
                    Case Vit_Carotene : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Carotene, msNumberFormat)
                    Case Vit_Natural_Vit_E : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Natural_Vit_E, msNumberFormat)
                    Case Vit_Thiamine : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Thiamine, msNumberFormat)
                    ' The property name repeats the group prefix, as in Vit_Vit_C. The key
                    ' constant and the property must keep the same name for this mapping to stay
                    ' in step.
                    Case Vit_Vit_C : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Vit_C, msNumberFormat)
                    Case Vit_Vit_B12 : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Vit_B12, msNumberFormat)
                    Case Vit_Menadione : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Menadione, msNumberFormat)
                    Case Vit_FolicAcid : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_FolicAcid, msNumberFormat)
                    Case Vit_PantothenicAcid : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_PantothenicAcid, msNumberFormat)
                    Case Vit_Pyridoxine : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Pyridoxine, msNumberFormat)
                    Case Vit_Riboflavin : oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(.FeedChemicalComponent(iFeedIndex).Vit_Riboflavin, msNumberFormat)

                End Select

            End With

            ' Releases only the local reference. The cell value already written stays in the
            ' report.
            oSection = Nothing

            ' Success here covers both a written cell and an unmatched key, as in the mineral
            ' function.
            FillChemicalComponent_Vitamines_InReport = True

        Catch ex As Exception

            ' False signals that the cell may not hold a value. The exception has been handled and
            ' is not raised to the caller.
            FillChemicalComponent_Vitamines_InReport = False

            moException.HandleException(ex)

        End Try

    End Function

#End Region


End Class
