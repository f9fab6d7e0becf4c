' Fills cells of the report grid grdRptOutput with values read from
' moUserFeedbank.FeedChemicalComponent, through three functions that share one pattern. Each takes
' a grid row index, a component key string and a column index. It matches the key against
' constants in cConstantsChemcalComponents and copies the matching property of the feed component
' at that same index into the chosen cell. The same index addresses both the grid rows and the
' feed component list, so the two must stay in step. A key that matches no case leaves the cell
' untouched, and an exception goes to moException.HandleException while the function returns
' False.
#Region " IMPORTS "

Imports ZenroMexV3
Imports LanriVex
Imports System.Drawing.Printing.PrinterSettings
Imports ElsaNix

#End Region

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "   Variables   "


#End Region

#Region " form level objects "

#End Region


#Region "   methods     "

#Region "   Fill Grid   "

    ''' <summary>
    ''' Writes one of 22 rate-style properties into a single cell. For example, row 3 with key
    ''' Rates_dNDF_30HR and column 7 puts FeedChemicalComponent(3).Rates_dNDF_30HR into cell (3, 7).
    ''' iGrdRowIndex must be valid for both grdRptOutput.Rows and FeedChemicalComponent, and
    ''' iColumnIndex must be a valid column. Otherwise the lookup throws and the function returns
    ''' False.
    ''' </summary>
    Private Function FillChemicalComponent_Rates(ByVal iGrdRowIndex As Int32, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean

        ' Starts as False so the function can return True only if execution reaches the end of the
        ' Try block.
        Dim bRetval As Boolean = False
        Try

            ' The With block looks up the row once for all the cases. A bad row index throws here,
            ' before any key is checked.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' The string comparison follows the project's Option Compare setting. If two
                ' constants held the same text, only the first matching Case would run. If no case
                ' matches, nothing is written and the cell keeps its earlier value.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.Rates_CHO_A1_kd
                        ' Cells.Value is an Object, so the property value is stored as it is, and
                        ' the grid column's settings decide how it is shown.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_A1_kd
                    Case cConstantsChemcalComponents.Rates_CHO_A2_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_A2_kd
                    Case cConstantsChemcalComponents.Rates_CHO_A3_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_A3_kd
                    Case cConstantsChemcalComponents.Rates_CHO_A4_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_A4_kd
                    Case cConstantsChemcalComponents.Rates_CHO_B1_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_B1_kd
                    Case cConstantsChemcalComponents.Rates_CHO_B2_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_B2_kd
                    Case cConstantsChemcalComponents.Rates_CHO_B3_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_B3_kd
                    Case cConstantsChemcalComponents.Rates_CHO_C_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_CHO_C_kd
                    Case cConstantsChemcalComponents.Rates_PRT_A_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_PRT_A_kd
                    Case cConstantsChemcalComponents.Rates_PRT_B1_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_PRT_B1_kd
                    Case cConstantsChemcalComponents.Rates_PRT_B2_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_PRT_B2_kd
                    Case cConstantsChemcalComponents.Rates_PRT_B3_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_PRT_B3_kd
                    Case cConstantsChemcalComponents.Rates_PRT_C_kd
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_PRT_C_kd
                    Case cConstantsChemcalComponents.Rates_uNDF_For_CHO_C
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_uNDF_For_CHO_C
                    Case cConstantsChemcalComponents.Rates_dNDF_12HR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_dNDF_12HR
                    Case cConstantsChemcalComponents.Rates_dNDF_30HR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_dNDF_30HR
                    Case cConstantsChemcalComponents.Rates_dNDF_120HR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_dNDF_120HR
                    Case cConstantsChemcalComponents.Rates_dNDF_240HR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_dNDF_240HR
                    ' The order of the cases does not affect the result, because only the Case
                    ' whose constant equals the key runs. The three Ross entries and the 72-hour
                    ' entry can sit after the 240-hour one without any effect.
                    Case cConstantsChemcalComponents.Rates_Use_UN_Ross
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_Use_UN_Ross
                    Case cConstantsChemcalComponents.Rates_RUN_Ross
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_RUN_Ross
                    Case cConstantsChemcalComponents.Rates_IUN_Ross
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_IUN_Ross
                    Case cConstantsChemcalComponents.Rates_dNDF_72HR
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Rates_dNDF_72HR
                End Select
            End With
            ' Set even when no Case matched, so a caller cannot use the result to tell an unknown
            ' key from a written cell.
            bRetval = True

        Catch ex As Exception
            ' The exception is handled here and not rethrown. The caller only sees False, and the
            ' cell may still hold its old value.
            bRetval = False
            moException.HandleException(ex)
        Finally
            ' Runs on both the success and the failure path and sets the return value by assigning
            ' to the function name.
            FillChemicalComponent_Rates = bRetval
        End Try

    End Function

    ''' <summary>
    ''' Follows the same contract as the rate filler but covers 13 IDS keys: eight CHO entries (A1
    ''' to A4, B1 to B3, C) and five PRT entries (A, B1 to B3, C). For example, row 0 with key
    ''' IDS_PRT_B2_ID and column 4 copies FeedChemicalComponent(0).IDS_PRT_B2_ID into cell (0, 4).
    ''' </summary>
    Private Function FillChemicalComponent_IDS(ByVal iGrdRowIndex As Int32, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean

        ' False until the Select finishes without throwing.
        Dim bRetval As Boolean = False
        Try

            ' The row index must match the position of the feed in FeedChemicalComponent, because
            ' the same value reads the source below.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Keys from other groups, such as rate or IDFA constants, fall through with no
                ' effect and still give True.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.IDS_CHO_A1_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_A1_ID
                    Case cConstantsChemcalComponents.IDS_CHO_A2_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_A2_ID
                    Case cConstantsChemcalComponents.IDS_CHO_A3_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_A3_ID
                    Case cConstantsChemcalComponents.IDS_CHO_A4_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_A4_ID
                    Case cConstantsChemcalComponents.IDS_CHO_B1_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_B1_ID
                    Case cConstantsChemcalComponents.IDS_CHO_B2_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_B2_ID
                    Case cConstantsChemcalComponents.IDS_CHO_B3_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_B3_ID
                    Case cConstantsChemcalComponents.IDS_CHO_C_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_CHO_C_ID
                    Case cConstantsChemcalComponents.IDS_PRT_A_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_PRT_A_ID
                    Case cConstantsChemcalComponents.IDS_PRT_B1_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_PRT_B1_ID
                    Case cConstantsChemcalComponents.IDS_PRT_B2_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_PRT_B2_ID
                    Case cConstantsChemcalComponents.IDS_PRT_B3_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_PRT_B3_ID
                    Case cConstantsChemcalComponents.IDS_PRT_C_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDS_PRT_C_ID
                End Select
            End With
            ' Success means only that no exception occurred, not that a cell was written.
            bRetval = True

        Catch ex As Exception
            bRetval = False
            ' Errors are reported through the shared moException handler, so the filler functions
            ' themselves show nothing to the user.
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally, so False from the Catch branch is what the caller
            ' receives after an error.
            FillChemicalComponent_IDS = bRetval
        End Try

    End Function

    ''' <summary>
    ''' Same contract again for 18 IDFA keys, covering an adjustment factor, the fatty-acid chain
    ''' entries, FAT, the lipolysis rate, other lipid, ash and the C18_4, DHA, DPA and EPA entries.
    ''' For example, row 2 with key IDFA_C18_1_Trans and column 5 copies
    ''' FeedChemicalComponent(2).IDFA_C18_1_Trans into cell (2, 5).
    ''' </summary>
    Private Function FillChemicalComponent_IDFAS(ByVal iGrdRowIndex As Int32, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean

        ' Stays False if the row lookup, the component lookup or the cell write throws.
        Dim bRetval As Boolean = False
        Try

            ' The same row index later selects FeedChemicalComponent(iGrdRowIndex), so the grid
            ' rows and the feed list must be in the same order.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Every branch writes into the same column, iColumnIndex, so a caller fills a
                ' whole column by calling once per row with the same key.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.IDFA_Adj_Factor
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_Adj_Factor
                    Case cConstantsChemcalComponents.IDFA_C12_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C12_0
                    Case cConstantsChemcalComponents.IDFA_C14_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C14_0
                    Case cConstantsChemcalComponents.IDFA_C16_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C16_0
                    Case cConstantsChemcalComponents.IDFA_C16_1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C16_1
                    Case cConstantsChemcalComponents.IDFA_C18_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_0
                    Case cConstantsChemcalComponents.IDFA_C18_1_Cis
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_1_Cis
                    Case cConstantsChemcalComponents.IDFA_C18_1_Trans
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_1_Trans
                    Case cConstantsChemcalComponents.IDFA_C18_2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_2
                    Case cConstantsChemcalComponents.IDFA_C18_3
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_3
                    Case cConstantsChemcalComponents.IDFA_FAT
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_FAT
                    Case cConstantsChemcalComponents.IDFA_Lipolysis_Rate
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_Lipolysis_Rate
                    Case cConstantsChemcalComponents.IDFA_OtherLipid_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_OtherLipid_ID
                    Case cConstantsChemcalComponents.IDFA_Ash
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_Ash
                    Case cConstantsChemcalComponents.IDFA_C18_4_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_C18_4_ID
                    Case cConstantsChemcalComponents.IDFA_DHA_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_DHA_ID
                    Case cConstantsChemcalComponents.IDFA_DPA_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_DPA_ID
                    Case cConstantsChemcalComponents.IDFA_EPA_ID
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).IDFA_EPA_ID
                End Select
            End With
            ' Returned True even for an unmatched key, just like the other two fillers.
            bRetval = True

        Catch ex As Exception
            bRetval = False
            ' The exception is consumed after reporting, so the caller can keep filling other
            ' cells after a failure.
            moException.HandleException(ex)
        Finally
            ' The Finally assignment is the only place the return value is set.
            FillChemicalComponent_IDFAS = bRetval
        End Try

    End Function


#End Region  'Fill Grid


#End Region  ' Methods 


End Class
