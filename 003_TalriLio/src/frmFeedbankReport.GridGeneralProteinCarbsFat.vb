Imports LanriVex
Imports PriroZo
Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Private Properties"

    ''' <summary>
    ''' Holds the feeds whose component values are copied into the grid. It must be loaded before
    ''' filling; a Nothing value is caught and reported as a failed fill.
    ''' </summary>
#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Writes one general value for the feed at iGrdRowIndex into column iColumnIndex of the same
    ''' grid row. Returns True when no exception occurred and False after the error has been handed
    ''' to moException.
    ''' </summary>
    Private Function FillChemicalComponent_General(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' Starts as False, so the only way to a True result is for the whole With block to finish.
        ' The Finally then copies whatever this holds into the function result.
        Dim bSuccess As Boolean = False
        ' One Try covers three lookups that can throw: the grid row, the cell at iColumnIndex and
        ' the feed entry. The cell and feed lookups happen only inside a matched Case, so an
        ' unknown name never checks iColumnIndex or the feed list.
        Try
            ' A row index outside the grid, or outside the feed list, throws and ends in the Catch
            ' with a False result. Nothing is written in that case.
            With grdRptOutput.Rows(iGrdRowIndex)
                ' There is no Case Else. A name that is not a general component leaves the cell
                ' unchanged, and the function still returns True. The caller must send each name
                ' to the function for its own group.
                Select Case sChemicalComp

                    ' Select Case stops at the first matching constant. If two constants ever
                    ' share a value, only the earlier property is used.
                    Case cConstantsChemcalComponents.General_Conc
                        ' The property value is stored in the cell as it is. The grid's column
                        ' formatting decides how it is displayed.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Conc
                    ' Each Case reads the feed again through FeedChemicalComponent(iGrdRowIndex).
                    ' Only the matched branch evaluates it, so each call reads at most one
                    ' property and writes at most one cell.
                    Case cConstantsChemcalComponents.General_Density
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Density
                    Case cConstantsChemcalComponents.General_DM
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_DM
                    Case cConstantsChemcalComponents.General_Forage
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Forage
                    Case cConstantsChemcalComponents.General_NEl_3X
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_NEl_3X
                    Case cConstantsChemcalComponents.General_Animal_Protein
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Animal_Protein
                    Case cConstantsChemcalComponents.General_DNDF_X
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_DNDF_X
                    Case cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_dNDF_In_Vitro_Hours
                    Case cConstantsChemcalComponents.General_dStarch2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_dStarch2

                    Case cConstantsChemcalComponents.General_dStarch7
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_dStarch7

                    Case cConstantsChemcalComponents.General_Gosypol
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Gosypol
                    ' The three Inputted_ cases copy their property values unchanged. Like every
                    ' other branch, they do no conversion or range check before storing into the
                    ' cell.
                    Case cConstantsChemcalComponents.General_Inputted_NEg
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Inputted_NEg
                    Case cConstantsChemcalComponents.General_Inputted_NEm
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Inputted_NEm
                    Case cConstantsChemcalComponents.General_Inputted_TDN
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Inputted_TDN
                    Case cConstantsChemcalComponents.General_Salt
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Salt
                    Case cConstantsChemcalComponents.General_TSI
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_TSI
                    Case cConstantsChemcalComponents.General_UNDF
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_UNDF
                    Case cConstantsChemcalComponents.General_Urea
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Urea
                    Case cConstantsChemcalComponents.General_Vegetable_Fat
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Vegetable_Fat
                    Case cConstantsChemcalComponents.General_CP_NPN
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_CP_NPN
                    Case cConstantsChemcalComponents.General_Calibrate_Starch
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Calibrate_Starch
                    Case cConstantsChemcalComponents.General_Calibrate_Fiber
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_Calibrate_Fiber
                    ' GPN and FPN are the last of the twenty-four general names handled here. A
                    ' name that has no Case falls through, leaves the cell unchanged, and the call
                    ' still returns True.
                    Case cConstantsChemcalComponents.General_GPN
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_GPN
                    Case cConstantsChemcalComponents.General_FPN
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).General_FPN
                End Select
            End With
            ' This is also reached when no Case matched, so True means "no error", not "a value
            ' was written".
            bSuccess = True
        Catch ex As Exception
            ' The value is already False here, because the True assignment comes after the With
            ' block and any throw skips it. This line keeps the failure value explicit before the
            ' handler runs.
            bSuccess = False
            ' The handler runs inside the Catch. If it throws, or moException is Nothing, the
            ' Finally still assigns the result, but that new exception propagates and the caller
            ' never receives the Boolean.
            moException.HandleException(ex)
        Finally
            ' The function has no Return statement, so this Finally assignment to the function
            ' name sets the result on both the normal path and the error path.
            FillChemicalComponent_General = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Same rules as FillChemicalComponent_General, but for the Protine_ values. Names from other
    ''' groups fall through silently and return True.
    ''' </summary>
    Private Function FillChemicalComponent_PRT(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        ' Same pattern as the general filler: False until the whole With block runs, then copied
        ' to the result in the Finally.
        Dim bSuccess As Boolean = False
        Try
            ' Rows(iGrdRowIndex) is read once for the With block. A negative index, or one at or
            ' past Rows.Count, throws before any Case is tested, so even an unknown name returns
            ' False then.
            With grdRptOutput.Rows(iGrdRowIndex)
                Select Case sChemicalComp

                    ' Example: iGrdRowIndex 2, iColumnIndex 5 and the Protine_CP name write
                    ' FeedChemicalComponent(2).Protine_CP into cell 5 of row 2. Passing a CHO_
                    ' name here instead writes nothing and returns True.
                    Case cConstantsChemcalComponents.Protine_CP
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_CP
                    Case cConstantsChemcalComponents.Protine_SP
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_SP
                    Case cConstantsChemcalComponents.Protine_NH3
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_NH3
                    Case cConstantsChemcalComponents.Protine_ADIP
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_ADIP
                    Case cConstantsChemcalComponents.Protine_NDIPCP
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_NDIPCP
                    Case cConstantsChemcalComponents.Protine_RUP
                        ' RUP is the last of six protein names handled. Any other string ends the
                        ' Select without touching the row.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).Protine_RUP

                End Select
            End With
            ' Reached only when the row lookup succeeded and, for a matched name, the feed read
            ' and the cell write also completed without throwing.
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' With no Return statement in the function, this Finally assignment is the only place
            ' the result is set, on both the success and the failure path.
            FillChemicalComponent_PRT = bSuccess
        End Try
    End Function
    ''' <summary>
    ''' Same rules as FillChemicalComponent_General, but for the CHO_ values. Rows and feeds share
    ''' iGrdRowIndex, and an unmatched name still returns True.
    ''' </summary>
    Private Function FillChemicalComponent_CHO(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        Dim bSuccess As Boolean = False
        Try
            ' Only the row is fetched before the Select. So moUserFeedbank being Nothing, or
            ' holding fewer feeds than the grid has rows, raises an error only when a CHO_ name
            ' matches; an unmatched name still gives True.
            With grdRptOutput.Rows(iGrdRowIndex)
                Select Case sChemicalComp

                    ' Example: row 0 with the CHO_NDF name copies FeedChemicalComponent(0).CHO_NDF
                    ' into cell iColumnIndex of row 0. With the CHO_Sugar name, the same call
                    ' fills that cell from the sugar property instead.
                    Case cConstantsChemcalComponents.CHO_Acetic
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Acetic
                    Case cConstantsChemcalComponents.CHO_ADF
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_ADF
                    Case cConstantsChemcalComponents.CHO_ASH
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_ASH
                    Case cConstantsChemcalComponents.CHO_Butyric
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Butyric
                    Case cConstantsChemcalComponents.CHO_Lactic
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Lactic
                    Case cConstantsChemcalComponents.CHO_Lignin_DM
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Lignin_DM
                    Case cConstantsChemcalComponents.CHO_NDF
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_NDF
                    Case cConstantsChemcalComponents.CHO_NFC
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_NFC
                    Case cConstantsChemcalComponents.CHO_Other_OAs
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Other_OAs
                    Case cConstantsChemcalComponents.CHO_peNDF
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_peNDF
                    Case cConstantsChemcalComponents.CHO_Propionic
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Propionic
                    Case cConstantsChemcalComponents.CHO_Soluble_Fiber
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Soluble_Fiber
                    Case cConstantsChemcalComponents.CHO_Starch
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Starch
                    Case cConstantsChemcalComponents.CHO_Sugar
                        ' Fourteen carbohydrate names are recognised, and Sugar is the last. A
                        ' name not listed leaves the cell unchanged.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).CHO_Sugar

                End Select
            End With
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            ' Errors go to the shared handler rather than up the stack. A caller looping over many
            ' cells therefore keeps going after one failure and sees only the False result for
            ' that call.
            moException.HandleException(ex)
        Finally
            ' The Finally assignment makes this the result whether the Try finished or the Catch
            ' ran.
            FillChemicalComponent_CHO = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Same rules as FillChemicalComponent_General, but for the FAT_ values. Any exception is
    ''' reported through moException and gives False. An unmatched name leaves the cell as it was.
    ''' </summary>
    Private Function FillChemicalComponent_FAT(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String, ByVal iColumnIndex As Integer) As Boolean
        Dim bSuccess As Boolean = False
        Try
            ' With evaluates Rows(iGrdRowIndex) once. Each Case below writes through that same row
            ' object, so only one cell in the row changes per call.
            With grdRptOutput.Rows(iGrdRowIndex)
                Select Case sChemicalComp

                    ' Example: iColumnIndex 4 and the FAT_C12_0 name put that feed's C12_0 value
                    ' in cell 4. To fill C14_0 as well, the caller makes a second call with
                    ' another column index and the FAT_C14_0 name.
                    Case cConstantsChemcalComponents.FAT_C12_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C12_0
                    Case cConstantsChemcalComponents.FAT_C14_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C14_0
                    Case cConstantsChemcalComponents.FAT_C16_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C16_0
                    Case cConstantsChemcalComponents.FAT_C16_1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C16_1
                    Case cConstantsChemcalComponents.FAT_C18_0
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_0
                    Case cConstantsChemcalComponents.FAT_C18_1_Cis
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_1_Cis
                    Case cConstantsChemcalComponents.FAT_C18_1_Trans
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_1_Trans
                    Case cConstantsChemcalComponents.FAT_C18_2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_2
                    Case cConstantsChemcalComponents.FAT_C18_3
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_3
                    Case cConstantsChemcalComponents.FAT_EE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_EE
                    Case cConstantsChemcalComponents.FAT_Glycerol
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_Glycerol
                    Case cConstantsChemcalComponents.FAT_Other_Lipid
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_Other_Lipid
                    Case cConstantsChemcalComponents.FAT_TFA_DM
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_TFA_DM
                    Case cConstantsChemcalComponents.FAT_TFA_EE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_TFA_EE

                    ' EPA, DHA, C18_4 and DPA sit after a blank line but are ordinary cases of the
                    ' same Select. With the names above, the function handles eighteen fat names.
                    Case cConstantsChemcalComponents.FAT_EPA
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_EPA
                    Case cConstantsChemcalComponents.FAT_DHA
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_DHA
                    Case cConstantsChemcalComponents.FAT_C18_4
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_C18_4
                    Case cConstantsChemcalComponents.FAT_DPA
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).FAT_DPA

                End Select
            End With
            ' Set even when no fat name matched, so True here means only that nothing threw.
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            ' The exception is passed on and not rethrown, so the caller learns of the failure
            ' only through the False result.
            moException.HandleException(ex)
        Finally
            ' Copies bSuccess into the result on both paths, matching the other three fillers in
            ' this file.
            FillChemicalComponent_FAT = bSuccess
        End Try
    End Function

#End Region

End Class
