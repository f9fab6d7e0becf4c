' Turns one mapping row into a stored component value for an imported feed. It builds an
' arithmetic expression from the row and the feed's nutrient value or price, evaluates it, checks
' the result against the component's maximum limit, and writes it into the feed details by group.
' SolveEquationForEachComponent drives the flow, calling CheckComponentMaxValue for the limit and
' AssignComponentValues to route the value into a group routine. Problems are reported through a
' message dialog, a line appended to ImportFeeds.Log in the application folder, or both, depending
' on the option fields miOptionSelected and miOptionSelectedForNutrientMaxValueMsg. The methods
' share class state: msLogErrorMessage, mbShowLogFile, mbStop and moLogDtls are written here, and
' muImportedFeedDetails, msGrpName and msJALNENEXCompName are set just before SolveEquation is
' called.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports TortaNo
Imports ZenroMex
Imports LanriVex.mGlobal
Imports PriroZo
Imports JalnoVan
Partial Public Class cImportExportFeeds
    Inherits cFeed
    'Matching Class Variable
#Region "Class Variable"

    'reports
    'Objects
    'utilities import array
    'stop import

#End Region

#Region "Custom Show Dialog Class Variables"

#End Region

#Region "Solving "

    ''' <summary>
    ''' Returns True only when the row yields a value that is written into ocol. An empty oFoundRows
    ''' skips everything and returns False. The row is read by position: column 0 is the component
    ''' name used by the limit lookup, column 3 the expression and column 5 the group name.
    ''' bForPrice swaps the nutrient value for the ingredient price as the input number. Any
    ''' exception, such as a non-numeric result reaching CDbl, is caught, passed to moException and
    ''' turns the result into False.
    ''' </summary>
    Private Function SolveEquationForEachComponent(ByRef ocol As ImportedFeedsDetails, ByVal iIngIndex As Integer, ByVal iNutInd As Integer, _
                                                   ByVal oFoundRows() As DataRow, Optional ByVal bForPrice As Boolean = False) As Boolean
        Dim bEquationResultStatus As Boolean = False
        Dim sEquationMultiplyingPart As String = ""
        Dim sComponentName As String = ""
        Dim sEquation As String = ""
        Dim nComplineNutrientsValue As Double
        Dim sComplineResultValue As String = ""
        Dim sComplineJALNENEXName As String = ""
        Dim sGrpName As String = ""
        ' An expression whose first character is one of these is treated as an operation applied
        ' to the feed's input value, not as a complete expression.
        Dim sOperators() As Char = New Char() {"*"c, "/"c, "+"c, "-"c, "%"c, "^"c}
        Dim bIsOperatorExist As Boolean = False
        Dim sEquationDependent As String = ""
        Dim nMaxVal As Single = 0.0
        Dim sMsgtext As String = ""

        Try
            ' Only the first matching row is used; any further rows in oFoundRows are ignored.
            If oFoundRows.Length > 0 Then
                bEquationResultStatus = True
                ' With Option Strict Off these Item reads convert the cell objects to String
                ' implicitly, so a DBNull cell fails the conversion and ends in the Catch block.
                sComplineJALNENEXName = oFoundRows(0).Item(0)
                sEquationMultiplyingPart = oFoundRows(0).Item(1)
                sComponentName = oFoundRows(0).Item(3)
                sGrpName = oFoundRows(0).Item(5)
                ' The result string is still empty here, so the target field is first assigned
                ' from an empty value before any computed value is written further down.
                AssignComponentValues(ocol, sComplineResultValue, sComplineJALNENEXName, sGrpName)
                'This is for Multiplication part
                nComplineNutrientsValue = moImportFeed.NutrientValue(iIngIndex, iNutInd)
                ' With bForPrice the ingredient price replaces the nutrient value just read as the
                ' number the expression works on.
                If bForPrice Then
                    nComplineNutrientsValue = moImportFeed.IngredientPrice(iIngIndex)
                End If
                ' An expression of "0" or an input value of 0 skips evaluation entirely, and the
                ' raw input number becomes the result in the Else branch.
                If sComponentName <> "0" And nComplineNutrientsValue <> 0 Then
                    bIsOperatorExist = False
                    For nIndex As Integer = 0 To sOperators.Length - 1
                        ' Indexing the first character means an empty expression throws here and
                        ' ends in the Catch block with False.
                        If sComponentName(0) = sOperators(nIndex) Then
                            ' Example: input 12.5 and expression "*0.9" give the string
                            ' "12.5*0.9". The Double becomes text by implicit conversion, so its
                            ' format follows the current culture.
                            sEquationDependent = nComplineNutrientsValue & sComponentName
                            bIsOperatorExist = True
                            Exit For
                        End If
                    Next
                    If Not bIsOperatorExist Then
                        ' An expression without a leading operator, such as "2+3", is evaluated as
                        ' it stands and does not use the input value.
                        sEquationDependent = sComponentName
                    Else

                    End If
                    ' These class fields are set before SolveEquation is called, so class-level
                    ' state names the current feed, group and component while it runs.
                    muImportedFeedDetails = ocol
                    msGrpName = sGrpName
                    msJALNENEXCompName = sComplineJALNENEXName
                    If sEquationDependent = "0" Or sEquationDependent = "" Then
                        sComplineResultValue = nComplineNutrientsValue
                    Else
                        ' SolveEquation returns a string. Below, an empty string is treated as a
                        ' failed evaluation, and "0" as a zero result that gets its own warning.
                        sComplineResultValue = SolveEquation(sEquationDependent)
                    End If
                    If nComplineNutrientsValue <> 0 Or sComplineResultValue = "" Then
                        ' The dry-matter component skips these warnings; a zero dry matter is
                        ' instead rejected after the limit check.
                        If sComplineJALNENEXName <> cConstantsChemcalComponents.General_DM Then
                            If sComplineResultValue <> "" Then
                                ' A result of exactly "0" produces a warning naming the
                                ' expression, component, ingredient code and name. Any other
                                ' non-empty result clears the message.
                                If sComplineResultValue = "0" Then
                                    msLogErrorMessage = GetLangString(248) & "  " & sEquationDependent & " " & GetLangString(249) & " " & sComplineJALNENEXName & " " & GetLangString(250) & " " & Me.moImportFeed.IngredientCode(iIngIndex).Trim & " " & GetLangString(251) & " " & Me.moImportFeed.IngredientName(iIngIndex).Trim
                                Else
                                    msLogErrorMessage = ""
                                End If
                            Else
                                ' An empty result gets a different warning with text 272 appended
                                ' on a new line. That extra line is shown in the dialog but
                                ' stripped again before logging.
                                msLogErrorMessage = GetLangString(248) & "  " & sEquationDependent & " " & GetLangString(266) & " " & sComplineJALNENEXName & " " & GetLangString(250) & " " & Me.moImportFeed.IngredientCode(iIngIndex).Trim & " " & GetLangString(251) & " " & Me.moImportFeed.IngredientName(iIngIndex).Trim & vbNewLine & GetLangString(272)
                            End If
                            If msLogErrorMessage <> "" Then
                                ' Options 1 and 3 suppress the dialog; 0 and 2 show it. Afterwards
                                ' 0 keeps the value, 1 and 2 log the warning and reject the
                                ' component, and 3 sets mbStop.
                                If miOptionSelected <> 1 And miOptionSelected <> 3 Then
                                    Dim Msgbox As New frmMessageBox
                                    Msgbox.Message = msLogErrorMessage
                                    Msgbox.StartPosition = FormStartPosition.CenterParent
                                    Msgbox.ShowDialog()
                                End If
                                Select Case miOptionSelected
                                    ' Case 0 leaves the status True, so a "0" result goes on to
                                    ' the limit check and an empty result reaches the empty-result
                                    ' log branch further down.
                                    Case 0
                                    Case 1, 2
                                        bEquationResultStatus = False
                                        ' The log line drops the appended dialog text and instead
                                        ' gets a prefix built from texts 267 and 262.
                                        If msLogErrorMessage.Contains(GetLangString(272)) Then
                                            msLogErrorMessage = msLogErrorMessage.Replace(GetLangString(272), "")
                                        End If
                                        msLogErrorMessage = GetLangString(267) & " " & GetLangString(262) & " " & msLogErrorMessage
                                        'populating log file
                                        moLogDtls = New cLogDetails
                                        moLogDtls.AppendToFile = True
                                        moLogDtls.ApplicationName = "JALNENEX"
                                        moLogDtls.ImportExportFileName = msFilePathToImport
                                        moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
                                        moLogDtls.LogFileName = cInit.ApplicationPath & "\ImportFeeds.Log"
                                        moLogDtls.OpenLogFile()
                                        moLogDtls.WriteLineIntoLogfile(msLogErrorMessage, True)
                                        'This variable for opening  log   file at end of import process when log are created.
                                        mbShowLogFile = True
                                    Case 3
                                        ' Option 3 forces the result to "0", clears the message
                                        ' and rejects the component without writing a log entry.
                                        mbStop = True
                                        sComplineResultValue = "0"
                                        msLogErrorMessage = ""
                                        bEquationResultStatus = False
                                End Select
                            End If
                        End If
                    End If
                Else
                    ' Example: with expression "0" and input 7.2 the result is "7.2"; with input 0
                    ' it is "0", which then goes on to the limit check.
                    sComplineResultValue = nComplineNutrientsValue
                End If

                ' Reached with status True only when a row was found and no warning option above
                ' rejected the component.
                If bEquationResultStatus Then
                    If sComplineResultValue <> "" Then

                        ' Returns True when the value is within the component's limit or the
                        ' component has no limit entry. On False, nMaxVal holds the exceeded limit
                        ' for the message.
                        If CheckComponentMaxValue(sComplineJALNENEXName, sComplineResultValue, nMaxVal) Then
                            If CDbl(sComplineResultValue) = 0 Then
                                ' A zero result is rejected only for the dry-matter component,
                                ' with its own log entry from text 255 and no dialog.
                                If sComplineJALNENEXName.Equals(cConstantsChemcalComponents.General_DM) Then
                                    bEquationResultStatus = False
                                    mbShowLogFile = True
                                    msLogErrorMessage = GetLangString(255) & " " & Me.moImportFeed.IngredientName(iIngIndex).Trim & " " & Me.moImportFeed.IngredientCode(iIngIndex).Trim

                                    moLogDtls = New cLogDetails
                                    moLogDtls.AppendToFile = True
                                    moLogDtls.ApplicationName = "JALNENEX"
                                    moLogDtls.ImportExportFileName = msFilePathToImport
                                    moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
                                    moLogDtls.LogFileName = cInit.ApplicationPath & "\ImportFeeds.Log"
                                    moLogDtls.OpenLogFile()
                                    moLogDtls.WriteLineIntoLogfile(msLogErrorMessage, True)
                                Else
                                    ' A zero result for any other component is stored normally.
                                    AssignComponentValues(ocol, sComplineResultValue, sComplineJALNENEXName, sGrpName)
                                End If
                            Else
                                AssignComponentValues(ocol, sComplineResultValue, sComplineJALNENEXName, sGrpName)
                            End If
                        Else
                            bEquationResultStatus = False
                            ' The message names the ingredient, the component, the computed value
                            ' and the limit from nMaxVal, for example a value of 120 against a
                            ' limit of 100.
                            msLogErrorMessage = GetLangString(189) & " " & Me.moImportFeed.IngredientName(iIngIndex).Trim & " " & Me.moImportFeed.IngredientCode(iIngIndex).Trim & " " & GetLangString(262) & " " & sComplineJALNENEXName & " " & GetLangString(254) & " " & GetLangString(268) & sComplineResultValue & " " & GetLangString(269) & CStr(nMaxVal)

                            moLogDtls = New cLogDetails
                            moLogDtls.AppendToFile = True
                            moLogDtls.ApplicationName = "JALNENEX"
                            moLogDtls.ImportExportFileName = msFilePathToImport
                            moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
                            moLogDtls.LogFileName = cInit.ApplicationPath & "\ImportFeeds.Log"
                            moLogDtls.OpenLogFile()
                            moLogDtls.WriteLineIntoLogfile(msLogErrorMessage, True)

                            'This variable for opening  log   file at end of import process when log are created.
                            mbShowLogFile = True
                            ' sMsgtext is a local that starts empty and is not set before this
                            ' point, so this block runs on every call that exceeds a limit.
                            If sMsgtext = "" Then
                                sMsgtext = msLogErrorMessage & " " & GetLangString(271) & vbNewLine & GetLangString(273)
                                ' Options 1 and 3 suppress the dialog. Every choice leaves the
                                ' component rejected, and 3 also sets mbStop.
                                If miOptionSelectedForNutrientMaxValueMsg <> 1 And miOptionSelectedForNutrientMaxValueMsg <> 3 Then
                                    Dim Msgbox As New frmMessageBox
                                    Msgbox.Message = sMsgtext
                                    Msgbox.StartPosition = FormStartPosition.CenterParent
                                    Msgbox.ShowDialog()
                                End If
                                Select Case miOptionSelectedForNutrientMaxValueMsg
                                    Case 0
                                        bEquationResultStatus = False
                                    Case 1, 2
                                        bEquationResultStatus = False
                                    Case 3
                                        mbStop = True
                                        bEquationResultStatus = False
                                End Select
                            End If
                        End If
                    Else
                        ' Reached when the result is still empty with status True. This happens
                        ' after option 0 on the empty-result warning, or for the dry-matter
                        ' component, which skipped that warning.
                        bEquationResultStatus = False
                        msLogErrorMessage = GetLangString(189) & " " & Me.moImportFeed.IngredientName(iIngIndex).Trim & " " & Me.moImportFeed.IngredientCode(iIngIndex).Trim & " " & GetLangString(256) & " " & sEquationDependent & " " & GetLangString(257)

                        moLogDtls = New cLogDetails
                        moLogDtls.AppendToFile = True
                        moLogDtls.ApplicationName = "JALNENEX"
                        moLogDtls.ImportExportFileName = msFilePathToImport
                        moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
                        moLogDtls.LogFileName = cInit.ApplicationPath & "\ImportFeeds.Log"
                        moLogDtls.OpenLogFile()
                        moLogDtls.WriteLineIntoLogfile(msLogErrorMessage, True)

                        'This variable for opening  log   file at end of import process when log are created.
                        mbShowLogFile = True
                    End If
                End If
            End If
        Catch ex As Exception
            bEquationResultStatus = False
            msErrorMessage = GetLangString(203)
            moException.HandleException(ex)
        Finally
            ' Because the status is assigned in Finally, it is returned even after an exception.
            SolveEquationForEachComponent = bEquationResultStatus
        End Try
    End Function

    ''' <summary>
    ''' Searches the per-group component lists in a fixed order and compares the value with the
    ''' MaxLimit of the first entry whose name matches. Returns False and sets nMaxLimit only when
    ''' the value is strictly greater than that limit. A value equal to the limit, or a name found
    ''' in no list, returns True. Example: with a limit of 100, "120" gives False and nMaxLimit 100,
    ''' while "100" gives True.
    ''' </summary>
    Private Function CheckComponentMaxValue(ByVal sJALNENEXComp As String, ByVal sResultValue As String, ByRef nMaxLimit As Single) As Boolean
        Dim i As Integer
        Dim nResultValue As Double
        ' bFloag carries the answer. Finally copies it into the return value, and because Finally
        ' still runs on Exit Function, it also overrides the True assignments made just before
        ' each exit.
        Dim bFloag As Boolean = True
        Try
            ' General is searched first. The loops that follow repeat the same test for AA,
            ' Additives, BioAvails, CHO, FAT, IDs_CHO_PRT, IDs_FAs, MINERAL, PROTINE, Rates,
            ' VITAMINES and Mycotoxin.
            For i = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                If sJALNENEXComp = cChemicalComponent.General_ChemicalComponents(i).ComponentName Then
                    ' The conversion happens only after a name match, so an unmatched name never
                    ' needs a numeric value.
                    nResultValue = CDbl(sResultValue)
                    If nResultValue > cChemicalComponent.General_ChemicalComponents(i).MaxLimit Then
                        nMaxLimit = cChemicalComponent.General_ChemicalComponents(i).MaxLimit
                        bFloag = False
                        Exit Function
                    Else
                        CheckComponentMaxValue = True
                        Exit Function
                    End If
                End If
            Next
            ' Every match exits the function, so bFloag is still True whenever a later list is
            ' searched.
            If bFloag Then
                For i = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.AA_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.AA_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.AA_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.Additives_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.Additives_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.Additives_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.Additives_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.BioAvails_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.BioAvails_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.BioAvails_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.CHO_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.CHO_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.CHO_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.CHO_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.FAT_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.FAT_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.FAT_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.FAT_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.IDs_FAs_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.IDs_FAs_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.IDs_FAs_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If

                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.MINERAL_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.MINERAL_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.MINERAL_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.PROTINE_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.PROTINE_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.PROTINE_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.PROTINE_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.Rates_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.Rates_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.Rates_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.Rates_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If

            If bFloag Then
                For i = 0 To cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.VITAMINES_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.VITAMINES_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.VITAMINES_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
            If bFloag Then
                For i = 0 To cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1
                    If sJALNENEXComp = cChemicalComponent.Mycotoxin_ChemicalComponents(i).ComponentName Then
                        nResultValue = CDbl(sResultValue)
                        If nResultValue > cChemicalComponent.Mycotoxin_ChemicalComponents(i).MaxLimit Then
                            nMaxLimit = cChemicalComponent.Mycotoxin_ChemicalComponents(i).MaxLimit
                            bFloag = False
                            Exit Function
                        Else
                            CheckComponentMaxValue = True
                            Exit Function
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' If the value cannot be converted, the exception is handled here while bFloag is
            ' still True, so the component passes this check. The caller's own CDbl on the same
            ' string then fails into its Catch block.
            moException.HandleException(ex)
        Finally
            CheckComponentMaxValue = bFloag

        End Try
    End Function
#End Region

#Region "Assigning values For Components "
    ''' <summary>
    ''' Routes a value into the feed details by comparing the group name with localized texts from
    ''' GetLangString, so group names in the mapping rows must equal the current language's texts.
    ''' Select Case takes the first equal case. Text 229 stores the value as the feed price through
    ''' CSng1. Every other listed group hands the value and component name to that group's routine.
    ''' </summary>
    Private Sub AssignComponentValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String, ByVal sGrpName As String)
        Select Case sGrpName
            Case GetLangString(229)
                ' Appending "" passes an empty string instead of Nothing when sResultValue is
                ' Nothing.
                oCol.oFeedDetails.nFeedPrice = moGlobalGen.CSng1(sResultValue & "")
            Case GetLangString(CStr(cChemicalCompGroupIDs.General))
                AssignGeneralValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(33)
                AssignMineralValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(29)
                AssignProtineValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(30)
                AssignCHOValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(31)
                AssignFATValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(32)
                AssignAAValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(34)
                AssignVITValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(35)
                AssignRATESValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(36)
                AssignIDsChoProalues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(37)
                AssignIDs_FAsValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(38)
                AssignAdditivesValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(39)
                AssignBioAvailsValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(40)
                AssignOptimizeValues(oCol, sResultValue, sJALNENEXComp)
            Case GetLangString(219)
                AssignMycotoxinValues(oCol, sResultValue, sJALNENEXComp)
            Case Else
                ' A group name matching none of the cases is also stored as the feed price.
                oCol.oFeedDetails.nFeedPrice = moGlobalGen.CSng1(sResultValue)
        End Select
    End Sub

#End Region

End Class
