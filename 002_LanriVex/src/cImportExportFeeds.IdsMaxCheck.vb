Option Strict Off
Option Explicit On

Imports LanriVex.mGlobal
Imports LanriVex.cChemicalComponent
Imports PriroZo

Partial Public Class cImportExportFeeds
	Inherits cFeed
	
	'----Component Logic---- 


  '----cImportExportFeeds Module Level Objects----
  '-----------------------------------------------------------------------------
  '----cImportExportFeeds Methods---- 
  '-----------------------------------------------------------------------------
  Private Function CheckIDs_CHO_PRTComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

    ' Set before the Try, so this is the result if nothing below assigns a new value.
    CheckIDs_CHO_PRTComponentValue = True
    ' The Try covers the property reads, the limit lookups and the message building alike. If A1
    ' and A2 pass and the A3 lookup throws, control jumps to the Catch with the result still True
    ' and the message empty, though A3 and every later component were never compared. The
    ' parameter is only read, never reassigned, so passing it ByRef leaves the caller's variable
    ' unchanged.
    Try
      ' The test is "less than or equal", so a value exactly at MaxLimit passes. No lower bound is
      ' checked, so zero and negative values pass. Every cChemicalCompEnum member read in this
      ' function needs an entry in the table.
      If oFeedChemicalComponent.IDS_CHO_A1_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_A1_ID).MaxLimit Then
        ' A pass here leaves the result True, and that True is what lets the A2 block below run.
        CheckIDs_CHO_PRTComponentValue = True
        ' Cleared on every passing check, so after all checks succeed the message is empty and any
        ' text from an earlier call is gone.
        msComponentLogMessage = ""
      Else
        ' The message joins the component name, localized strings 254, 268 and 269, the value and
        ' the limit. With a value of 12.5 and a limit of 10 it reads "IDS_CHO_A1_ID " + text 254 +
        ' " " + text 268 + "12.5 " + text 269 + "10". No space follows texts 268 and 269, so any
        ' spacing must come from those strings. The & operator turns the numbers into text using
        ' the current culture, so the decimal separator follows the user's settings.
        msComponentLogMessage = "IDS_CHO_A1_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_A1_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_A1_ID)).MaxLimit
        ' Once the result is False, no later block runs, because each one is guarded by a True
        ' result. So this is also the value the function returns, and the message keeps the text
        ' just built because no later block clears it.
        CheckIDs_CHO_PRTComponentValue = False
      End If

      ' Each later check runs only while every earlier one has passed. The first component over
      ' its limit stops the rest and is the only one named in msComponentLogMessage, so reordering
      ' these blocks changes which component is reported when several are too high.
      If CheckIDs_CHO_PRTComponentValue = True Then
        ' The A2 value is compared with its own entry in the shared carbohydrate and protein
        ' table. As with A1, a value of 10 against a limit of 10 keeps the result True.
        If oFeedChemicalComponent.IDS_CHO_A2_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_A2_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          ' The leading name is typed as literal text rather than taken from the enum, so renaming
          ' a member or property does not change it. The name shown to the user must be kept in
          ' step by hand with the property compared two lines above.
          msComponentLogMessage = "IDS_CHO_A2_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_A2_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_A2_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      ' The result is still True here only if A1 and A2 both passed. A False from either one skips
      ' this block and every block after it.
      If CheckIDs_CHO_PRTComponentValue = True Then
        If oFeedChemicalComponent.IDS_CHO_A3_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_A3_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          ' Example: A1 and A2 pass, and A3 is 7 against a limit of 5. The A2 pass cleared the
          ' message, so this text naming A3, 7 and 5 is its only content, and the function returns
          ' False.
          msComponentLogMessage = "IDS_CHO_A3_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_A3_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_A3_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        If oFeedChemicalComponent.IDS_CHO_A4_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_A4_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          ' GetLangString is called three times, and only on this failure path, so a passing
          ' component costs one comparison and no text lookups.
          msComponentLogMessage = "IDS_CHO_A4_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_A4_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_A4_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' The B group begins here and uses the same table and the same less-than-or-equal rule as
        ' the A group.
        If oFeedChemicalComponent.IDS_CHO_B1_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_B1_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_CHO_B1_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_B1_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_B1_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' This block is reached only after A1 through A4 and B1 all passed.
        If oFeedChemicalComponent.IDS_CHO_B2_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_B2_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_CHO_B2_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_B2_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_B2_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' B3 is the last of the B components, and a failure here still blocks C and every protein
        ' check.
        If oFeedChemicalComponent.IDS_CHO_B3_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_B3_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_CHO_B3_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_B3_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_B3_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' C is the last carbohydrate component. If it passes, the result is True and the message
        ' is empty when the protein checks begin.
        If oFeedChemicalComponent.IDS_CHO_C_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_CHO_C_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_CHO_C_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_CHO_C_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_CHO_C_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      ' From here on the protein components are checked against the same limit table as the
      ' carbohydrates, and they are reached only if every carbohydrate value passed.
      If CheckIDs_CHO_PRTComponentValue = True Then
        If oFeedChemicalComponent.IDS_PRT_A_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_PRT_A_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          ' Protein failures are reported in the same format as carbohydrate ones, and only the
          ' leading literal name tells them apart.
          msComponentLogMessage = "IDS_PRT_A_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_PRT_A_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_PRT_A_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' Each protein block repeats the carbohydrate pattern: compare, then either clear the
        ' message on a pass or build the message and set False on a failure.
        If oFeedChemicalComponent.IDS_PRT_B1_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_PRT_B1_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_PRT_B1_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_PRT_B1_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_PRT_B1_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        If oFeedChemicalComponent.IDS_PRT_B2_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_PRT_B2_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_PRT_B2_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_PRT_B2_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_PRT_B2_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' Example: if B3 is 4 against a limit of 3 and PRT_C is also over its limit, only B3 is
        ' named, because the PRT_C block below is skipped.
        If oFeedChemicalComponent.IDS_PRT_B3_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_PRT_B3_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_PRT_B3_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_PRT_B3_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_PRT_B3_ID)).MaxLimit
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

      If CheckIDs_CHO_PRTComponentValue = True Then
        ' This is the last comparison in this function. Reaching it with a pass means all thirteen
        ' carbohydrate and protein comparisons succeeded.
        If oFeedChemicalComponent.IDS_PRT_C_ID <= IDs_CHO_PRT_ChemicalComponents(cChemicalCompEnum.IDS_PRT_C_ID).MaxLimit Then
          CheckIDs_CHO_PRTComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDS_PRT_C_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDS_PRT_C_ID & " " & GetLangString(269) & IDs_CHO_PRT_ChemicalComponents((cChemicalCompEnum.IDS_PRT_C_ID)).MaxLimit
          ' No check follows this block, so this False and the message just built are what the
          ' caller receives.
          CheckIDs_CHO_PRTComponentValue = False
        End If
      End If

    Catch ex As System.Exception
      ' The exception is handed to moException and not rethrown, so the function returns whatever
      ' the last finished step assigned. moException must be set before this runs, because calling
      ' a member on Nothing here would raise a new exception from inside the handler.
      moException.HandleException(ex)
    End Try

  End Function
  '-----------------------------------------------------------------------------
  Private Function CheckIDs_FAComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

    ' Starts False, so an exception thrown before the first comparison finishes makes the function
    ' report failure.
    CheckIDs_FAComponentValue = False
    ' This function starts from False, while the carbohydrate and protein function starts from
    ' True. An exception thrown by the very first lookup therefore makes the two functions report
    ' opposite results.
    Try
      ' Fatty-acid values use their own limit table, IDs_FAs_ChemicalComponents, indexed by the
      ' same enum as the carbohydrate and protein checks.
      If oFeedChemicalComponent.IDFA_FAT <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_FAT).MaxLimit Then
        ' Here, setting True is what opens the gate for every later block. Without it, every
        ' following check would be skipped and the function would return False with an empty
        ' message.
        CheckIDs_FAComponentValue = True
        ' msComponentLogMessage is the same field the carbohydrate and protein function writes. If
        ' that function fails and this one is then called and passes, the earlier failure text is
        ' cleared, so a caller that needs that text has to read it before this call.
        msComponentLogMessage = ""
      Else
        ' With IDFA_FAT at 30 against a limit of 25, the result becomes False and no other
        ' fatty-acid value is compared.
        msComponentLogMessage = "IDFA_FAT " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_FAT & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_FAT)).MaxLimit
        CheckIDs_FAComponentValue = False
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C12_0 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C12_0).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C12_0 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C12_0 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C12_0)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      ' The adjustment factor is held to an upper limit from the same fatty-acid table as the
      ' acids themselves, and no lower bound is applied to it either.
      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_Adj_Factor <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_Adj_Factor).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_Adj_Factor " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_Adj_Factor & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_Adj_Factor)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      ' Ash comes before the individual acids in the check order, so an ash value over its limit
      ' hides any excess in C14_0 and the later components.
      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_Ash <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_Ash).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_Ash " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_Ash & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_Ash)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C14_0 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C14_0).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C14_0 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C14_0 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C14_0)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C16_0 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C16_0).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C16_0 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C16_0 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C16_0)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      ' C16_1 is compared only after C12_0, C14_0 and C16_0 have passed, so its limit is never
      ' reported while an earlier acid is over its own.
      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C16_1 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C16_1).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C16_1 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C16_1 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C16_1)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C18_0 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C18_0).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C18_0 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C18_0 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C18_0)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      ' The cis and trans C18_1 values have separate enum members and therefore separate limits,
      ' so a value for one is never compared with the other's limit.
      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C18_1_Cis <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C18_1_Cis).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C18_1_Cis " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C18_1_Cis & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C18_1_Cis)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C18_1_Trans <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C18_1_Trans).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C18_1_Trans " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C18_1_Trans & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C18_1_Trans)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C18_2 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C18_2).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C18_2 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C18_2 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C18_2)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_C18_3 <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_C18_3).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_C18_3 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_C18_3 & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_C18_3)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        If oFeedChemicalComponent.IDFA_FAT <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_FAT).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_FAT " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_FAT & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_FAT)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        ' The lipolysis rate is held only to a maximum, so a rate of zero or below passes.
        If oFeedChemicalComponent.IDFA_Lipolysis_Rate <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_Lipolysis_Rate).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_Lipolysis_Rate " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_Lipolysis_Rate & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_Lipolysis_Rate)).MaxLimit
          CheckIDs_FAComponentValue = False
        End If
      End If

      If CheckIDs_FAComponentValue = True Then
        ' This is the last check here. When it passes, the function returns True and leaves
        ' msComponentLogMessage empty.
        If oFeedChemicalComponent.IDFA_OtherLipid_ID <= IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_OtherLipid_ID).MaxLimit Then
          CheckIDs_FAComponentValue = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "IDFA_OtherLipid_ID " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.IDFA_OtherLipid_ID & " " & GetLangString(269) & IDs_FAs_ChemicalComponents((cChemicalCompEnum.IDFA_OtherLipid_ID)).MaxLimit
          ' This False is final for the same reason as in the carbohydrate and protein function:
          ' every later block is guarded by a True result.
          CheckIDs_FAComponentValue = False
        End If
      End If

    Catch ex As System.Exception
      ' After an exception the result is the value set by the last completed check, or False if
      ' none completed.
      moException.HandleException(ex)
    End Try

  End Function

End Class
