' Writes a feed's digestion-rate and digestibility values into cells of the current report
' section, chosen by a chemical-component key string. Each of the two functions matches the key
' against constants in cConstantsChemcalComponents. It reads the matching property of
' moUserFeedbank.FeedChemicalComponent(iFeedIndex), formats it with msNumberFormat, and stores it
' at the given column and row of moReport.CurrentSection. For several rate keys, the rates
' function first asks cComposite_Master whether a composite exists for the feed's name, mill ID
' and source ID, and writes "NA" if one does. Errors go to moException, so callers learn of
' failure only through the Boolean result.
Imports ElsaNix
Imports TortaNo3
Imports ZenroMex
Imports System.Data.SqlClient
Imports PriroZoV3
Imports PriroZo
Imports System.Windows.Forms.VisualStyles
Imports DBModifyNet.DBModify
Imports LanriVex
Imports TalriLio.uiFunctions

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Class Level Variables"

#End Region

#Region "Chemical Composite"
    ''' <summary>
    ''' Puts one rate value for one feed into one report cell. The result is True whenever no
    ''' exception occurs, including when sChemicalComp matches no Case; in that case nothing is
    ''' written and the cell keeps whatever it held before.
    ''' </summary>
    Private Function FillChemicalComponent_Rates_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        Dim bReturn As Boolean = False
        ' Declared once and shared by all the composite-checking cases. Each of those cases
        ' creates its own instance and clears it afterwards, so no lookup state carries over
        ' between calls.
        Dim newcomposite As cComposite_Master = Nothing
        Try

            ' Every write goes to the section that is current when this runs, so the caller must
            ' select the target section before calling.
            With moReport.CurrentSection
                ' Select Case runs only the first Case whose constant equals the key. If two
                ' constants held the same string, only the earlier branch would ever fill the
                ' cell.
                Select Case sChemicalComp
                    ' Worked example: if sChemicalComp equals Rates_CHO_A1_kd and msNumberFormat
                    ' were "0.00", a stored rate of 0.256 would be written as the text "0.26".
                    Case cConstantsChemcalComponents.Rates_CHO_A1_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_A1_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_A2_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_A2_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_A3_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_A3_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_A4_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_A4_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_B1_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_B1_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_B2_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_B2_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_B3_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_B3_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_CHO_C_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_CHO_C_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_PRT_A_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_PRT_A_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_PRT_B1_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_PRT_B1_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_PRT_B2_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_PRT_B2_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_PRT_B3_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_PRT_B3_kd, msNumberFormat)
                    Case cConstantsChemcalComponents.Rates_PRT_C_kd
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_PRT_C_kd, msNumberFormat)
                    ' Unlike the kd rates above, this value is assigned without Format, so
                    ' msNumberFormat does not control how it appears in the cell.
                    Case cConstantsChemcalComponents.Rates_uNDF_For_CHO_C
                        .CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_uNDF_For_CHO_C
                    ' This dNDF case and the other dNDF and Ross cases below show the value only
                    ' for feeds with no composite. The lookup key is the feed's name, mill ID and
                    ' source ID, all read at iFeedIndex. When a composite exists, the literal "NA"
                    ' is written instead.
                    Case cConstantsChemcalComponents.Rates_dNDF_12HR
                        ' A fresh cComposite_Master is built for each lookup, so each
                        ' composite-checked key costs one IsCompositeExits call per feed and cell.
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_dNDF_12HR, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        ' Drops the instance so the shared variable is Nothing again before the
                        ' function leaves or another call reuses it.
                        newcomposite = Nothing
                    Case cConstantsChemcalComponents.Rates_dNDF_30HR
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_dNDF_30HR, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing
                    Case cConstantsChemcalComponents.Rates_dNDF_120HR
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_dNDF_120HR, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing
                    Case cConstantsChemcalComponents.Rates_dNDF_240HR
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_dNDF_240HR, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing
                    ' Assigned unformatted like the uNDF entry, and with no composite check, so it
                    ' shows even for feeds that have a composite.
                    Case cConstantsChemcalComponents.Rates_Use_UN_Ross
                        .CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_Use_UN_Ross
                    ' Same composite rule as the dNDF cases: numeric text when no composite
                    ' matches the feed's name, mill ID and source ID, otherwise "NA".
                    Case cConstantsChemcalComponents.Rates_RUN_Ross
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_RUN_Ross, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing
                    Case cConstantsChemcalComponents.Rates_IUN_Ross
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_IUN_Ross, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing
                    ' The 72-hour dNDF value follows the same composite rule as the other dNDF
                    ' hours, even though its Case comes last.
                    Case cConstantsChemcalComponents.Rates_dNDF_72HR
                        newcomposite = New cComposite_Master
                        If Not newcomposite.IsCompositeExits(moUserFeedbank.FeedName(iFeedIndex), moUserFeedbank.FeedMillID(iFeedIndex), moUserFeedbank.FeedSourceID(iFeedIndex)) Then
                            .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Rates_dNDF_72HR, msNumberFormat)
                        Else
                            .CellValue(iRptColumnIndex, iReportRowIndex) = "NA"
                        End If
                        newcomposite = Nothing

                End Select
            End With
            ' Reached after any branch or none. True therefore means only that nothing threw, not
            ' that a cell was filled.
            bReturn = True

        Catch ex As Exception
            ' A failure in a lookup, in indexing the feed at iFeedIndex or in a cell write lands
            ' here. The exception is reported and not rethrown, so the caller must check the False
            ' result to tell it apart from success.
            bReturn = False
            moException.HandleException(ex)
        Finally

        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Puts one digestibility value for one feed into one report cell, using the same key-matching
    ''' and error pattern as the rates function. There is no composite check here, so every matched
    ''' key is formatted with msNumberFormat and written, whatever composites exist for the feed.
    ''' </summary>
    Private Function FillChemicalComponent_IDS_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        Dim bReturn As Boolean = False

        Try

            ' As with the rates, the target is the section current at call time, addressed by
            ' column index then row index.
            With moReport.CurrentSection
                Select Case sChemicalComp
                    ' Example: a key equal to IDS_CHO_A1_ID writes the IDS_CHO_A1_ID property of
                    ' feed iFeedIndex, formatted by msNumberFormat, at (iRptColumnIndex,
                    ' iReportRowIndex).
                    Case cConstantsChemcalComponents.IDS_CHO_A1_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_A1_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_A2_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_A2_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_A3_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_A3_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_A4_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_A4_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_B1_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_B1_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_B2_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_B2_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_B3_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_B3_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_CHO_C_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_CHO_C_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_PRT_A_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_PRT_A_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_PRT_B1_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_PRT_B1_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_PRT_B2_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_PRT_B2_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_PRT_B3_ID
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_PRT_B3_ID, msNumberFormat)
                    Case cConstantsChemcalComponents.IDS_PRT_C_ID
                        ' Last of the thirteen IDS keys handled. A key not listed, such as a rates
                        ' key passed here by mistake, falls through with no write.
                        .CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).IDS_PRT_C_ID, msNumberFormat)
                End Select
            End With
            ' Set even when no Case matched, so True does not confirm that a cell received a
            ' value.
            bReturn = True

        Catch ex As Exception
            ' Exceptions are handed to moException and swallowed, leaving the cell unchanged and
            ' returning False to the caller.
            bReturn = False
            moException.HandleException(ex)
        Finally

        End Try

        Return bReturn

    End Function
#End Region

End Class
