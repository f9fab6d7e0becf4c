' Copies grid-row values into the master feed collection's chemical component records, one group
' of fields at a time, and manages the form's button state and teardown. Each Assign method takes
' one DataGridViewRow and one index, checks moMasterFeeds for whether that group was edited at
' that index, and only then overwrites the group's fields from the row's cells. The functions
' share moMasterFeeds, moGlobalGen, moException and msErrorMessage, and report success through
' their Boolean result. SetSaveStatus toggles the save and search controls around pending changes,
' and DestroyCommonObjects releases the shared objects, so it must run after the other methods are
' done.
Imports LanriVex
Imports PriroZo

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Released with the other shared objects in DestroyCommonObjects.
    ''' </summary>
    Private moMasterFeedToCheck As cFeed_Master

    ''' <summary>
    ''' Writes the ID group of the component at iIndex from the row's cells. The same iIndex selects
    ''' both the edited flag and the FeedChemicalComponent entry, so the row and the index must
    ''' refer to the same feed. It returns True when the group is copied and also when it is
    ''' skipped. It returns False only when an exception is caught.
    ''' </summary>
    Private Function AssignChemicalComponents_IDs(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            ' An unedited group is left exactly as stored, so untouched cells never overwrite
            ' existing values.
            If moMasterFeeds.IsIDsGroupEdited(iIndex) = True Then
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    ' Prefixing "" makes the concatenation produce a String even when a cell's
                    ' Value is Nothing. CDbl1 therefore always receives text rather than an
                    ' object. Each property is read from the grid column keyed by the matching
                    ' cConstantsChemcalComponents member.
                    .IDS_CHO_A1_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_A1_ID).Value)
                    .IDS_CHO_A2_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_A2_ID).Value)
                    .IDS_CHO_A3_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_A3_ID).Value)
                    .IDS_CHO_A4_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_A4_ID).Value)
                    .IDS_CHO_B1_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_B1_ID).Value)
                    .IDS_CHO_B2_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_B2_ID).Value)
                    .IDS_CHO_B3_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_B3_ID).Value)
                    .IDS_CHO_C_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_CHO_C_ID).Value)
                    .IDS_PRT_A_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_PRT_A_ID).Value)
                    .IDS_PRT_B1_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_PRT_B1_ID).Value)
                    .IDS_PRT_B2_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_PRT_B2_ID).Value)
                    .IDS_PRT_B3_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).Value)
                    .IDS_PRT_C_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDS_PRT_C_ID).Value)
                End With
            End If
            ' Reached only if every assignment above succeeded or the group was skipped.
            bRet = True
        Catch ex As Exception
            ' Assignments run in order, so when a later cell fails, the properties already written
            ' stay changed while the function returns False. The caller reads msErrorMessage for
            ' the localized text (string 84 here).
            msErrorMessage = GetLangString(84)
            moException.HandleException(ex)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Same pattern as the ID group, for the bioavailability fields. The guard comes from
    ''' IsBioAvailsGroupEdited, and failures report language string 85.
    ''' </summary>
    Private Function AssignChemicalComponents_BioAvails(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            ' Writes happen only when this group is flagged edited at iIndex. Otherwise the stored
            ' component keeps its previous bioavailability values and the function still returns
            ' True.
            If moMasterFeeds.IsBioAvailsGroupEdited(iIndex) = True Then
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    .BioAvails_Ca = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_Ca).Value)
                    .BioAvails_CL = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_CL).Value)
                    .BioAvails_CO = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_CO).Value)
                    .BioAvails_CU = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_CU).Value)
                    .BioAvails_FE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_FE).Value)
                    .BioAvails_I = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_I).Value)
                    .BioAvails_INOUTTED_DCAD1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1).Value)
                    .BioAvails_INOUTTED_DCAD2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2).Value)
                    .BioAvails_K = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_K).Value)
                    .BioAvails_Mg = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_Mg).Value)
                    .BioAvails_MN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_ms).Value)
                    .BioAvails_Na = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_Na).Value)
                    .BioAvails_P = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_P).Value)
                    .BioAvails_S = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_S).Value)
                    .BioAvails_SE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_SE).Value)
                    .BioAvails_VIT_A = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_VIT_A).Value)
                    .BioAvails_VIT_D = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_VIT_D).Value)
                    .BioAvails_VIT_E = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_VIT_E).Value)
                    .BioAvails_ZN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.BioAvails_ZN).Value)
                End With
            End If
            ' A True result does not show whether anything was written, only that no exception
            ' occurred.
            bRet = True
        Catch ex As Exception
            msErrorMessage = GetLangString(85)
            moException.HandleException(ex)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Copies the amino acid group for the component at iFeedChemIndex. The edited check has no
    ''' explicit "= True", but it behaves the same as the sibling methods. Failures set language
    ''' string 86 and return False.
    ''' </summary>
    Private Function AssignChemicalComponents_AmioAcids(ByVal oDataGridViewRow As DataGridViewRow, ByVal iFeedChemIndex As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            If moMasterFeeds.IsAAGroupEdited(iFeedChemIndex) Then
                With moMasterFeeds.FeedChemicalComponent(iFeedChemIndex)
                    ' Both the abbreviated fields (AA_LEU, AA_ILE, AA_VAL) and the spelled-out
                    ' ones (AA_Leucine, AA_Isoleucine, AA_Valine) are read, each from its own grid
                    ' column.
                    .AA_ARG = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_ARG).Value)
                    .AA_HIS = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_HIS).Value)
                    .AA_ILE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_ILE).Value)
                    .AA_LEU = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_LEU).Value)
                    .AA_LYS = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_LYS).Value)
                    .AA_MET = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_MET).Value)
                    .AA_PHE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_PHE).Value)
                    .AA_THR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_THR).Value)
                    .AA_TRP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_TRP).Value)
                    .AA_VAL = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_VAL).Value)
                    .AA_Leucine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_Leucine).Value)
                    .AA_Isoleucine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_Isoleucine).Value)
                    .AA_Valine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.AA_Valine).Value)
                End With
            End If
            bRet = True
        Catch ex As Exception
            msErrorMessage = GetLangString(86)
            moException.HandleException(ex)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Copies the fatty acid group guarded by IsIDFAsGroupEdited. It uses the same
    ''' skip-and-return-True rule as the other groups, and failures set language string 87.
    ''' </summary>
    Private Function AssignChemicalComponents_FAIDs(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            If moMasterFeeds.IsIDFAsGroupEdited(iIndex) = True Then
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    ' All eighteen values, including rate, adjustment factor and ash, go through
                    ' the same CDbl1 conversion. They are stored as numbers, whatever their
                    ' meaning.
                    .IDFA_C12_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C12_0).Value)
                    .IDFA_C14_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C14_0).Value)
                    .IDFA_C16_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C16_0).Value)
                    .IDFA_C16_1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C16_1).Value)
                    .IDFA_C18_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_0).Value)
                    .IDFA_C18_1_Cis = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_1_Cis).Value)
                    .IDFA_C18_1_Trans = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_1_Trans).Value)
                    .IDFA_C18_2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_2).Value)
                    .IDFA_C18_3 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_3).Value)
                    .IDFA_FAT = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_FAT).Value)
                    .IDFA_Lipolysis_Rate = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_Lipolysis_Rate).Value)
                    .IDFA_OtherLipid_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_OtherLipid_ID).Value)
                    .IDFA_Adj_Factor = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_Adj_Factor).Value)
                    .IDFA_Ash = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_Ash).Value)
                    .IDFA_C18_4_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_C18_4_ID).Value)
                    .IDFA_DHA_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_DHA_ID).Value)
                    .IDFA_EPA_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_EPA_ID).Value)
                    .IDFA_DPA_ID = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.IDFA_DPA_ID).Value)
                End With
            End If
            bRet = True
        Catch ex As Exception
            msErrorMessage = GetLangString(87)
            moException.HandleException(ex)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Copies the mycotoxin group guarded by IsMycotoxinGroupEdited. Failures set language string
    ''' 673 and return False.
    ''' </summary>
    Private Function AssignChemicalComponents_Mycotoxin(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            If moMasterFeeds.IsMycotoxinGroupEdited(iIndex) = True Then
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    ' As in the other groups, a failure partway through this list leaves the
                    ' earlier mycotoxin fields already updated.
                    .Mycotoxin_Aflatoxin_B1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1).Value)
                    .Mycotoxin_Aflatoxin_B2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2).Value)
                    .Mycotoxin_Aflatoxin_G1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1).Value)
                    .Mycotoxin_Aflatoxin_G2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2).Value)
                    .Mycotoxin_Citrinin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Citrinin).Value)
                    .Mycotoxin_DON_15_Acetyl = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl).Value)
                    .Mycotoxin_DON_3_Acetyl = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl).Value)
                    .Mycotoxin_Ergot = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Ergot).Value)
                    .Mycotoxin_Fumonisin_B1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1).Value)
                    .Mycotoxin_Fumonisin_B2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2).Value)
                    .Mycotoxin_Fumonisin_B3 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3).Value)
                    .Mycotoxin_Mold = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Mold).Value)
                    .Mycotoxin_Ochratoxin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Ochratoxin).Value)
                    .Mycotoxin_Patulin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Patulin).Value)
                    .Mycotoxin_Slaframine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Slaframine).Value)
                    .Mycotoxin_T2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_T2).Value)
                    .Mycotoxin_Vomitoxin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Vomitoxin).Value)
                    .Mycotoxin_Zearalenone = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mycotoxin_Zearalenone).Value)
                End With
            End If
            bRet = True

        Catch ex As Exception
            msErrorMessage = GetLangString(673)
            moException.HandleException(ex)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' bSave True marks pending changes: Save is on, Search is off and mbChangesMade is set. For
    ''' example, with bSave False and three grid rows, Save is off, Search is on, Select All is on
    ''' and the grid search group is on.
    ''' </summary>
    Private Sub SetSaveStatus(ByVal bSave As Boolean)
        Try
            btnSave.Enabled = bSave
            btnSearch.Enabled = Not bSave
            mbChangesMade = bSave

            ' An empty grid disables selection and in-grid search whatever bSave is, since there
            ' is nothing to act on.
            If grdMasterFeeds.RowCount > 0 Then
                ' Select All is blocked while changes are pending, so a selection change cannot
                ' mix with unsaved edits.
                btnSelectAll.Enabled = Not mbChangesMade
                ' Un-select All starts disabled in both branches of this check.
                btnUnSelectall.Enabled = False
                grpSearchInGrid.Enabled = True
                ' Only one of the two feed-locked buttons is enabled here: Select when it is
                ' visible, otherwise Un-select. The other keeps its current state.
                If btnSelectAll_FeedLocked.Visible = True Then
                    btnSelectAll_FeedLocked.Enabled = True
                Else
                    btnUnSelectAll_FeedLocked.Enabled = True
                End If
            Else
                btnSelectAll.Enabled = False
                btnUnSelectall.Enabled = False
                grpSearchInGrid.Enabled = False
                ' With no rows, whichever feed-locked button this check picks is disabled instead.
                If btnSelectAll_FeedLocked.Visible = True Then
                    btnSelectAll_FeedLocked.Enabled = False
                Else
                    btnUnSelectAll_FeedLocked.Enabled = False
                End If
            End If

            ' Paste is always turned off after a save-status change, whatever bSave is.
            btnPaste.Enabled = False
            ' Runs after the grid-dependent settings above, so any button state it sets is applied
            ' last.
            SetButtonStatus(False)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only sets the shared references to Nothing, with no disposal or saving. After this call, the
    ''' Assign methods and SetSaveStatus would fail on first use. Their Catch blocks also call
    ''' moException, so nothing would handle that failure.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moException = Nothing
        moMasterFeeds = Nothing
        moMasterFeedToCheck = Nothing
        moGlobalGen = Nothing
    End Sub
End Class
