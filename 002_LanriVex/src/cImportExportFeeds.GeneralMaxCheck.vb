' Checks a feed's general chemical values against per-component upper limits and reports the first
' one that is too high. CheckGeneralComponentValue reads fifteen fields of a
' cFeedChemicalComponent in a fixed order. It compares each field with the MaxLimit stored under
' the matching cChemicalCompEnum key in cChemicalComponent.General_ChemicalComponents. The Boolean
' result says whether every check passed. On a failure, the class field msComponentLogMessage
' holds a localized message naming the field, its value and its limit, so callers should read that
' field right after a False result.
Imports SSIExportSolv.cFeedCalc
Imports PriroZo


Partial Public Class cImportExportFeeds
    Inherits cFeed

#Region "Private Members"

#End Region




#Region "Private Functions"
    ''' <summary>
    ''' Returns True only if each of the fifteen fields is less than or equal to its limit; equality
    ''' passes, so a DM equal to a MaxLimit of 100 is accepted while 100.5 is rejected. Only the
    ''' upper bound is compared, so a negative value passes every check here. The component's fields
    ''' are only read, never assigned.
    ''' </summary>
    Private Function CheckGeneralComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
        ' Starting at True means the function returns True if no comparison fails, and also if an
        ' exception is raised before the first comparison completes.
        CheckGeneralComponentValue = True

        Try
            ' The limit is looked up afresh for each comparison, and again when a failure message
            ' is built, so General_ChemicalComponents must hold an entry for every enum key used
            ' below.
            If oFeedChemicalComponent.General_DM <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).MaxLimit Then
                CheckGeneralComponentValue = True
                ' Clearing the message on each pass keeps a message left over from an earlier call
                ' from surviving a fully successful check.
                msComponentLogMessage = ""
            Else
                ' The message is built from the literal field name, the language strings 254 and
                ' 268, the offending value and the limit after string 269. No space is inserted
                ' between string 268 and the value.
                msComponentLogMessage = "General_DM " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_DM & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).MaxLimit
                CheckGeneralComponentValue = False
            End If
            ' From here on, each block runs only while the result is still True, so once a field
            ' fails, all later fields are skipped. The message therefore names only the first
            ' field over its limit. For example, if Salt and CP_NPN are both too high, only Salt
            ' is reported.
            If CheckGeneralComponentValue = True Then
                If oFeedChemicalComponent.General_Conc <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Conc).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Conc " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Conc & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Conc).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' Each block repeats the same pattern, so the check order is exactly the order of
                ' these blocks. Moving a block changes which field is reported when several exceed
                ' their limits.
                If oFeedChemicalComponent.General_Animal_Protein <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Animal_Protein).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Animal_Protein " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Animal_Protein & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Animal_Protein).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' Each field has its own enum key and limit; nothing is shared between the two
                ' NDF-related entries checked here and next.
                If oFeedChemicalComponent.General_dNDF_In_Vitro_Hours <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dNDF_In_Vitro_Hours).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_dNDF_In_Vitro_Hours " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_dNDF_In_Vitro_Hours & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dNDF_In_Vitro_Hours).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' DNDF_X is checked after the in-vitro hours value, so an over-limit hours value
                ' hides any failure in DNDF_X.
                If oFeedChemicalComponent.General_DNDF_X <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DNDF_X).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_DNDF_X " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_DNDF_X & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DNDF_X).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' The two starch fields are separate entries with separate limits, checked in
                ' sequence.
                If oFeedChemicalComponent.General_dStarch2 <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dStarch2).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_dStarch2 " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_dStarch2 & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dStarch2).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                If oFeedChemicalComponent.General_dStarch7 <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dStarch7).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_dStarch7 " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_dStarch7 & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_dStarch7).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' The field names in these messages are string literals, so renaming a property or
                ' enum member does not change the text shown to the user.
                If oFeedChemicalComponent.General_Forage <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Forage).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Forage " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Forage & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Forage).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' The message spells the name exactly as the property and enum member do, so a
                ' search for the property name also finds its message.
                If oFeedChemicalComponent.General_Gosypol <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Gosypol).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Gosypol " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Gosypol & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Gosypol).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' The three inputted energy values, NEg, NEm and TDN, are checked one after
                ' another. A failure in NEg keeps NEm and TDN from being examined.
                If oFeedChemicalComponent.General_Inputted_NEg <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_NEg).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Inputted_NEg " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Inputted_NEg & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_NEg).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                If oFeedChemicalComponent.General_Inputted_NEm <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_NEm).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Inputted_NEm " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Inputted_NEm & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_NEm).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                If oFeedChemicalComponent.General_Inputted_TDN <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_TDN).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Inputted_TDN " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Inputted_TDN & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Inputted_TDN).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' This comparison runs only when every earlier field, including all three inputted
                ' energy values, has passed.
                If oFeedChemicalComponent.General_NEl_3X <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_NEl_3X).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_NEl_3X " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_NEl_3X & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_NEl_3X).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' Salt is the second-to-last check, so only CP_NPN can still clear or overwrite
                ' the message after it passes.
                If oFeedChemicalComponent.General_Salt <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Salt).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    msComponentLogMessage = "General_Salt " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_Salt & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_Salt).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If
            If CheckGeneralComponentValue = True Then
                ' CP_NPN is the last check. When every field passes, this branch leaves the
                ' message empty and the result True.
                If oFeedChemicalComponent.General_CP_NPN <= cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).MaxLimit Then
                    CheckGeneralComponentValue = True
                    msComponentLogMessage = ""
                Else
                    ' Unlike the other blocks, this message takes its field name from
                    ' cConstantsChemcalComponents.General_CP_NPN instead of a literal. Changing
                    ' that constant changes the reported name.
                    msComponentLogMessage = cConstantsChemcalComponents.General_CP_NPN & " " & mGlobal.GetLangString(CStr(254)) & " " & mGlobal.GetLangString(CStr(268)) & oFeedChemicalComponent.General_CP_NPN & " " & mGlobal.GetLangString(CStr(269)) & cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).MaxLimit
                    CheckGeneralComponentValue = False
                End If
            End If

        Catch ex As Exception
            ' An exception is handed to moException.HandleException and not rethrown. The function
            ' then returns whatever result it held at that moment, and msComponentLogMessage keeps
            ' whatever was last assigned, which may be text from an earlier call.
            moException.HandleException(ex)
        End Try
    End Function
#End Region


End Class
