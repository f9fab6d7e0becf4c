' Checks an imported feed's additive amounts against configured maximums.
' CheckAdditiveComponentValue walks a fixed list of additive fields on a cFeedChemicalComponent.
' It compares each field with the MaxLimit of the matching Additives_ChemicalComponents entry,
' indexed by cChemicalCompEnum. One Boolean gates the checks, so the first value above its limit
' stops the walk. The outcome goes out two ways: the Boolean return value, and the class field
' msComponentLogMessage, which a caller reads after the call to learn which additive failed and by
' how much.
Option Strict Off
Option Explicit On

Imports PriroZo
Imports LanriVex.mGlobal
Imports LanriVex.cConstantsChemcalComponents
Imports LanriVex.cChemicalComponent


Partial Public Class cImportExportFeeds
    Inherits cFeed


    ''' <summary>
    ''' Returns True when every checked additive is at or below its MaxLimit, and False at the first
    ''' one above it. The parameter is passed ByRef but only read here. On return,
    ''' msComponentLogMessage holds an empty string after a full pass, or a localized explanation
    ''' for the first failing additive. Callers should read it right after this call, before another
    ''' check overwrites it.
    ''' </summary>
    Private Function CheckAdditiveComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
        ' Starts True so the first comparison runs unconditionally. Each later block runs only
        ' while this stays True, so the one flag serves as both the gate for the chain and the
        ' final result.
        Dim bContReading As Boolean = True

        ' Any exception goes to the Catch, and the Finally still returns whatever bContReading
        ' held at that moment. So a throw before any comparison has failed yields True.
        Try
            ' The test is inclusive, so a value equal to MaxLimit passes. Example:
            ' Chlortetracycline 40 against a MaxLimit of 50 passes and the chain continues, 50
            ' against 50 also passes, and 50.5 against 50 fails and builds the message below.
            If (oFeedChemicalComponent.ADDITIVES_Chlortetracycline <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).MaxLimit) Then
                bContReading = True
                ' Clearing the message here, and after every later pass, means a run that passes
                ' all checks ends with an empty message rather than text left over from an earlier
                ' call.
                msComponentLogMessage = ""
            Else
                ' The message is laid out as: the additive name, a space, localized text 254, a
                ' space, localized text 268, the actual value, a space, localized text 269, then
                ' the limit. CStr formats both numbers using the current culture. Setting
                ' bContReading False afterwards makes every remaining block fall through.
                msComponentLogMessage = "ADDITIVES_Chlortetracycline " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Chlortetracycline) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).MaxLimit)
                bContReading = False
            End If
            ' Every following block repeats this gate, so after a failure no further comparisons
            ' run and the message names only the first offender. Example: if Monensin is 30 and
            ' its MaxLimit is 25, this block writes the Monensin message and the function returns
            ' False. Yeast and all later additives are then never compared, even if they also
            ' exceed their limits.
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Monensin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Monensin " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Monensin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Yeast <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Yeast " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Yeast) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).MaxLimit)
                    bContReading = False
                End If
            End If
            ' The order of these blocks decides which additive is reported when several exceed
            ' their limits. Reordering them changes the message a caller sees, but not the Boolean
            ' result.
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Beta_Agonist <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Beta_Agonist " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Beta_Agonist) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Lasalocid <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Lasalocid " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Lasalocid) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Decoquinate <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Decoquinate " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Decoquinate) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Virginiamycin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Virginiamycin " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Virginiamycin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Aureomycin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Aureomycin " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Aureomycin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Oxytetracycline <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Oxytetracycline " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Oxytetracycline) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Salinomycin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Salinomycin " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Salinomycin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Zinc_Bacitracin " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Enzymes <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Enzymes " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Enzymes) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Flavor <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Flavor " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Flavor) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Pigment <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Pigment).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Pigment " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Pigment) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Pigment).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Toxin_Binders <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "ADDITIVES_Toxin_Binders " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Toxin_Binders) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).MaxLimit)
                    bContReading = False
                End If
            End If
            ' From this block on, the same pass/fail pattern holds. Only the way the name at the
            ' front of the message is produced differs.
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_BMD <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    ' Unlike the earlier blocks, the name prefix here comes from the ADDITIVES_BMD
                    ' identifier as it resolves in this scope, not from a quoted literal. The text
                    ' shown therefore depends on that member's value, and the same applies to the
                    ' blocks below.
                    msComponentLogMessage = ADDITIVES_BMD & " " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_BMD) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).MaxLimit)
                    bContReading = False
                End If
            End If

            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Sulfamethazine <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    ' The prefix is the value of the ADDITIVES_Sulfamethazine identifier. The
                    ' comparison still reads the ADDITIVES_Sulfamethazine property of the passed
                    ' component and the limit stored under the matching enum entry.
                    msComponentLogMessage = ADDITIVES_Sulfamethazine & " " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Sulfamethazine) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).MaxLimit)
                    bContReading = False
                End If
            End If

            ' Laidlomycin is compared against its own enum entry's MaxLimit. A value above it sets
            ' the message and skips the Ractopamine block that follows.
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Laidlomycin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = ADDITIVES_Laidlomycin & " " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Laidlomycin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).MaxLimit)
                    bContReading = False
                End If
            End If
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Laidlomycin <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = ADDITIVES_Laidlomycin & " " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Laidlomycin) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).MaxLimit)
                    bContReading = False
                End If
            End If
            ' Ractopamine is the last check. Passing it leaves bContReading True and
            ' msComponentLogMessage empty, which is the only way a normal run ends with True.
            If (bContReading) Then
                If (oFeedChemicalComponent.ADDITIVES_Ractopamine <= Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).MaxLimit) Then
                    bContReading = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = ADDITIVES_Ractopamine & " " & GetLangString(254) & " " & GetLangString(268) & CStr(oFeedChemicalComponent.ADDITIVES_Ractopamine) & " " & GetLangString(269) & CStr(Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).MaxLimit)
                    bContReading = False
                End If
            End If
        Catch ex As Exception
            ' The exception is handed to moException.HandleException and not rethrown here.
            ' Callers therefore see only the Boolean and the message field, and
            ' msComponentLogMessage keeps whatever the last completed block wrote before the
            ' throw.
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name inside Finally supplies the return value on both the
            ' normal path and the path through the Catch, so the caller always receives the
            ' current state of the gate flag.
            CheckAdditiveComponentValue = bContReading
        End Try
    End Function

End Class
