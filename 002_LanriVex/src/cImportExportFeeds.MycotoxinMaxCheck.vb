' Checks a feed chemical component's mycotoxin readings against the maximum limits in
' cChemicalComponent.Mycotoxin_ChemicalComponents, one toxin at a time in a fixed order of
' eighteen, and stops at the first reading above its limit. The shared field msComponentLogMessage
' carries the outcome: it is empty after a full pass, or names the failing toxin, its value and
' the limit after a failure. Each call overwrites that field, so a caller that gets False should
' read it before calling again. Exceptions are passed to moException and give a False result.
Option Strict Off
Option Explicit On

Imports ZenroMex
Imports PriroZo.GeneralUtilities
Imports PriroZo
Imports TORTANO
Imports System.Guid


Partial Public Class cImportExportFeeds
  Inherits cFeed


  ''' <summary>
  ''' Returns True only when every checked reading is at or below its limit. The comparison is
  ''' &lt;=, so a reading equal to the limit passes: with a MaxLimit of 20, a reading of 20 passes
  ''' and 20.5 fails. The component is only read here, even though it is passed ByRef.
  ''' </summary>
  Private Function CheckMycotoxinComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
    ' Starts True, so the function passes when no check fails. If an exception is raised, the Catch
    ' block sets bRetVal to False, so Finally returns False.
    Dim bRetVal As Boolean = True

    ' Any exception raised while reading a value or looking up a limit by its cChemicalCompEnum
    ' key ends the checks early and goes to the Catch block.
    Try

      ' The first check needs no bRetVal guard because bRetVal was just set to True.
      If oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B1).MaxLimit Then
        bRetVal = True
        ' Clearing the message on a pass stops text left by an earlier call from surviving into
        ' this result.
        msComponentLogMessage = ""
      Else
        ' The message is the literal toxin name, followed by the localized strings 254, 268 and
        ' 269 placed around the measured value and the MaxLimit it exceeded. Every later failure
        ' branch builds its message the same way for its own toxin.
        msComponentLogMessage = "Mycotoxin_Aflatoxin_B1 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B1).MaxLimit
        bRetVal = False
      End If

      ' This guard, and the same guard before every later check, skips the rest of the checks once
      ' one has failed. Without it, a later passing check would reset bRetVal to True and clear
      ' the message, hiding the earlier failure.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B2).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Aflatoxin_B2 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B2).MaxLimit
          bRetVal = False
        End If
      End If

      ' A failing reading in this block or any later one is reported only if all the toxins
      ' checked before it passed.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G1).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Aflatoxin_G1 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G1).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G2).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Aflatoxin_G2 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G2).MaxLimit
          bRetVal = False
        End If
      End If

      ' The order of these blocks decides which toxin is reported when several exceed their
      ' limits. If both Citrinin and Ergot are over, only Citrinin appears in the message.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Citrinin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Citrinin).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Citrinin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Citrinin & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Citrinin).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_15_Acetyl).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_DON_15_Acetyl " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_15_Acetyl).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_3_Acetyl).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_DON_3_Acetyl " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_3_Acetyl).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Ergot <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ergot).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Ergot " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Ergot & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ergot).MaxLimit
          bRetVal = False
        End If
      End If

      ' The three Fumonisin readings are checked separately, each against its own limit, not as a
      ' sum.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B1).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Fumonisin_B1 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B1).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B2).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Fumonisin_B2 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B2).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B3).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Fumonisin_B3 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B3).MaxLimit
          bRetVal = False
        End If
      End If

      ' Mold goes through the same <= check against its own entry in the limits table as the
      ' toxins do.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Mold <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Mold).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Mold " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Mold & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Mold).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Ochratoxin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ochratoxin).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Ochratoxin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Ochratoxin & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ochratoxin).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Patulin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Patulin).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Patulin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Patulin & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Patulin).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Slaframine <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Slaframine).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Slaframine " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Slaframine & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Slaframine).MaxLimit
          bRetVal = False
        End If
      End If

      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_T2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_T2).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_T2 " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_T2 & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_T2).MaxLimit
          bRetVal = False
        End If
      End If

      ' Both Vomitoxin and the two acetyl DON readings are checked, each against its own separate
      ' limit.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Vomitoxin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Vomitoxin).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Vomitoxin " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Vomitoxin & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Vomitoxin).MaxLimit
          bRetVal = False
        End If
      End If

      ' Zearalenone is the last check. If it passes, bRetVal stays True and msComponentLogMessage
      ' is left empty from this block.
      If bRetVal = True Then
        If oFeedChemicalComponent.Mycotoxin_Zearalenone <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Zearalenone).MaxLimit Then
          bRetVal = True
          msComponentLogMessage = ""
        Else
          msComponentLogMessage = "Mycotoxin_Zearalenone " & GetLangString(254) & " " & GetLangString(268) & oFeedChemicalComponent.Mycotoxin_Zearalenone & " " & GetLangString(269) & cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Zearalenone).MaxLimit
          bRetVal = False
        End If
      End If
    Catch ex As Exception
      ' moException.HandleException receives the exception. The function does not rethrow it, so
      ' the caller only sees the False result.
      moException.HandleException(ex)
      ' msComponentLogMessage is not updated here. After an exception it still holds whatever the
      ' last finished check wrote, which is usually empty because only passed checks come before
      ' the failing step.
      bRetVal = False
    Finally
      ' Assigning to the function name sets the return value. Because this happens in Finally, the
      ' success path and the exception path both return bRetVal.
      CheckMycotoxinComponentValue = bRetVal
    End Try

  End Function
End Class
