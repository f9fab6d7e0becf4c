' Copies one feed row's edited grid values into the feed model held by moMasterFeeds, with one
' function each for the fat, additive and optimizer-limit groups. Each function first checks that
' group's edited flag for iIndex, then fetches FeedChemicalComponent(iIndex). It converts every
' cell with moGlobalGen.CDbl1 and assigns it to the matching property. The row and iIndex must
' describe the same feed, because values are read from the row but written to the component found
' by index. Each function returns True on success; on an exception it sets msErrorMessage, hands
' the exception to moException and returns False.
Imports PriroZo
Imports LanriVex

Partial Public Class frmMasterFeedbank
    Inherits Form

#Region "Save Data to class-object (moMassterFeeds"
    ' ---------------------------------------------------------------------------------------------------------------------------------------'
    'Assignment of basic data'

    Private Function AssignChemicalComponents_FAT(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean

        ' The result stays False unless execution reaches the end of the Try block, so any
        ' exception makes the function return False.
        AssignChemicalComponents_FAT = False

        Dim oFeedChemicalComponent As cFeedChemicalComponent
        Dim fValue As Single = 0

        Try
            ' If the fat group of this index is not flagged as edited, no cell is read or written
            ' and the function still returns True.
            If Me.moMasterFeeds.IsFATGroupEdited(iIndex) = True Then

                ' All assignments below go to the component that moMasterFeeds returns for iIndex,
                ' not to a new object.
                oFeedChemicalComponent = Me.moMasterFeeds.FeedChemicalComponent(iIndex)

                ' Joining the cell value to an empty string turns a Nothing value into "" before
                ' CDbl1 converts it. Every other cell in the three functions is read the same way.
                oFeedChemicalComponent.FAT_C12_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C12_0).Value)
                oFeedChemicalComponent.FAT_C14_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C14_0).Value)
                oFeedChemicalComponent.FAT_C16_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C16_0).Value)
                oFeedChemicalComponent.FAT_C16_1 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C16_1).Value)
                oFeedChemicalComponent.FAT_C18_0 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_0).Value)

                ' Both the trans and cis forms of C18:1 are kept separately, and both count toward
                ' the other-lipid sum below.
                oFeedChemicalComponent.FAT_C18_1_Trans = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_1_Trans).Value)
                oFeedChemicalComponent.FAT_C18_1_Cis = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_1_Cis).Value)

                oFeedChemicalComponent.FAT_C18_2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_2).Value)
                oFeedChemicalComponent.FAT_C18_3 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_3).Value)
                ' EE, glycerol and the two TFA values are stored here but are left out of the
                ' FAT_Other_Lipid calculation.
                oFeedChemicalComponent.FAT_EE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_EE).Value)
                oFeedChemicalComponent.FAT_Glycerol = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_Glycerol).Value)
                oFeedChemicalComponent.FAT_TFA_DM = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_TFA_DM).Value)
                oFeedChemicalComponent.FAT_TFA_EE = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_TFA_EE).Value)

                oFeedChemicalComponent.FAT_DHA = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_DHA).Value)
                oFeedChemicalComponent.FAT_EPA = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_EPA).Value)
                oFeedChemicalComponent.FAT_C18_4 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_C18_4).Value)
                oFeedChemicalComponent.FAT_DPA = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_DPA).Value)

                ' The sum reads the properties just assigned above, so it must come after them. It
                ' covers 13 fatty-acid fields: C12:0, C14:0, C16:0, C16:1, C18:0, both C18:1
                ' forms, C18:2, C18:3, C18:4, DHA, DPA and EPA. For example, if these add up to
                ' 92.5, fValue is 7.5.
                fValue = 100 - (oFeedChemicalComponent.FAT_C12_0 + oFeedChemicalComponent.FAT_C14_0 + oFeedChemicalComponent.FAT_C16_0 + _
                                oFeedChemicalComponent.FAT_C16_1 + oFeedChemicalComponent.FAT_C18_0 + oFeedChemicalComponent.FAT_C18_1_Cis + _
                                 oFeedChemicalComponent.FAT_C18_1_Trans + oFeedChemicalComponent.FAT_C18_2 + oFeedChemicalComponent.FAT_C18_3 + oFeedChemicalComponent.FAT_C18_4 + oFeedChemicalComponent.FAT_DHA + _
                                 oFeedChemicalComponent.FAT_DPA + oFeedChemicalComponent.FAT_EPA)


                ' If the fatty acids reach or pass 100, the remainder is set to 0 so the
                ' other-lipid value is never negative. For example, a sum of 103 gives -3, which
                ' becomes 0.
                If fValue <= 0 Then
                    fValue = 0
                End If

                ' The derived value is written into the grid first, so the user sees the
                ' remainder. It is then read back through CDbl1, which gives it the same
                ' conversion as the entered cells.
                oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_Other_Lipid).Value = fValue
                oFeedChemicalComponent.FAT_Other_Lipid = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.FAT_Other_Lipid).Value)
                ' Only the local reference is cleared here; the component stays reachable through
                ' moMasterFeeds.
                oFeedChemicalComponent = Nothing

            End If

            ' This line is reached both after a full copy and when the group was not edited, so
            ' True does not by itself mean anything changed.
            AssignChemicalComponents_FAT = True

        Catch ex As Exception
            ' String 81 is the fat-group error text. Properties assigned before the failing cell
            ' keep their new values, because nothing is rolled back.
            msErrorMessage = mGlobal.GetLangString(81)
            moException.HandleException(ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Stores the additive group of one row. It works like the fat function but has no derived
    ''' field: each cell goes straight to the property of the same name.
    ''' </summary>
    Private Function AssignChemicalComponents_Additives(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean

        ' The result stays False until the end of the Try block is reached, so any exception
        ' returns False.
        AssignChemicalComponents_Additives = False
        Dim oFeedChemicalComponent As cFeedChemicalComponent

        Try
            ' If the additive group of this index is not flagged as edited, nothing is copied and
            ' True is still returned.
            If Me.moMasterFeeds.IsAdditivesGroupEdited(iIndex) = True Then

                ' The 33 additive values below are written to the component that moMasterFeeds
                ' returns for iIndex.
                oFeedChemicalComponent = Me.moMasterFeeds.FeedChemicalComponent(iIndex)

                ' Each cell is joined to an empty string before CDbl1, as in the fat function. The
                ' order of these assignments does not matter, because no value depends on another.
                oFeedChemicalComponent.ADDITIVES_Aureomycin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Aureomycin).Value)
                oFeedChemicalComponent.ADDITIVES_Beta_Agonist = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Beta_Agonist).Value)
                oFeedChemicalComponent.ADDITIVES_Chlortetracycline = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Chlortetracycline).Value)
                oFeedChemicalComponent.ADDITIVES_Decoquinate = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Decoquinate).Value)
                oFeedChemicalComponent.ADDITIVES_Enzymes = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Enzymes).Value)
                oFeedChemicalComponent.ADDITIVES_Flavor = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Flavor).Value)
                oFeedChemicalComponent.ADDITIVES_Lasalocid = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Lasalocid).Value)
                oFeedChemicalComponent.ADDITIVES_Monensin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Monensin).Value)
                oFeedChemicalComponent.ADDITIVES_Oxytetracycline = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Oxytetracycline).Value)
                oFeedChemicalComponent.ADDITIVES_Pigment = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Pigment).Value)
                oFeedChemicalComponent.ADDITIVES_Salinomycin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Salinomycin).Value)

                oFeedChemicalComponent.ADDITIVES_Toxin_Binders = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Toxin_Binders).Value)
                oFeedChemicalComponent.ADDITIVES_Virginiamycin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Virginiamycin).Value)
                oFeedChemicalComponent.ADDITIVES_Yeast = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Yeast).Value)
                oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin).Value)


                ' These further additives are handled exactly like the ones above. A new additive
                ' column needs a matching constant and property and one more line of this form.
                oFeedChemicalComponent.ADDITIVES_Altosid = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Altosid).Value)
                oFeedChemicalComponent.ADDITIVES_Amprolium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Amprolium).Value)
                oFeedChemicalComponent.ADDITIVES_Bambermycin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Bambermycin).Value)
                oFeedChemicalComponent.ADDITIVES_Clarifly = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Clarifly).Value)
                oFeedChemicalComponent.ADDITIVES_EDDI = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_EDDI).Value)
                oFeedChemicalComponent.ADDITIVES_Fenbendazole = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Fenbendazole).Value)
                oFeedChemicalComponent.ADDITIVES_MGA = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_MGA).Value)
                oFeedChemicalComponent.ADDITIVES_Neomycin_Base = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Neomycin_Base).Value)
                oFeedChemicalComponent.ADDITIVES_Rabon = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Rabon).Value)
                oFeedChemicalComponent.ADDITIVES_Rumatel = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Rumatel).Value)
                oFeedChemicalComponent.ADDITIVES_Tilmicosin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Tilmicosin).Value)
                oFeedChemicalComponent.ADDITIVES_Tylosin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Tylosin).Value)
                oFeedChemicalComponent.ADDITIVES_Zilpaterol = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Zilpaterol).Value)
                oFeedChemicalComponent.ADDITIVES_BMD = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_BMD).Value)
                oFeedChemicalComponent.ADDITIVES_Sulfamethazine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Sulfamethazine).Value)
                oFeedChemicalComponent.ADDITIVES_Laidlomycin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Laidlomycin).Value)
                oFeedChemicalComponent.ADDITIVES_Poloxalene = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Poloxalene).Value)
                oFeedChemicalComponent.ADDITIVES_Ractopamine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.ADDITIVES_Ractopamine).Value)

                ' Clears only the local reference; the changes are left on the component held by
                ' moMasterFeeds.
                oFeedChemicalComponent = Nothing

            End If

            ' Also reached when the additive group was not edited, in which case nothing was
            ' copied.
            AssignChemicalComponents_Additives = True

        Catch ex As Exception
            ' String 82 is the additive-group error text. Any values assigned before the exception
            ' stay assigned.
            msErrorMessage = mGlobal.GetLangString(82)
            moException.HandleException(ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Stores the optimizer settings of one row. For each of 12 codes (DC, DP, GF, LBC, LDC, RH,
    ''' LS, LG, DS, DG, GS, GG) it copies a Default, a Max and a Min value, 36 values in all.
    ''' </summary>
    Private Function AssignChemicalComponents_Optimizers(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean

        ' The result stays False unless the whole Try block completes.
        AssignChemicalComponents_Optimizers = False
        Dim oFeedChemicalComponent As cFeedChemicalComponent

        Try
            ' If the optimizer group of this index is not flagged as edited, nothing is copied and
            ' the function returns True.
            If Me.moMasterFeeds.IsOptimizeGroupEdited(iIndex) = True Then

                oFeedChemicalComponent = Me.moMasterFeeds.FeedChemicalComponent(iIndex)

                ' Each triple is stored exactly as entered. This function does not check whether
                ' Min, Default and Max are in order.
                oFeedChemicalComponent.Optimize_DC_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DC_Default).Value)
                oFeedChemicalComponent.Optimize_DC_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DC_Max).Value)
                oFeedChemicalComponent.Optimize_DC_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DC_Min).Value)

                oFeedChemicalComponent.Optimize_DP_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DP_Default).Value)
                oFeedChemicalComponent.Optimize_DP_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DP_Max).Value)
                oFeedChemicalComponent.Optimize_DP_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DP_Min).Value)

                oFeedChemicalComponent.Optimize_GF_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GF_Default).Value)
                oFeedChemicalComponent.Optimize_GF_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GF_Max).Value)
                oFeedChemicalComponent.Optimize_GF_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GF_Min).Value)

                oFeedChemicalComponent.Optimize_LBC_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LBC_Default).Value)
                oFeedChemicalComponent.Optimize_LBC_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LBC_Max).Value)
                oFeedChemicalComponent.Optimize_LBC_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LBC_Min).Value)


                oFeedChemicalComponent.Optimize_LDC_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LDC_Default).Value)
                oFeedChemicalComponent.Optimize_LDC_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LDC_Max).Value)
                oFeedChemicalComponent.Optimize_LDC_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LDC_Min).Value)

                oFeedChemicalComponent.Optimize_RH_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_RH_Default).Value)
                oFeedChemicalComponent.Optimize_RH_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_RH_Max).Value)
                oFeedChemicalComponent.Optimize_RH_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_RH_Min).Value)

                oFeedChemicalComponent.Optimize_LS_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LS_Default).Value)
                oFeedChemicalComponent.Optimize_LS_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LS_Max).Value)
                oFeedChemicalComponent.Optimize_LS_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LS_Min).Value)

                oFeedChemicalComponent.Optimize_LG_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LG_Default).Value)
                oFeedChemicalComponent.Optimize_LG_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LG_Max).Value)
                oFeedChemicalComponent.Optimize_LG_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_LG_Min).Value)

                oFeedChemicalComponent.Optimize_DS_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DS_Default).Value)
                oFeedChemicalComponent.Optimize_DS_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DS_Max).Value)
                ' The property is written Optimize_Ds_Min while the constant is Optimize_DS_Min.
                ' Visual Basic ignores case in names, so this is the same member as in the other
                ' triples.
                oFeedChemicalComponent.Optimize_Ds_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DS_Min).Value)

                oFeedChemicalComponent.Optimize_DG_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DG_Default).Value)
                oFeedChemicalComponent.Optimize_DG_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DG_Max).Value)
                oFeedChemicalComponent.Optimize_DG_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_DG_Min).Value)

                oFeedChemicalComponent.Optimize_GS_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GS_Default).Value)
                oFeedChemicalComponent.Optimize_GS_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GS_Max).Value)
                oFeedChemicalComponent.Optimize_GS_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GS_Min).Value)

                oFeedChemicalComponent.Optimize_GG_Default = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GG_Default).Value)
                oFeedChemicalComponent.Optimize_GG_Max = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GG_Max).Value)
                oFeedChemicalComponent.Optimize_GG_Min = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Optimize_GG_Min).Value)

                ' Clears only the local reference; the component held by moMasterFeeds keeps the
                ' new values.
                oFeedChemicalComponent = Nothing

            End If

            ' True here covers both a full copy and the case where the optimizer group was not
            ' edited.
            AssignChemicalComponents_Optimizers = True

        Catch ex As Exception
            ' String 83 is the optimizer-group error text. Triples assigned before the failing
            ' cell keep their new values.
            msErrorMessage = mGlobal.GetLangString(83)
            moException.HandleException(ex)
        Finally

        End Try

    End Function

#End Region

End Class
