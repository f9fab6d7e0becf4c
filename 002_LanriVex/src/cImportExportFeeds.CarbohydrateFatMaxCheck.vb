' Checks a feed's carbohydrate and fat values against upper limits. Each of the two functions
' walks a fixed list of fields on a cFeedChemicalComponent. It compares each field with the
' MaxLimit entry that cChemicalComponent holds for the matching cChemicalCompEnum member, and
' stops comparing at the first value above its limit. The Boolean result only says pass or fail;
' the explanation of a failure is left in the field msComponentLogMessage. A caller therefore has
' to read that field right after the call, because the next check overwrites it. Exceptions are
' handed to moException.HandleException, and the Finally block still returns the flag.
Option Strict Off
Option Explicit On

Imports TortaNo
Imports PriroZo

Partial Public Class cImportExportFeeds
    Inherits cFeed

    ''' <summary>
    ''' Returns True when all 13 carbohydrate values are at or below their limits, and False at the
    ''' first one above. Only the first offending field is reported, in the order Acetic, ADF, ASH,
    ''' Butyric, Lactic, NDF, NFC, Other_OAs, peNDF, Propionic, Soluble_Fiber, Starch, Sugar. For
    ''' example, if both ADF and Starch exceed their limits, the message names ADF and Starch is
    ''' never compared. The parameter is passed ByRef but is only read here.
    ''' </summary>
    Private Function CheckCHOComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
        ' Starts True. A pass through every block yields True, and so does an exception thrown
        ' before any failure has set the flag.
        Dim bNoExceedings As Boolean = True
        Try
            ' The test is <=, so a value equal to its limit passes. With a MaxLimit of 5, a value
            ' of 5 passes and 5.1 fails.
            If (oFeedChemicalComponent.CHO_Acetic <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Acetic).MaxLimit) Then
                bNoExceedings = True
                ' Each passing check clears the message, so after a full pass
                ' msComponentLogMessage is empty rather than holding text from an earlier call.
                msComponentLogMessage = ""
            Else
                ' The text is the field name, localized string 254 and localized string 268 joined
                ' by spaces, then the value. That is followed by a space, localized string 269 and
                ' the limit. No space is inserted directly before either number, so any separator
                ' there has to come from strings 268 and 269 themselves.
                msComponentLogMessage = "CHO_Acetic" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Acetic & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Acetic).MaxLimit
                ' The flag is cleared only after the message has been built. If GetLangString or
                ' the limit lookup throws while building it, the Finally block still returns True.
                bNoExceedings = False
            End If

            ' Every later block is guarded by the flag. Once one field fails, nothing after it is
            ' compared, and msComponentLogMessage keeps the first failure's text instead of being
            ' cleared by a later passing check. Removing a guard would let a later pass wipe the
            ' message while the function still returns False.
            If (bNoExceedings) Then
                ' ADF is looked up by its own enum member in the CHO table. Each block must use
                ' the same enum member for the limit lookup and for the message, or the reported
                ' limit would not match the one tested.
                If (oFeedChemicalComponent.CHO_ADF <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_ADF" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_ADF & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' The field name in each message is a literal string. Renaming a property does not
                ' change the text that is logged.
                If (oFeedChemicalComponent.CHO_ASH <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_ASH" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_ASH & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_Butyric <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Butyric).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Butyric" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Butyric & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Butyric).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' Lactic is compared only if Acetic, ADF, ASH and Butyric all passed. An early
                ' failure hides every later carbohydrate value from the result.
                If (oFeedChemicalComponent.CHO_Lactic <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lactic).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Lactic" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Lactic & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lactic).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' NDF and peNDF are tested separately, each against its own MaxLimit entry.
                ' Neither limit is derived from the other here.
                If (oFeedChemicalComponent.CHO_NDF <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_NDF" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_NDF & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_NFC <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NFC).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_NFC" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_NFC & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NFC).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' This block follows the same guard, compare, then message-or-clear pattern as the
                ' ones above. A new carbohydrate field would need a block of the same shape,
                ' placed where it should rank in the reporting order.
                If (oFeedChemicalComponent.CHO_Other_OAs <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Other_OAs).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Other_OAs" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Other_OAs & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Other_OAs).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_peNDF <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_peNDF).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_peNDF" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_peNDF & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_peNDF).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_Propionic <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Propionic).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Propionic" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Propionic & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Propionic).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_Soluble_Fiber <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Soluble_Fiber).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Soluble_Fiber" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Soluble_Fiber & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Soluble_Fiber).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' Starch and Sugar are the last two checks. When all earlier fields passed, the
                ' Sugar comparison alone decides the value returned from Finally.
                If (oFeedChemicalComponent.CHO_Starch <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Starch" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Starch & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.CHO_Sugar <= cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "CHO_Sugar" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.CHO_Sugar & " " & GetLangString(269) & cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).MaxLimit
                    bNoExceedings = False
                End If
            End If
        Catch ex As Exception
            ' An exception from any property read, table lookup or GetLangString call ends the
            ' remaining checks. bNoExceedings keeps whatever value it had at that moment, so the
            ' result depends on how far the checks had got.
            moException.HandleException(ex)
        Finally
            ' Assigning the function name inside Finally makes this the return value on both the
            ' normal path and the exception path.
            CheckCHOComponentValue = bNoExceedings
        End Try
    End Function

    ''' <summary>
    ''' Applies the same first-failure scheme to the 15 fat values, using the FAT_ChemicalComponents
    ''' limit table. The order is C12_0, C14_0, C16_0, C16_1, C18_0, C18_1_Cis, C18_1_Trans, C18_2,
    ''' C18_3, EE, EPA, Glycerol, Other_Lipid, TFA_DM, TFA_EE. The function shares
    ''' msComponentLogMessage with the carbohydrate check, so calling one after the other replaces
    ''' the first function's message.
    ''' </summary>
    Private Function CheckFATComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
        ' True until a fat value exceeds its limit. As in the carbohydrate check, an exception
        ' before the first failure leaves it True.
        Dim bNoExceedings As Boolean = True
        Try
            ' Equal values pass here too. A C12_0 value of 2 against a MaxLimit of 2 passes, while
            ' 2.01 fails and stops all further fat checks.
            If (oFeedChemicalComponent.FAT_C12_0 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C12_0).MaxLimit) Then
                bNoExceedings = True
                msComponentLogMessage = ""
            Else
                ' The message has the same layout as the carbohydrate messages. It uses the same
                ' localized strings 254, 268 and 269, with the FAT_ field name as a literal.
                msComponentLogMessage = "FAT_C12_0" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C12_0 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C12_0).MaxLimit
                ' Set after the message, so a throw during message building returns True, just as
                ' in the carbohydrate check.
                bNoExceedings = False
            End If

            ' Each fat block runs only while every earlier fat field has passed. This guard is
            ' what keeps the first failure's message from being cleared.
            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C14_0 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C14_0).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C14_0" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C14_0 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C14_0).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C16_0 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C16_0).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C16_0" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C16_0 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C16_0).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C16_1 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C16_1).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C16_1" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C16_1 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C16_1).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C18_0 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_0).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C18_0" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C18_0 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_0).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' The cis and trans C18_1 values are separate fields with separate enum members
                ' and limits. Each is reported under its own name.
                If (oFeedChemicalComponent.FAT_C18_1_Cis <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_1_Cis).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C18_1_Cis" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C18_1_Cis & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_1_Cis).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C18_1_Trans <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_1_Trans).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C18_1_Trans" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C18_1_Trans & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_1_Trans).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C18_2 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_2).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C18_2" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C18_2 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_2).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_C18_3 <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_3).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_C18_3" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_C18_3 & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_C18_3).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' The EE comparison runs only after all nine fatty-acid fields before it have
                ' passed. An earlier failure therefore means EE is never checked in that call.
                If (oFeedChemicalComponent.FAT_EE <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_EE" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_EE & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_EPA <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EPA).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_EPA" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_EPA & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EPA).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_Glycerol <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_Glycerol).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_Glycerol" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_Glycerol & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_Glycerol).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                If (oFeedChemicalComponent.FAT_Other_Lipid <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_Other_Lipid).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_Other_Lipid" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_Other_Lipid & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_Other_Lipid).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' TFA_DM and TFA_EE are checked independently, each against its own table entry.
                ' No value is converted between them here.
                If (oFeedChemicalComponent.FAT_TFA_DM <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_TFA_DM).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_TFA_DM" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_TFA_DM & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_TFA_DM).MaxLimit
                    bNoExceedings = False
                End If
            End If

            If (bNoExceedings) Then
                ' TFA_EE is the last fat check. If every earlier fat field passed, this comparison
                ' alone decides the result, and a pass leaves msComponentLogMessage empty.
                If (oFeedChemicalComponent.FAT_TFA_EE <= cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_TFA_EE).MaxLimit) Then
                    bNoExceedings = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "FAT_TFA_EE" & " " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.FAT_TFA_EE & " " & GetLangString(269) & cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_TFA_EE).MaxLimit
                    bNoExceedings = False
                End If
            End If

        Catch ex As Exception
            ' A failure anywhere in the fat checks goes to the same exception handler as the
            ' carbohydrate checks. The remaining fat fields are then left unchecked.
            moException.HandleException(ex)
        Finally
            ' Returning from Finally means callers always get a Boolean. They cannot tell from it
            ' alone whether the checks ran to completion or stopped at an exception.
            CheckFATComponentValue = bNoExceedings
        End Try
    End Function

End Class
