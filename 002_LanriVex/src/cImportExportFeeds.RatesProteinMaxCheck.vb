' Checks a feed chemical component's rate and protein values against per-component maximum limits
' held in the cChemicalComponent tables Rates_ChemicalComponents and PROTINE_ChemicalComponents.
' Each check walks its fields in a fixed order and stops comparing at the first value above its
' limit. It leaves a message in the shared msComponentLogMessage field that names that field and
' shows its value and limit. The Boolean result tells the caller whether every compared value
' passed, and on a full pass the message field ends empty, so a caller should read the field
' before the next check call overwrites it.
Option Strict Off
Option Explicit On

Partial Public Class cImportExportFeeds
    Inherits cFeed

#Region " Module level Members etc. "

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Compares 13 rate fields in order, the eight CHO ones (A1 to A4, B1 to B3, C) then the five
    ''' PRT ones (A, B1 to B3, C), each against the MaxLimit of the matching cChemicalCompEnum
    ''' entry. It returns False at the first field over its limit.
    ''' </summary>
    Private Function CheckRatesComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        ' Starting at True lets every later block use bAns as its gate. The first comparison sets
        ' it anyway, and if an exception hits before any failure, True is what the Finally block
        ' returns.
        Dim bAns As Boolean = True

        Try
            ' The first comparison runs unconditionally. Because the test is <=, a value equal to
            ' its limit passes: with MaxLimit 12, a value of 12 passes and 12.5 fails. Only the
            ' upper bound is compared, so negative values pass.
            If oFeedChemicalComponent.Rates_CHO_A1_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A1_kd).MaxLimit Then
                bAns = True
                ' Each passing check clears the message, so a message left by an earlier call is
                ' wiped once the first field passes. When all 13 fields pass, the field ends
                ' empty.
                msComponentLogMessage = ""
            Else
                ' Message layout is the literal field name, language string 254, language string
                ' 268 directly followed by the feed value, then language string 269 directly
                ' followed by the limit. The & operator turns both numbers into text.
                msComponentLogMessage = "Rates_CHO_A1_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_A1_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A1_kd).MaxLimit
                bAns = False
            End If

            ' Once bAns is False, this and every later block is skipped, so the first failure's
            ' message survives. For example, if A1 passes and A2 is over its limit, A2 sets the
            ' message and returns False, and the remaining 11 fields are never compared.
            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_A2_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A2_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_A2_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_A2_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A2_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_A3_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A3_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_A3_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_A3_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A3_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_A4_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A4_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_A4_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_A4_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_A4_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_B1_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B1_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_B1_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_B1_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B1_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_B2_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B2_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_B2_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_B2_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B2_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_B3_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B3_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_B3_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_B3_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_B3_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_CHO_C_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_C_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_CHO_C_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_CHO_C_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_CHO_C_kd).MaxLimit
                    bAns = False
                End If
            End If

            ' The protein rate fields start here. They use the same Rates_ChemicalComponents table
            ' and the same gate, so a CHO failure means no PRT field is compared.
            If bAns Then
                If oFeedChemicalComponent.Rates_PRT_A_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_A_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_PRT_A_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_PRT_A_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_A_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_PRT_B1_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B1_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_PRT_B1_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_PRT_B1_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B1_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_PRT_B2_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B2_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_PRT_B2_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_PRT_B2_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B2_kd).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Rates_PRT_B3_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B3_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_PRT_B3_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_PRT_B3_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_B3_kd).MaxLimit
                    bAns = False
                End If
            End If

            ' Last rate field. If it passes, bAns stays True and the message is empty for the
            ' caller.
            If bAns Then
                If oFeedChemicalComponent.Rates_PRT_C_kd <= cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_C_kd).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Rates_PRT_C_kd " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Rates_PRT_C_kd & " " & mGlobal.GetLangString(269) & cChemicalComponent.Rates_ChemicalComponents(cChemicalCompEnum.Rates_PRT_C_kd).MaxLimit
                    bAns = False
                End If
            End If

        Catch ex As Exception

            ' Any exception, such as an entry missing from the limits table, is passed to
            ' moException rather than rethrown. The message field keeps whatever the last
            ' completed block wrote.
            moException.HandleException(ex)

        Finally

            ' Assigning to the function name in Finally makes the result bAns on both the normal
            ' and the exception path. After an exception it is the value bAns held when the
            ' exception occurred.
            CheckRatesComponentValue = bAns

        End Try

    End Function

    ''' <summary>
    ''' Same first-failure pattern as the rate check, over five protein fields in order (CP, NDIPCP,
    ''' NH3, SP, ADIP), each against the MaxLimit of its entry in PROTINE_ChemicalComponents.
    ''' </summary>
    Private Function CheckProteinComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        ' True start value serves as the gate for the four later blocks, exactly as in the rate
        ' check.
        Dim bAns As Boolean = True

        Try

            ' CP is compared unconditionally and with <=, so a value equal to its limit passes.
            ' There is no lower-bound check.
            If oFeedChemicalComponent.Protine_CP <= cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).MaxLimit Then
                bAns = True
                msComponentLogMessage = ""
            Else
                ' Message layout matches the rate check, language strings 254, 268 and 269 around
                ' the value and limit, so both checks leave messages of one shape in the same
                ' field.
                msComponentLogMessage = "Protine_CP " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Protine_CP & " " & mGlobal.GetLangString(269) & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).MaxLimit
                bAns = False
            End If

            ' A failed CP leaves its message in place and skips NDIPCP, NH3, SP and ADIP.
            If bAns Then
                If oFeedChemicalComponent.Protine_NDIPCP <= cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NDIPCP).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Protine_NDIPCP " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Protine_NDIPCP & " " & mGlobal.GetLangString(269) & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NDIPCP).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Protine_NH3 <= cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NH3).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Protine_NH3 " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Protine_NH3 & " " & mGlobal.GetLangString(269) & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NH3).MaxLimit
                    bAns = False
                End If
            End If

            If bAns Then
                If oFeedChemicalComponent.Protine_SP <= cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Protine_SP " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Protine_SP & " " & mGlobal.GetLangString(269) & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).MaxLimit
                    bAns = False
                End If
            End If

            ' ADIP is the last field. Reaching it means the four before it passed and each cleared
            ' the message.
            If bAns Then
                If oFeedChemicalComponent.Protine_ADIP <= cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_ADIP).MaxLimit Then
                    bAns = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Protine_ADIP " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & oFeedChemicalComponent.Protine_ADIP & " " & mGlobal.GetLangString(269) & cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_ADIP).MaxLimit
                    bAns = False
                End If
            End If

        Catch ex As Exception

            ' Exceptions go to moException and are not rethrown, so the caller only ever sees the
            ' Boolean result and the message field.
            moException.HandleException(ex)

        Finally

            ' Returns bAns from Finally, which is False only if a field exceeded its limit before
            ' any exception.
            CheckProteinComponentValue = bAns

        End Try

    End Function

#End Region

#Region " Public Functions "

#End Region

End Class
