' Checks a feed's imported chemical values against upper limits, with minerals in one function and
' amino acids in the other. Each function reads a fixed sequence of properties from the passed
' cFeedChemicalComponent and compares each with the MaxLimit of its entry in a shared
' cChemicalComponent table indexed by cChemicalCompEnum. Checking stops at the first value above
' its limit. That makes the function return False and leaves a message naming the component in the
' field msComponentLogMessage, which is empty after a full pass. Both functions write that one
' field, so callers must read it before running the next check.
Option Strict Off
Option Explicit On

Imports SSIUtilitiesNet
Imports PriroZo.CGalfUtilities
Imports PriroZo.cException

Partial Public Class cImportExportFeeds
    Inherits cFeed


#Region "Mineral"

    ''' <summary>
    ''' Returns True when all sixteen mineral values are at or below their limits, and False at the
    ''' first one above its limit. The order of the blocks below decides which component is reported
    ''' when several exceed their limits. For example, a feed with both Copper and Zinc too high
    ''' reports only Mineral_Copper, because Copper is checked fourth and Zinc fourteenth. The
    ''' argument is only read here, never reassigned, even though it is passed ByRef.
    ''' </summary>
    Private Function CheckMineralComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        ' The result starts as True. If an exception is raised before any comparison fails, the
        ' handler lets the function fall through and return True.
        CheckMineralComponentValue = True
        ' The whole sequence runs inside one Try block, so an exception in any comparison also
        ' skips every later component.
        Try
            ' The test is inclusive, so a value equal to MaxLimit passes. With a limit of 2.5, a
            ' Mineral_Calcium of 2.5 moves on to the next check, while 2.6 stops here with False.
            If (oFeedChemicalComponent.Mineral_Calcium <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).MaxLimit) Then
                CheckMineralComponentValue = True
                ' Clearing the field on each passing check is what leaves it empty after a fully
                ' successful run; otherwise text from an earlier call would remain.
                msComponentLogMessage = ""
            Else
                ' The component name is fixed text, while the surrounding wording comes from
                ' language strings 254, 268 and 269. No space is added after string 268 or string
                ' 269. With a value of 12 and a limit of 10, the text is the name, a space, string
                ' 254, a space, string 268 followed directly by 12, a space, then string 269
                ' followed directly by 10.
                msComponentLogMessage = "Mineral_Calcium " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Calcium & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).MaxLimit
                CheckMineralComponentValue = False
            End If
            ' Every later block is guarded by the running result. Once one component fails, the
            ' remaining ones are skipped, so a later passing check cannot clear the failure
            ' message.
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Chlorine <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Chlorine " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Chlorine & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).MaxLimit
                    CheckMineralComponentValue = False
                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Cobolt <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Cobolt " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Cobolt & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Copper <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Copper " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Copper & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Iodine <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Iodine " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Iodine & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Iron <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Iron " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Iron & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Magnesium <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Magnesium " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Magnesium & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Manganese <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Manganese " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Manganese & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Molybdenum <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Molybdenum).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Molybdenum " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Molybdenum & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Molybdenum).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                ' Mineral_Organic_Fe has its own table entry and limit, separate from Mineral_Iron
                ' above, so a feed must pass both checks.
                If (oFeedChemicalComponent.Mineral_Organic_Fe <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Organic_Fe).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Organic_Fe " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Organic_Fe & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Organic_Fe).MaxLimit
                    CheckMineralComponentValue = False
                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Selenium <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Selenium " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Selenium & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Sodium <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Sodium " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Sodium & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Sulfur <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Sulfur " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Sulfur & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If

            ' Adding a component means adding one more guarded block like these, with its
            ' property, enum value and message name kept in step. The block's position sets where
            ' it falls in the reporting order.
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Zinc <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Zinc " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Zinc & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Phosphorus <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Phosphorus " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Phosphorus & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
            ' Potassium is the last mineral. When it passes, the function returns True and
            ' msComponentLogMessage is empty.
            If CheckMineralComponentValue = True Then
                If (oFeedChemicalComponent.Mineral_Potassium <= cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).MaxLimit) Then
                    CheckMineralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Mineral_Potassium " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Mineral_Potassium & " " & mGlobal.GetLangString(269) & cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).MaxLimit
                    CheckMineralComponentValue = False

                End If
            End If
        Catch ex As Exception
            ' Any exception, such as one from a Nothing argument, goes to the shared handler and
            ' is not rethrown. The function then returns the result set before the exception, and
            ' msComponentLogMessage keeps whatever it last held.
            moException.HandleException(ex)
        Finally

        End Try
    End Function

#End Region


#Region "AminoAcid"

    ''' <summary>
    ''' Amino acid counterpart of CheckMineralComponentValue. It works the same way over thirteen
    ''' values and the AA_ChemicalComponents table, returning True only when every amino acid value
    ''' is at or below its MaxLimit and otherwise reporting the first one above it.
    ''' </summary>
    Private Function CheckAAComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        ' Starting at True means an exception raised before the first failing comparison still
        ' yields True, as in the mineral check.
        CheckAAComponentValue = True
        Try

            ' This first check has no guard. When it completes, it either clears or sets
            ' msComponentLogMessage, replacing any text left in that field by an earlier mineral
            ' check.
            If (oFeedChemicalComponent.AA_ARG <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_ARG).MaxLimit) Then
                CheckAAComponentValue = True
                msComponentLogMessage = ""
            Else
                ' Same message layout as the mineral checks: the fixed name, then language strings
                ' 254, 268 and 269 around the value and its limit, with no space before either
                ' number.
                msComponentLogMessage = "AA_ARG " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_ARG & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_ARG).MaxLimit
                CheckAAComponentValue = False

            End If
            ' Guarded like every later block, so the message from the first failure survives to
            ' the end of the function.
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_HIS <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_HIS).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_HIS " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_HIS & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_HIS).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_ILE <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_ILE).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_ILE " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_ILE & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_ILE).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_LEU <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_LEU).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_LEU " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_LEU & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_LEU).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_LYS <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_LYS).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_LYS " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_LYS & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_LYS).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            ' The comparison stays inclusive here too. An AA_MET exactly at its MaxLimit lets the
            ' checks continue to AA_PHE.
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_MET <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_MET).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_MET " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_MET & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_MET).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_PHE <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_PHE).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_PHE " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_PHE & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_PHE).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_THR <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_THR).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_THR " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_THR & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_THR).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_TRP <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_TRP).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_TRP " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_TRP & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_TRP).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_VAL <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_VAL).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_VAL " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_VAL & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_VAL).MaxLimit
                    CheckAAComponentValue = False

                End If
            End If

            ' AA_Leucine, AA_Isoleucine and AA_Valine are properties distinct from AA_LEU, AA_ILE
            ' and AA_VAL, and each is compared with its own table entry. If AA_LEU is within its
            ' limit but AA_Leucine is above its own, the result is False and the message names
            ' AA_Leucine.
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_Leucine <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Leucine).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_Leucine " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_Leucine & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Leucine).MaxLimit
                    CheckAAComponentValue = False
                End If
            End If
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_Isoleucine <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Isoleucine).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_Isoleucine " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_Isoleucine & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Isoleucine).MaxLimit
                    CheckAAComponentValue = False
                End If
            End If
            ' Valine is checked last. When only it fails, the message names AA_Valine; when it
            ' passes after all the others, the field is left empty.
            If CheckAAComponentValue = True Then
                If (oFeedChemicalComponent.AA_Valine <= cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Valine).MaxLimit) Then
                    CheckAAComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "AA_Valine " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.AA_Valine & " " & mGlobal.GetLangString(269) & cChemicalComponent.AA_ChemicalComponents(cChemicalCompEnum.AA_Valine).MaxLimit
                    CheckAAComponentValue = False
                End If
            End If
        Catch ex As Exception
            ' As in the mineral check, the exception goes to the shared handler and is not
            ' rethrown. The caller receives only the result that was set before the exception
            ' occurred.
            moException.HandleException(ex)
        Finally

        End Try
    End Function

#End Region

End Class
