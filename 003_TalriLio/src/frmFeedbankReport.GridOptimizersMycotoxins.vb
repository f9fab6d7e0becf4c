' Copies a single value for one feed row from the user's feed data into one cell of the report
' grid, with one function for the optimize limits and one for the mycotoxin readings. Each
' function takes a grid row, a component name and a column. It picks the matching property of
' moUserFeedbank.FeedChemicalComponent at that same row index and writes it to the cell. Both
' functions share the form's grdRptOutput, moUserFeedbank and moException. Rows in the grid and
' entries in FeedChemicalComponent must therefore stay in the same order. Neither function adds
' rows or columns, so the grid must already hold the row and column being filled.
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Filling Chemical Component"

    ''' ******************************************************************************************************
    ''' <summary>
    ''' Purpose: I fill the Chemical Component of Optimize(LDC/LBC/DP/GF/RH) to datagrid on the basis of passes 
    ''' chemical component and row index
    ''' </summary>
    ''' <param name="iGrdRowIndex">I am grdRptOutput row index </param>
    ''' <param name="sChemicalComp">I am Chemical component name (e.g. Optimize_LDC_Default) </param>
    ''' <param name="iColumnIndex">I am column index of datagrid i-e places in data </param>
    ''' <returns>I return Boolean Value either True or False</returns>
    ''' ******************************************************************************************************
    Private Function FillChemicalComponent_Optimeze(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' Default return value is false.
        FillChemicalComponent_Optimeze = False
        ' Any failure inside, such as a row index past the end of the grid rows or of the
        ' component collection, or a column index past the row's cells, is caught below and turned
        ' into a False result rather than an exception.
        Try
            ' The one index serves both sides, so grid row 3 always receives values read from
            ' FeedChemicalComponent(3); a grid sorted or filtered apart from that collection would
            ' get values from the wrong feed.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Matching is on the exact name string passed in. There is no Case Else, so an
                ' unknown name, or a mycotoxin name sent here, leaves the cell untouched and the
                ' function still returns True.
                Select Case sChemicalComp
                    ' Each optimize family (DC, DP, GF, RH, LDC, LBC) has three names, for its
                    ' default, maximum and minimum, and each name reads only the property of the
                    ' same name.
                    Case cConstantsChemcalComponents.Optimize_DC_Default
                        ' The property value is stored as the cell's object value without
                        ' conversion, so any display formatting comes from the grid column
                        ' settings.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DC_Default
                    Case cConstantsChemcalComponents.Optimize_DC_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DC_Max
                    Case cConstantsChemcalComponents.Optimize_DC_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DC_Min
                    Case cConstantsChemcalComponents.Optimize_DP_Default
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DP_Default
                    Case cConstantsChemcalComponents.Optimize_DP_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DP_Max
                    Case cConstantsChemcalComponents.Optimize_DP_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_DP_Min
                    Case cConstantsChemcalComponents.Optimize_GF_Default
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_GF_Default
                    Case cConstantsChemcalComponents.Optimize_GF_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_GF_Max
                    Case cConstantsChemcalComponents.Optimize_GF_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_GF_Min
                    Case cConstantsChemcalComponents.Optimize_RH_Default
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_RH_Default
                    Case cConstantsChemcalComponents.Optimize_RH_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_RH_Max
                    Case cConstantsChemcalComponents.Optimize_RH_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_RH_Min
                    ' Select Case runs only the first case whose constant equals the name, so if
                    ' two of these constants ever held the same string, the earlier case would
                    ' win.
                    Case cConstantsChemcalComponents.Optimize_LDC_Default
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LDC_Default
                    Case cConstantsChemcalComponents.Optimize_LDC_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LDC_Max
                    Case cConstantsChemcalComponents.Optimize_LDC_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LDC_Min
                    Case cConstantsChemcalComponents.Optimize_LBC_Default
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LBC_Default
                    Case cConstantsChemcalComponents.Optimize_LBC_Max
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LBC_Max
                    Case cConstantsChemcalComponents.Optimize_LBC_Min
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Optimize_LBC_Min
                End Select
            End With
            ' True only says that nothing threw; it does not prove that a cell was written,
            ' because an unmatched name also reaches this line.
            FillChemicalComponent_Optimeze = True
        Catch ex As Exception
            FillChemicalComponent_Optimeze = False
            ' The exception goes to the shared handler and is not rethrown, so a caller that needs
            ' to know about the failure must check the False result.
            moException.HandleException(ex)
        End Try
    End Function

    ''' ******************************************************************************************************
    ''' <summary>
    ''' Purpose: I fill the Chemical Component of Mycotoxin to datagrid on the basis of passes chemical 
    ''' component and row index
    ''' </summary>
    ''' <param name="iGrdRowIndex">I am grdRptOutput row index </param>
    ''' <param name="sChemicalComp">I am Chemical component name (e.g. Mycotoxin_Aflatoxin_B1) </param>
    ''' <param name="iColumnIndex">I am column index of datagrid i-e places in data  </param>
    ''' <returns>I return Boolean Value either True or False</returns>
    ''' ******************************************************************************************************
    Private Function FillChemicalComponent_MyCotoxin(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' Default return value is false.
        FillChemicalComponent_MyCotoxin = False
        ' Same error handling as the optimize filler: a bad row or column index, or a missing
        ' component entry, ends in the Catch with a False result.
        Try
            ' As above, the grid row number doubles as the index into FeedChemicalComponent; for
            ' example, row 0 is filled from FeedChemicalComponent(0).
            With grdRptOutput.Rows(iGrdRowIndex)
                ' Only the eighteen mycotoxin names below are recognised here. Any other string,
                ' including an optimize name, falls through with the cell unchanged and the result
                ' True.
                Select Case sChemicalComp
                    ' The aflatoxin cases (B1, B2, G1, G2) each read the property with the same
                    ' suffix, so adding a new component means adding both a constant and a
                    ' matching case here.
                    Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Aflatoxin_B1
                    Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Aflatoxin_B2
                    Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Aflatoxin_G1
                    Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Aflatoxin_G2
                    Case cConstantsChemcalComponents.Mycotoxin_Citrinin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Citrinin
                    ' The two acetyl DON forms (15 and 3) are separate names and separate
                    ' properties, and each fills only its own cell.
                    Case cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_DON_15_Acetyl
                    Case cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_DON_3_Acetyl
                    Case cConstantsChemcalComponents.Mycotoxin_Ergot
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Ergot
                    Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Fumonisin_B1
                    Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Fumonisin_B2
                    Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Fumonisin_B3
                    Case cConstantsChemcalComponents.Mycotoxin_Mold
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Mold
                    Case cConstantsChemcalComponents.Mycotoxin_Ochratoxin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Ochratoxin
                    Case cConstantsChemcalComponents.Mycotoxin_Patulin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Patulin
                    Case cConstantsChemcalComponents.Mycotoxin_Slaframine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Slaframine
                    Case cConstantsChemcalComponents.Mycotoxin_T2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_T2
                    Case cConstantsChemcalComponents.Mycotoxin_Vomitoxin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Vomitoxin
                    Case cConstantsChemcalComponents.Mycotoxin_Zearalenone
                        ' This is the last recognised name. A caller that loops over report
                        ' columns may pass names that are not mycotoxins without harm, since they
                        ' match nothing here.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Mycotoxin_Zearalenone
                End Select
            End With
            ' As with the optimize filler, reaching this line only means no exception occurred,
            ' whether or not the name matched a case.
            FillChemicalComponent_MyCotoxin = True
        Catch ex As Exception
            FillChemicalComponent_MyCotoxin = False
            ' The error is reported through the shared handler and swallowed, so the loop that
            ' fills the rest of the grid can keep going after one bad cell.
            moException.HandleException(ex)
        End Try
    End Function

#End Region

End Class
