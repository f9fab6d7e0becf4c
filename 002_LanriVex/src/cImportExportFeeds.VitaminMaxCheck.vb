Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class cImportExportFeeds
    Inherits cFeed

#Region "Import Export Nutrio Tables Vitamines"

    ''' <summary>
    ''' Compares each vitamin and organic trace-mineral value of the feed with its MaxLimit from
    ''' cChemicalComponent.VITAMINES_ChemicalComponents, in a fixed order. It returns False at the
    ''' first value above its limit. The argument is passed ByRef but is only read here, never
    ''' reassigned.
    ''' </summary>
    Private Function CheckVitaminComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
        ' The result starts True and only a failing comparison sets it False. After that, every
        ' guarded block below is skipped.
        CheckVitaminComponentValue = True
        ' Every comparison and every message build sits inside this one Try. A throw from a
        ' property read, a limit lookup or a GetLangString call therefore ends all checking at
        ' that point. If no comparison had failed yet, the function still returns True, because
        ' the result was set to True before the Try and no later line runs.
        Try

            ' A value equal to its limit passes because the test is "<=". With a MaxLimit of 10, a
            ' value of 10 passes, while 10.5 fails and ends the checking.
            If oFeedChemicalComponent.Vit_Beta_Carotene <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Beta_Carotene).MaxLimit Then
                ' Beta carotene is compared first. If it exceeds its limit, it is the component
                ' reported, even when other components are also over their limits, because every
                ' later block is skipped.
                CheckVitaminComponentValue = True
                ' msComponentLogMessage is a class field that keeps its value between calls, so
                ' this assignment wipes a message left by an earlier failed check. Later passing
                ' blocks either clear it again or find it already empty. A call that completes
                ' every comparison and passes them all therefore ends with an empty message.
                msComponentLogMessage = ""
            Else
                ' The message is name, GetLangString(254), GetLangString(268), value,
                ' GetLangString(269), limit. No space is added before the value or the limit, so
                ' any gap there must come from the translated texts. With Option Strict Off the
                ' numbers become text in the current culture, so 12.5 can show as "12,5". For
                ' example, a beta carotene value of 12.5 against a limit of 10 gives
                ' "Vit_Beta_Carotene [text 254] [text 268]12.5 [text 269]10".
                msComponentLogMessage = "Vit_Beta_Carotene " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Beta_Carotene & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Beta_Carotene).MaxLimit
                ' Once the result is False, no later line can set it back to True, because every
                ' assignment of True sits inside a block guarded by the current result. False is
                ' final for the rest of this call.
                CheckVitaminComponentValue = False
            End If

            ' Each later block runs only while every earlier block passed, so only the first
            ' component over its limit is reported and the rest are never compared. A new
            ' component needs this same guard. On failure it must set both the message and the
            ' result, or the first-failure rule no longer holds.
            If (CheckVitaminComponentValue) Then
                ' A traced example: a beta carotene value of 8 against a limit of 10 passes and
                ' clears the message. A biotin value of 3 against a limit of 2 then fails, so the
                ' function returns False with a Vit_Biotin message. Components checked below, such
                ' as Vit_Vitamin_A, are never read, even if they are also over.
                If oFeedChemicalComponent.Vit_Biotin <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Biotin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Biotin & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' Vit_Carotene and Vit_Beta_Carotene are separate properties with separate enum
                ' members, so each is compared against its own MaxLimit. A feed can pass one and
                ' fail the other.
                If oFeedChemicalComponent.Vit_Carotene <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Carotene).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Carotene " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Carotene & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Carotene).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Choline <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).MaxLimit Then
                    ' No clearing is needed here: this block only runs after Vit_Beta_Carotene
                    ' passed and emptied the message, and no block since then has set it.
                    CheckVitaminComponentValue = True
                Else
                    msComponentLogMessage = "Vit_Choline " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Choline & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' Vit_Chromium is checked here and Vit_Organic_Chromium further down, each against
                ' its own limit. Passing one says nothing about the other. A feed over both limits
                ' is reported under Vit_Chromium, because this block comes first.
                If oFeedChemicalComponent.Vit_Chromium <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Chromium " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Chromium & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' Vit_Natural_Vit_E has its own entry in the table, separate from Vit_Vitamin_E,
                ' which is checked much later. Both must be within their limits for the function
                ' to return True.
                If oFeedChemicalComponent.Vit_Natural_Vit_E <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Natural_Vit_E).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Natural_Vit_E " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Natural_Vit_E & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Natural_Vit_E).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Niacin <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).MaxLimit Then
                    ' As with Vit_Choline, the message is already empty when this comparison
                    ' passes.
                    CheckVitaminComponentValue = True
                Else
                    msComponentLogMessage = "Vit_Niacin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Niacin & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' The organic trace minerals start here and run through zinc. Each block reads the
                ' feed property and the table entry that share the same name, in the same template
                ' as the vitamins above.
                If oFeedChemicalComponent.Vit_Organic_Chromium <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Chromium).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Chromium " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Chromium & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Chromium).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' Only an upper bound is tested. With a MaxLimit of 0, a cobalt value of 0 passes
                ' and any positive value fails. A negative value passes whenever the limit is zero
                ' or above, since nothing in this function checks a lower limit.
                If oFeedChemicalComponent.Vit_Organic_Cobalt <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Cobalt).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Cobalt " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Cobalt & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Cobalt).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If


            If (CheckVitaminComponentValue) Then
                ' On failure, the limit is read from the table a second time to build the message
                ' instead of being kept from the comparison. The logged number is whatever the
                ' entry holds when the message is assembled.
                If oFeedChemicalComponent.Vit_Organic_Copper <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Copper).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Copper " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Copper & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Copper).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' Each block's comparison and its message must name the same enum member and the
                ' same feed property. If a property were paired with a different member, it would
                ' be compared against that member's limit while the message still looked
                ' consistent.
                If oFeedChemicalComponent.Vit_Organic_Manganese <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Manganese).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Manganese " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Manganese & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Manganese).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' The feed value is inserted into the message exactly as the property returns it.
                ' No rounding or unit text is added here, so any units a reader needs must come
                ' from the translated texts around the numbers.
                If oFeedChemicalComponent.Vit_Organic_Selenium <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Selenium).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Selenium " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Selenium & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Selenium).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' Zinc closes the organic trace minerals, and the fat-soluble and B vitamins
                ' follow. The order of these blocks is the only thing that decides which component
                ' is named when several exceed their limits.
                If oFeedChemicalComponent.Vit_Organic_Zinc <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Zinc).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Organic_Zinc " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Organic_Zinc & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Organic_Zinc).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' Another ordering example: if Vit_Thiamine and Vit_Vitamin_A are both over their
                ' limits, the message names Vit_Thiamine. Vit_Vitamin_A is only compared once
                ' Thiamine passes.
                If oFeedChemicalComponent.Vit_Thiamine <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Thiamine).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Thiamine " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Thiamine & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Thiamine).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' Vitamins A, D and E are compared one after another here. A failure in any of
                ' them stops the chain before Menadione and the B vitamins are reached.
                If oFeedChemicalComponent.Vit_Vitamin_A <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Vitamin_A " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Vitamin_A & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Vitamin_D <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Vitamin_D " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Vitamin_D & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' Reaching this block means every earlier component, including Vit_Natural_Vit_E,
                ' was within its limit. Vit_Vitamin_E is still judged only against its own
                ' MaxLimit.
                If oFeedChemicalComponent.Vit_Vitamin_E <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "Vit_Vitamin_E " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Vitamin_E & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If


            If (CheckVitaminComponentValue) Then
                ' Menadione, vitamin C and the B vitamins that follow use the same guard and
                ' comparison as the blocks above. Only the source of the name in the failure
                ' message changes.
                If oFeedChemicalComponent.Vit_Menadione <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    ' From here on the component name comes from cConstantsChemcalComponents
                    ' instead of a literal. Changing one of those constants changes the text of
                    ' its message. It does not change which value is compared.
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_Menadione & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Menadione & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Vit_C <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    ' The literal-name blocks above put the space inside the literal, as in
                    ' "Vit_Biotin ", while these blocks append it with & " " after the constant.
                    ' The resulting message layout is the same.
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_Vit_C & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Vit_C & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Riboflavin <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_Riboflavin & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Riboflavin & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If

            If (CheckVitaminComponentValue) Then
                ' A traced failure: a pantothenic acid value of 25 against a limit of 20 sets the
                ' result to False. The message becomes the constant's text followed by " [text
                ' 254] [text 268]25 [text 269]20".
                If oFeedChemicalComponent.Vit_PantothenicAcid <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_PantothenicAcid & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_PantothenicAcid & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                If oFeedChemicalComponent.Vit_Pyridoxine <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_Pyridoxine & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Pyridoxine & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' A failure here means every component above folic acid passed its limit, since
                ' this block only runs while the result is still True.
                If oFeedChemicalComponent.Vit_FolicAcid <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_FolicAcid & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_FolicAcid & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If
            If (CheckVitaminComponentValue) Then
                ' Vit_Vit_B12 is the last comparison. If it passes, the function returns True with
                ' an empty message. If it fails, B12's message is the one left in the field, and
                ' nothing after this changes either value.
                If oFeedChemicalComponent.Vit_Vit_B12 <= cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).MaxLimit Then
                    CheckVitaminComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = cConstantsChemcalComponents.Vit_Vit_B12 & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Vit_Vit_B12 & " " & GetLangString(269) & cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).MaxLimit
                    CheckVitaminComponentValue = False
                End If
            End If


        Catch ex As Exception
            ' The exception goes to moException.HandleException and is not rethrown. The caller
            ' sees only the returned value and whatever message was last set before the throw.
            moException.HandleException(ex)
        End Try
    End Function

#End Region

End Class
