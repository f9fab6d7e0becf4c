' Fills one report row with one feed's data, one cell for each detail column of the report format
' picked in cboReportFormats. The main function walks those columns and writes feed identity,
' price, type, note, lab and ID fields itself. Every other component name goes down a chain of
' category fillers, and each filler writes the cell only when the name matches one of its own
' components. The fillers read the feed from moUserFeedbank by index and write into
' moReport.CurrentSection at the given column and row, so the caller must set the section first.
' Any exception is passed to moException and makes the overall result False.
Imports ZenroMexV3
Imports System.Data.SqlClient
Imports ElsaNix.cReport
Imports TreeViewMS
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Chemical Component of Feed"

    ''' <summary>
    ''' Writes every detail column of the selected format into report row iReportRowIndex for feed
    ''' iFeedIndex. It returns True only when no exception escaped the loop and no category chain in
    ''' the Case Else branch returned False. Columns whose name matches nothing are left empty
    ''' without changing the result.
    ''' </summary>
    Private Function FillChemicalComponent_InReport(ByVal iFeedIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        ' Holds the result of the most recent category chain. A later column can set it back to
        ' True, so bRowOk is what keeps a failure from an earlier column.
        Dim FillChemicalComponent_InReportRet As Boolean = True
        Dim bRowOk As Boolean = True
        ' Defaults to False, but the Finally block always overwrites it with the combined flags.
        FillChemicalComponent_InReport = False

        Dim iFeedbankRowIndex As Integer = 0
        Dim iReportFormatIndex As Integer = 0
        Dim iRptColumnIndex As Integer = 0

        Dim sChemicalComponent As String = ""

        Try

            ' The selected format index sets how many detail columns the loop visits. With no
            ' format selected it is -1, and that is passed straight into NoOfDetailsInFormat.
            iReportFormatIndex = cboReportFormats.SelectedIndex

            ' Visits one entry of mColGridColumnsForReport per detail in the format, so that
            ' collection must hold at least NoOfDetailsInFormat entries.
            For iFeedbankRowIndex = 0 To (moReportFormat.NoOfDetailsInFormat(iReportFormatIndex) - 1)
                'loop through all the detail record in the grid so that can
                'collect the information of the chemical component
                Dim uGridColumn As GridColumnsForReport = mColGridColumnsForReport.Item(iFeedbankRowIndex)
                Dim iGridColumnIndex As Integer
                iGridColumnIndex = uGridColumn.iColumnIndex
                ' The report column is one past the grid column. For example, grid column 3 is
                ' written to report column 4.
                iRptColumnIndex = iGridColumnIndex + 1

                ' A column named with language string 712 is renamed to the CHO_peNDF constant
                ' before dispatch, so it is matched against that constant in the fillers instead
                ' of by its display name.
                If uGridColumn.sCompName = GetLangString(712) Then
                    sChemicalComponent = LanriVex.cConstantsChemcalComponents.CHO_peNDF
                Else
                    sChemicalComponent = uGridColumn.sCompName
                End If

                ' Cases are tested from top to bottom and the first match wins. If a moStringArray
                ' entry equals one of the language strings below, the earlier case takes the
                ' column.
                Select Case sChemicalComponent
                    Case moStringArray(0)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedName(iFeedIndex)
                    Case moStringArray(1)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedSourceID(iFeedIndex)
                    Case moStringArray(2)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedMillID(iFeedIndex)

                    Case moStringArray(3)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.LastEditedBy(iFeedIndex)

                    Case moStringArray(4)

                        ' Price uses msNumberFormat, the same numeric format the category fillers
                        ' apply to most numeric components.
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedPrice(iFeedIndex), msNumberFormat)

                    Case moStringArray(5)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedType(iFeedIndex)

                    Case moStringArray(6)
                        ' Writes the text "True" for this column whatever the feed holds.
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = True.ToString()

                    Case GetLangString(691)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedNote(iFeedIndex)

                    Case GetLangString(773)
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.FeedLab(iFeedIndex)

                    Case GetLangString(781)
                        ' Concatenating with "" turns a Nothing value into an empty string, so the
                        ' cell gets text rather than Nothing. The ID cases below do the same.
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.FeedLabSampleID(iFeedIndex)
                    Case GetLangString(782)
                        ' The cell is left untouched when the date's short form is 1/1/0001, with
                        ' or without zero padding. That is the default DateTime value, so an unset
                        ' submission date leaves the cell blank. Both comparisons are evaluated
                        ' because the code uses Or.
                        If moUserFeedbank.SampleSubmissionDate(iFeedIndex).Date.ToShortDateString.Equals("01/01/0001") = True _
                            Or moUserFeedbank.SampleSubmissionDate(iFeedIndex).Date.ToShortDateString.Equals("1/1/0001") = True Then
                            'do nothing
                        Else
                            ' Only the date part is written. ToShortDateString follows the current
                            ' culture's short date pattern.
                            moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.SampleSubmissionDate(iFeedIndex).Date.ToShortDateString
                        End If

                    Case GetLangString(800) '"TAG_ID"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = moUserFeedbank.TAG_ID(iFeedIndex)
                    Case GetLangString(801) '"ALT_ID_1"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.ALT_ID_1(iFeedIndex)
                    Case GetLangString(802) '"ALT_ID_2"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.ALT_ID_2(iFeedIndex)
                    Case GetLangString(803) '"ALT_ID_3"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.ALT_ID_3(iFeedIndex)
                    Case GetLangString(804) '"ALT_ID_4"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.ALT_ID_4(iFeedIndex)

                    Case GetLangString(807) '"AMTSID"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.AMTSID(iFeedIndex)
                    Case GetLangString(808) '"JALNENEX_Name"
                        moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.JALNENEX_Name(iFeedIndex)

                    Case GetLangString(809) '"JALNENEX_CreateDate"
                        ' The creation date is written only when it differs from every literal
                        ' listed: midnight-only time strings in three spellings, 12/30/1899, and
                        ' 1/1/0001 padded or not. If it equals any of them, the cell stays blank.
                        If moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "12:00:00 AM" And
                            moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "12/30/1899" And
                            moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "01/01/0001" And
                            moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "1/1/0001" And
                            moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "0:00:00" And
                            moUserFeedbank.JALNENEX_CreateDate(iFeedIndex) <> "00:00:00" Then
                            ' Writes the date part only, in the current culture's short date form.
                            moReport.CurrentSection.CellValue(iRptColumnIndex, iReportRowIndex) = "" & moUserFeedbank.JALNENEX_CreateDate(iFeedIndex).Date.ToShortDateString

                        Else
                            'do nothing
                        End If

                    Case Else
                        ' Any name not handled above runs through the category fillers in a fixed
                        ' order. Each filler runs only while every earlier one has returned True,
                        ' so the first False stops the rest for this column.
                        FillChemicalComponent_InReportRet = FillChemicalComponent_General_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_PRT_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_CHO_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_FAT_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_Rates_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_IDS_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_IDFAS_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_AA_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_Mineral_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_Vitamines_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_Additives_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_BioAvails_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_Optimeze_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        If FillChemicalComponent_InReportRet = True Then
                            FillChemicalComponent_InReportRet = FillChemicalComponent_MyCotoxin_InReport(iFeedIndex, sChemicalComponent, iRptColumnIndex, iReportRowIndex)
                        End If
                        ' Records the failure for the whole row. Later columns are still filled,
                        ' and the result stays False.
                        If FillChemicalComponent_InReportRet = False Then bRowOk = False
                End Select
            Next iFeedbankRowIndex

        Catch ex As Exception
            ' An exception ends the loop, so columns after the failing one are not written. The
            ' exception is reported through moException and is not rethrown.
            FillChemicalComponent_InReportRet = False
            moException.HandleException(ex)
        Finally
            ' The row succeeds only if the last chain result and the row flag are both True.
            FillChemicalComponent_InReport = FillChemicalComponent_InReportRet AndAlso bRowOk
        End Try

    End Function

    ''' <summary>
    ''' Writes one cell from the General category when sChemicalComp equals one of its constants. It
    ''' returns True whether or not a constant matched, so the caller's chain moves on to the next
    ''' category. It returns False only if an exception was caught and reported.
    ''' </summary>
    Private Function FillChemicalComponent_General_InReport(ByVal iFeedIndex As Integer, _
                                                            ByVal sChemicalComp As String, _
                                                            ByVal iRptColumnIndex As Integer, _
                                                            ByVal iReportRowIndex As Integer) As Boolean

        FillChemicalComponent_General_InReport = False

        Try
            ' Reads the current report section once. Every case writes into it at the caller's
            ' column and row.
            Dim oSection As ElsaNix.cSection = moReport.CurrentSection
            'This is for General category
            Select Case sChemicalComp
                Case LanriVex.cConstantsChemcalComponents.General_Conc
                    ' Concentration, density, DM, forage and NEl use the report's numeric format.
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Conc, msNumberFormat)

                Case LanriVex.cConstantsChemcalComponents.General_Density
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Density, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_DM
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_DM, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_Forage
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Forage, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_NEl_3X
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_NEl_3X, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_Animal_Protein
                    ' This component and the ones that follow, up to Vegetable_Fat, are formatted
                    ' with an empty format string rather than msNumberFormat, so they do not
                    ' follow the report's numeric format.
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Animal_Protein, "")
                Case LanriVex.cConstantsChemcalComponents.General_DNDF_X
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_DNDF_X, "")
                Case LanriVex.cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_dNDF_In_Vitro_Hours, "")
                Case LanriVex.cConstantsChemcalComponents.General_dStarch2
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_dStarch2, "")
                Case LanriVex.cConstantsChemcalComponents.General_dStarch7
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_dStarch7, "")
                Case LanriVex.cConstantsChemcalComponents.General_Gosypol
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Gosypol, "")
                Case LanriVex.cConstantsChemcalComponents.General_Inputted_NEg
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Inputted_NEg, "")
                Case LanriVex.cConstantsChemcalComponents.General_Inputted_NEm
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Inputted_NEm, "")
                Case LanriVex.cConstantsChemcalComponents.General_Inputted_TDN
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Inputted_TDN, "")
                Case LanriVex.cConstantsChemcalComponents.General_Salt
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Salt, "")
                Case LanriVex.cConstantsChemcalComponents.General_TSI
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_TSI, "")
                Case LanriVex.cConstantsChemcalComponents.General_UNDF
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_UNDF, "")
                Case LanriVex.cConstantsChemcalComponents.General_Urea
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Urea, "")
                Case LanriVex.cConstantsChemcalComponents.General_Vegetable_Fat
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Vegetable_Fat, "")

                ' CP_NPN, the two calibration values, GPN and FPN go back to msNumberFormat.
                Case LanriVex.cConstantsChemcalComponents.General_CP_NPN
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_CP_NPN, msNumberFormat)

                Case LanriVex.cConstantsChemcalComponents.General_Calibrate_Starch
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Calibrate_Starch, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_Calibrate_Fiber
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_Calibrate_Fiber, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_GPN
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_GPN, msNumberFormat)
                Case LanriVex.cConstantsChemcalComponents.General_FPN
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).General_FPN, msNumberFormat)

            End Select

            ' Clears only this local reference. The report's current section is not changed.
            oSection = Nothing

            ' Reached after any outcome of the Select, including no match, so only an exception
            ' can make this function return False.
            FillChemicalComponent_General_InReport = True

        Catch ex As Exception
            ' The exception is reported and swallowed, and the caller sees False and skips its
            ' remaining category fillers for this column.
            FillChemicalComponent_General_InReport = False
            moException.HandleException(ex)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Writes one cell from the protein category when sChemicalComp equals one of its six
    ''' constants. All of them are formatted with msNumberFormat. Like the General filler, it
    ''' returns True when nothing matches and False only after a caught and reported exception.
    ''' </summary>
    Private Function FillChemicalComponent_PRT_InReport(ByVal iFeedIndex As Integer, _
                                                    ByVal sChemicalComp As String, _
                                                    ByVal iRptColumnIndex As Integer, _
                                                    ByVal iReportRowIndex As Integer) As Boolean

        ' Starts as False so that an exception before the success assignment leaves a failure
        ' result.
        FillChemicalComponent_PRT_InReport = False

        Try
            ' The current section is fetched here, so it must still be the section the caller is
            ' filling.
            Dim oSection As ElsaNix.cSection = moReport.CurrentSection
            'This is for Protine category
            Select Case sChemicalComp
                'Crude Protien percent of DM = CP
                Case LanriVex.cConstantsChemcalComponents.Protine_CP
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_CP, msNumberFormat)
                    'Soluble protien as percent of CP = Sp
                Case LanriVex.cConstantsChemcalComponents.Protine_SP
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_SP, msNumberFormat)
                    'Ammonia as % of SCP = SCPNH3
                Case LanriVex.cConstantsChemcalComponents.Protine_NH3
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_NH3, msNumberFormat)
                    'ADIP
                Case LanriVex.cConstantsChemcalComponents.Protine_ADIP
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_ADIP, msNumberFormat)
                    'NDIP
                Case LanriVex.cConstantsChemcalComponents.Protine_NDIPCP
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_NDIPCP, msNumberFormat)
                    'RUP
                Case LanriVex.cConstantsChemcalComponents.Protine_RUP
                    oSection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(moUserFeedbank.FeedChemicalComponent(iFeedIndex).Protine_RUP, msNumberFormat)
            End Select

            ' Only drops the local reference to the section.
            oSection = Nothing

            ' Success is set after the Select whether or not a case matched, so the caller goes on
            ' to the CHO filler.
            FillChemicalComponent_PRT_InReport = True

        Catch ex As Exception
            ' The exception goes to moException and is not rethrown. The caller then skips its
            ' remaining fillers for this column.
            FillChemicalComponent_PRT_InReport = False
            moException.HandleException(ex)
        Finally
        End Try

    End Function

#End Region
End Class
