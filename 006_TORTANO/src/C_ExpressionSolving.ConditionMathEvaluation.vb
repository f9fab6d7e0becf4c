' Reduces the arithmetic inside a parsed condition, held as an array of typed tokens, until no
' math operator and no lone number in parentheses is left. Relational and logical tokens are kept
' for later evaluation. Each pass of the outer loop finds one window of tokens to reduce, copies
' its numbers and operators into a term list, and folds that list one binary operation at a time
' by operator priority. It then rebuilds the token array with the window replaced by a single "N"
' token. The token array is written back to muCondition only when every pass succeeds.
Option Compare Text
Option Strict Off

Imports System.Math





Partial Public Class C_ExpressionSolving

#Region "Mise à 1 d'un tableau d'expression"

    ''' <summary>
    ''' Returns True once the condition has been fully reduced. It returns False when an unknown
    ''' operator or a division by zero is met: in that case mbErrorOccured is set and muCondition is
    ''' left unchanged. It also returns False when an exception is handed to moException.
    ''' </summary>
    Private Function EvaluateMathOperatorsFromCondition() As Boolean

      Dim bExpressionFound As Boolean
      Dim bMathOperateurFound As Boolean
      Dim bOpeningParenthesisFound As Boolean
      Dim bIgnoreNextLines As Boolean
      Dim nParenthesesCount As Short
      Dim nStartIndex As Short
      Dim nEndIndex As Short
      Dim nMathOperatorsCount As Short
      Dim nFirstMathOperatorIndex As Short
      Dim nLastMathOperatorIndex As Short
      Dim nAddIndex As Short
      Dim nIndex As Short
      Dim nConditionArrayLength As Short
      Dim nResult As Single
      Dim nArrayCpt As Short
      Dim sMsg As String
      Dim sDebugMsg As String
      Dim nOperatorIndex As Short
      Dim nOperatorPriority As Short
      Dim nArrayIndex As Short
      Dim nNb As Short

      ' Every array here is grown with ReDim Preserve after each write, so it always ends with one
      ' unused slot and its UBound equals the number of real elements.
      Dim uaExpParsingTmp() As ExpSolGlobal.ExpressionDistribution
      Dim uaterms() As ExpSolGlobal.ExpressionDistribution
      Dim uaTermsTmp() As ExpSolGlobal.ExpressionDistribution
      Dim uaReducedCondition() As ExpSolGlobal.ExpressionDistribution
      Dim uaConditionTmp() As ExpSolGlobal.ExpressionDistribution

      nMathOperatorsCount = 0
      nFirstMathOperatorIndex = 0
      nLastMathOperatorIndex = 0
      nParenthesesCount = 0
      nArrayCpt = 0
      nResult = 0

      bIgnoreNextLines = False
      bOpeningParenthesisFound = False

      Try

        ' The method works on a copy, so a failed reduction leaves muCondition.uaExpressionParsing
        ' untouched.
        uaExpParsingTmp = VB6.CopyArray(muCondition.uaExpressionParsing)
        ' Each array starts with a single slot, so the first write at index 0 is valid.
        ReDim uaReducedCondition(nArrayCpt)

        ReDim uaterms(nMathOperatorsCount)
        ReDim uaTermsTmp(nMathOperatorsCount)
        ReDim uaConditionTmp(nMathOperatorsCount)


        ' This is the index of the last real token; the trailing slot is skipped. With five
        ' tokens, UBound is 5 and this value is 4.
        nConditionArrayLength = UBound(uaExpParsingTmp) - 1

        'WRITE TO DEBUG FILE
        sDebugMsg = GetLangString(106) & muCondition.sCondition
        WriteDebugToFile(sDebugMsg, False)

        ' The loop runs until one token remains, or until the exit below finds nothing left to
        ' reduce. An empty array gives -1, finds nothing and exits on the first pass.
        Do While nConditionArrayLength <> 0

          bMathOperateurFound = False
          bExpressionFound = False

          For nIndex = 0 To nConditionArrayLength
            If uaExpParsingTmp(nIndex).sElementType = ms_MATHOPERATOR Then
              bMathOperateurFound = True
              Exit For
            End If
          Next nIndex

          'Traitement du ^- ------------------------------------
          If bMathOperateurFound = False Then

            ' This check runs only when no math operator is left. It looks for a "(" "N" ")"
            ' triple, which is still reduced by stripping its parentheses.
            For nIndex = 0 To nConditionArrayLength

              If nConditionArrayLength - nIndex >= 2 Then
                If uaExpParsingTmp(nIndex).sElementType = "(" _
                    And uaExpParsingTmp(nIndex + 1).sElementType = "N" _
                    And uaExpParsingTmp(nIndex + 2).sElementType = ")" Then
                  bExpressionFound = True
                  Exit For
                End If
              End If

            Next nIndex

          End If
          '-------------------------------------------------------

          If bMathOperateurFound = False And bExpressionFound = False Then
            ' Nothing arithmetic remains, so the token array is final.
            Exit Do
          End If

          ' Window bounds and counters are reset on each pass. nFirstMathOperatorIndex stays 0
          ' when no token moves it, so a plain "2 + 3" is reduced from the first token onward.
          nFirstMathOperatorIndex = 0
          nLastMathOperatorIndex = 0
          nMathOperatorsCount = 0

          bMathOperateurFound = False
          nParenthesesCount = 0
          sDebugMsg = ""

          ' Finds the window to reduce. A "(" always restarts the window, so a parenthesized
          ' operand is reduced first; a relational or logical token seen before any math operator
          ' restarts it too. The first such token after a math operator closes it.
          For nIndex = 0 To nConditionArrayLength

            Select Case uaExpParsingTmp(nIndex).sElementType

              ' Each operator and each operand is appended to uaterms in source order.
              ' nLastMathOperatorIndex follows the last token taken in, so if the scan runs to the
              ' end, the window ends at the last token.
              Case ms_MATHOPERATOR : nLastMathOperatorIndex = nIndex
                bMathOperateurFound = True

                uaterms(nMathOperatorsCount) = uaExpParsingTmp(nIndex)
                nMathOperatorsCount = nMathOperatorsCount + 1
                ReDim Preserve uaterms(nMathOperatorsCount)

                sDebugMsg = sDebugMsg & " " & muaMathsOperators(uaExpParsingTmp(nIndex).iElementIndex).sOperator

              ' All three branches restart the window on the "(" itself. The ElseIf branch also
              ' clears bMathOperateurFound, so that the matching ")" is treated as closing the
              ' inner window. Because the window starts on the "(", that token is later replaced
              ' by the result.
              Case "(" : If bOpeningParenthesisFound = False And bMathOperateurFound = False Then
                  sDebugMsg = "("
                  nParenthesesCount = nParenthesesCount + 1
                  nFirstMathOperatorIndex = nIndex
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                ElseIf bMathOperateurFound = True Then
                  ' The parenthesized sub-expression is reduced first, so the window restarts on it.
                  bMathOperateurFound = False
                  sDebugMsg = "("
                  nParenthesesCount = nParenthesesCount + 1
                  nFirstMathOperatorIndex = nIndex
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                Else
                  sDebugMsg = "("
                  nParenthesesCount = nParenthesesCount + 1
                  nFirstMathOperatorIndex = nIndex
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                End If

              ' When an operator has been seen, the ")" ends the window. If the window began on a
              ' "(", the ")" is included, so both parentheses disappear. Otherwise the window
              ' stops just before it and the ")" is kept.
              Case ")" : If bMathOperateurFound = True Then
                  bOpeningParenthesisFound = True

                  If nParenthesesCount > 0 Then
                    nLastMathOperatorIndex = nIndex
                    sDebugMsg = sDebugMsg & " )"

                  Else
                    nLastMathOperatorIndex = nIndex - 1
                    ' The leading space that the term loop put in the debug text is dropped.
                    sDebugMsg = Right$(sDebugMsg, Len(sDebugMsg) - 1)
                  End If

                  Exit For

                Else

                  ' A window opened on "(" that holds a lone term, as "( 5 )" in "2 * ( 5 )", closes
                  ' here and is reduced like a lone number in parentheses.
                  If bExpressionFound = False And nParenthesesCount = 0 Then
                    ' A ")" met with no "(" counted and no operator seen starts a fresh window
                    ' after it, so the ")" is kept.
                    sDebugMsg = ""
                    nParenthesesCount = 0
                    nFirstMathOperatorIndex = nIndex + 1
                    bOpeningParenthesisFound = True
                    nMathOperatorsCount = 0
                    ReDim uaterms(nMathOperatorsCount)
                  Else
                    ' Setting bExpressionFound is needed here because bMathOperateurFound may have
                    ' been cleared by the "(" branch. Without it, the rebuild below would drop the
                    ' tokens outside the window. Example: in "2 * ( 5 )" the window is "( 5 )",
                    ' and the rebuild gives "2 * 5".
                    bExpressionFound = True
                    bOpeningParenthesisFound = True

                    If nParenthesesCount > 0 Then
                      nLastMathOperatorIndex = nIndex
                      sDebugMsg = sDebugMsg & " )"
                    Else
                      nLastMathOperatorIndex = nIndex - 1
                      sDebugMsg = Right$(sDebugMsg, Len(sDebugMsg) - 1)
                    End If
                    Exit For

                  End If

                End If

              ' A relational token before any math operator moves the window start past itself. A
              ' relational token after an operator ends the window just before itself, so the
              ' comparison survives.
              Case ms_RELATIONOPERATOR : If bOpeningParenthesisFound = False And bMathOperateurFound = False Then
                  sDebugMsg = ""
                  nParenthesesCount = 0
                  nFirstMathOperatorIndex = nIndex + 1
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                ElseIf bMathOperateurFound = True Then
                  bOpeningParenthesisFound = True
                  nLastMathOperatorIndex = nIndex - 1

                  ' Both statements depend on the If. When the window opened on a "(" that this
                  ' comparison interrupts, the start moves past the "(" so the parenthesis is
                  ' kept. Example: in "( 2 + 3 > 1 )", only "2 + 3" is replaced.
                  If nParenthesesCount > 0 Then nFirstMathOperatorIndex = nFirstMathOperatorIndex + 1 : sDebugMsg = Right$(sDebugMsg, Len(sDebugMsg) - 1)
                  Exit For
                Else
                  sDebugMsg = ""
                  nParenthesesCount = 0
                  nFirstMathOperatorIndex = nIndex + 1
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                End If

              ' Same rules as for relational tokens: logical connectors are never inside a window.
              Case ms_LOGICALOPERATOR : If bOpeningParenthesisFound = False And bMathOperateurFound = False Then
                  sDebugMsg = ""
                  nParenthesesCount = 0
                  nFirstMathOperatorIndex = nIndex + 1
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                ElseIf bMathOperateurFound = True Then
                  bOpeningParenthesisFound = True
                  nLastMathOperatorIndex = nIndex - 1

                  If nParenthesesCount > 0 Then nFirstMathOperatorIndex = nFirstMathOperatorIndex + 1 : sDebugMsg = Right$(sDebugMsg, Len(sDebugMsg) - 1)
                  Exit For
                Else
                  sDebugMsg = ""
                  nParenthesesCount = 0
                  nFirstMathOperatorIndex = nIndex + 1
                  bOpeningParenthesisFound = True
                  nMathOperatorsCount = 0
                  ReDim uaterms(nMathOperatorsCount)
                End If

              Case " " 'NOTHING

              ' Every other non-blank token type is taken as an operand and read through nValue.
              Case Else
                nLastMathOperatorIndex = nIndex

                uaterms(nMathOperatorsCount) = uaExpParsingTmp(nIndex)
                nMathOperatorsCount = nMathOperatorsCount + 1
                ReDim Preserve uaterms(nMathOperatorsCount)

                sDebugMsg = sDebugMsg & " " & uaExpParsingTmp(nIndex).nValue

            End Select

          Next nIndex

          'Affichage des termes du sous-calcul
          uaTermsTmp = VB6.CopyArray(uaterms)
          nResult = 0

          ' The priority loop walks the operator table from entry 4 down to entry 0. On each step
          ' it reduces the operators whose iPriority matches that entry's priority.
          nOperatorPriority = 4

          WriteDebugToFile(GetLangString(101) & " " & sDebugMsg, False)

          'traitement en fonction de l'ordre des priorités
          Do

            ' A window holding only one term, such as the "5" of "( 5 )", needs no arithmetic. Its
            ' value is the result.
            If nMathOperatorsCount - 1 = 0 Then
              nResult = uaTermsTmp(0).nValue
              Exit Do
            End If

            ' Reduction ends when the table has been walked. nResult then holds the last operation
            ' computed, which is the fully folded value when the window reduced to one number.
            If nOperatorPriority < 0 Then Exit Do

            nAddIndex = muaMathsOperators(nOperatorPriority).iPriority

            For nArrayIndex = 0 To nMathOperatorsCount - 1

              bIgnoreNextLines = False
              ' uaTermsTmp is refreshed from uaterms on every step, so the lookups below see the
              ' list as it stands after the last fold.
              uaTermsTmp = VB6.CopyArray(uaterms)

              nOperatorIndex = uaTermsTmp(nArrayIndex).iElementIndex

              If uaTermsTmp(nArrayIndex).sElementType = "MO" Then

                If muaMathsOperators(nOperatorIndex).iPriority = nAddIndex Then

                  ' A binary operation takes the terms on each side of the operator. nEndIndex may
                  ' move further right when minus signs follow.
                  nStartIndex = nArrayIndex - 1
                  nEndIndex = nArrayIndex + 1

                  ' The operator is the first term, so it can only be a leading unary minus. Any
                  ' other operator here is logged as an error and ends the method.
                  If nStartIndex < 0 Then

                    nStartIndex = 0

                    Select Case muaMathsOperators(nOperatorIndex).sOperator
                      ' Consecutive minus signs are counted, and the sign is (-1) raised to that
                      ' count. For "- - - 5", nNb reaches 3 and the result is -5.
                      Case "-" : nNb = 1
                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nEndIndex = nEndIndex + 1
                            nNb = nNb + 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop
                          End If
                        End If

                        nResult = uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb)

                      Case Else
                        sMsg = GetLangString(102)
                        WriteErrorToLogFile(sMsg, True)
                        mbErrorOccured = True
                        Exit Function

                    End Select
                  Else
                    Select Case muaMathsOperators(nOperatorIndex).sOperator

                      ' nNb starts at 1 for the binary minus itself. For "5 - - 3", nNb becomes 2,
                      ' so the result is 5 + 3 * 1 = 8.
                      Case "-" : nNb = 1

                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nEndIndex = nEndIndex + 1
                            nNb = nNb + 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop

                            ' When the left neighbour is itself an operator, this minus is unary.
                            ' The start moves onto the minus, so the left operator survives.
                            ' Example: [2, *, -, 3] becomes [2, *, -3].
                            If uaTermsTmp(nStartIndex).sElementType = ms_MATHOPERATOR Then
                              nResult = uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb)
                              nStartIndex = nStartIndex + 1
                            Else
                              nResult = uaTermsTmp(nStartIndex).nValue + uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb)
                            End If
                          End If
                        Else
                          If uaTermsTmp(nStartIndex).sElementType = ms_MATHOPERATOR Then
                            nResult = uaTermsTmp(nEndIndex).nValue * (-1)
                            nStartIndex = nStartIndex + 1
                          Else
                            nResult = uaTermsTmp(nStartIndex).nValue - uaTermsTmp(nEndIndex).nValue
                          End If
                        End If

                      ' For "+", "*", "/" and "^", a minus right after the operator negates the
                      ' right operand once per minus sign counted.
                      Case "+"
                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nNb = 1
                            nEndIndex = nEndIndex + 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop
                            nResult = uaTermsTmp(nStartIndex).nValue + uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb)
                          End If
                        Else
                          nResult = uaTermsTmp(nStartIndex).nValue + uaTermsTmp(nEndIndex).nValue
                        End If

                      Case "*"
                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nNb = 1
                            nEndIndex = nEndIndex + 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop
                            nResult = uaTermsTmp(nStartIndex).nValue * (uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb))
                          End If
                        Else
                          nResult = uaTermsTmp(nStartIndex).nValue * uaTermsTmp(nEndIndex).nValue
                        End If

                      Case "/"
                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nEndIndex = nEndIndex + 1
                            nNb = 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop

                            ' Division by zero is checked on the operand after its signs are
                            ' applied. It sets mbDivisionByZeroFound as well as the general error
                            ' flag.
                            If uaTermsTmp(nEndIndex).nValue = 0 Then
                              mbDivisionByZeroFound = True
                              sMsg = GetLangString(103) & " " & GetLangString(104)
                              WriteErrorToLogFile(sMsg, True)
                              mbErrorOccured = True
                              Exit Function
                            End If

                            nResult = uaTermsTmp(nStartIndex).nValue / (uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb))
                          End If
                        Else
                          If uaTermsTmp(nEndIndex).nValue = 0 Then
                            mbDivisionByZeroFound = True
                            sMsg = GetLangString(103) & " " & GetLangString(104)
                            WriteErrorToLogFile(sMsg, True)
                            mbErrorOccured = True
                            Exit Function
                          End If

                          nResult = uaTermsTmp(nStartIndex).nValue / uaTermsTmp(nEndIndex).nValue
                        End If

                      Case "^"
                        If uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR Then
                          If muaMathsOperators(uaTermsTmp(nEndIndex).iElementIndex).sOperator = "-" Then
                            nEndIndex = nEndIndex + 1
                            nNb = 1
                            Do While uaTermsTmp(nEndIndex).sElementType = ms_MATHOPERATOR
                              nEndIndex = nEndIndex + 1
                              nNb = nNb + 1
                            Loop
                            nResult = uaTermsTmp(nStartIndex).nValue ^ (uaTermsTmp(nEndIndex).nValue * ((-1) ^ nNb))
                          End If
                        Else
                          nResult = uaTermsTmp(nStartIndex).nValue ^ uaTermsTmp(nEndIndex).nValue
                        End If

                      Case Else
                        sMsg = GetLangString(102)
                        WriteErrorToLogFile(sMsg, True)
                        mbErrorOccured = True
                        Exit Function

                    End Select
                  End If

                  'ELEMENTS SUPPRESSION
                  nArrayCpt = 0
                  sDebugMsg = ""

                  ' The term list is rebuilt, with the result at nStartIndex and the terms up to
                  ' nEndIndex dropped. The loop runs through the trailing slot, which is copied as
                  ' an empty element. That slot has no type, so it is never matched as an operator
                  ' and the debug text skips it.
                  For nIndex = 0 To nMathOperatorsCount
                    If nIndex = nStartIndex Then
                      'RESULT INSERTION
                      uaConditionTmp(nArrayCpt).sElementType = "N"
                      uaConditionTmp(nArrayCpt).nValue = nResult

                      nArrayCpt = nArrayCpt + 1
                      ReDim Preserve uaConditionTmp(nArrayCpt)

                      sDebugMsg = sDebugMsg & " " & nResult
                    ElseIf nIndex < nStartIndex Or nIndex > nEndIndex Then
                      'RECOPY OF THE OTHER ELEMENTS
                      uaConditionTmp(nArrayCpt) = uaTermsTmp(nIndex)

                      nArrayCpt = nArrayCpt + 1
                      ReDim Preserve uaConditionTmp(nArrayCpt)

                      Select Case uaTermsTmp(nIndex).sElementType
                        Case ms_LOGICALOPERATOR : sDebugMsg = sDebugMsg & " " & muaLogicalOperators(uaTermsTmp(nIndex).iElementIndex).sOperator

                        Case ms_MATHOPERATOR : sDebugMsg = sDebugMsg & " " & muaMathsOperators(uaTermsTmp(nIndex).iElementIndex).sOperator

                        Case ms_RELATIONOPERATOR : sDebugMsg = sDebugMsg & " " & muaRelationalOperators(uaTermsTmp(nIndex).iElementIndex).sOperator

                        Case Else
                          If uaTermsTmp(nIndex).sElementType <> "" Then sDebugMsg = sDebugMsg & " " & uaTermsTmp(nIndex).nValue

                      End Select
                    End If
                  Next nIndex

                  'Affichage des termes du sous-calcul
                  WriteDebugToFile(sDebugMsg, False)
                  ' The fold flag makes the priority loop retry the same priority. Operators of
                  ' equal priority are then reduced left to right, one per step.
                  bIgnoreNextLines = True

                  'Sortie de la boucle
                  Exit For

                End If
              End If
            Next nArrayIndex

            'Calcul terminé sur le niveau de priorité suivant
            If bIgnoreNextLines Then
              ' The +1 cancels the -1 below, so the same priority level is scanned again on the
              ' shrunken list.
              nOperatorPriority = nOperatorPriority + 1
              'Construction d'un nouveau tableau avec les nouvelles valeurs
              'à passer au niveau de priorité
              uaterms = VB6.CopyArray(uaConditionTmp)
              ' UBound of the rebuilt list is its element count, following the trailing-slot rule.
              nMathOperatorsCount = UBound(uaterms)
            End If

            nOperatorPriority = nOperatorPriority - 1
          Loop

          'MOVE
          nArrayCpt = 0
          ReDim uaReducedCondition(nArrayCpt)

          ' The token array is rebuilt. The first window index gets the result, and the other
          ' tokens in the window are dropped. Tokens outside the window are kept only when a
          ' window was delimited, which is tracked by bOpeningParenthesisFound. For "( 2 + 3 ) *
          ' 4", the tokens become "5 * 4", and the next pass gives "20".
          For nIndex = 0 To nConditionArrayLength
            If nIndex = nFirstMathOperatorIndex Then
              'RESULT INSERTION
              uaReducedCondition(nArrayCpt).sElementType = "N"
              uaReducedCondition(nArrayCpt).nValue = nResult

              nArrayCpt = nArrayCpt + 1
              ReDim Preserve uaReducedCondition(nArrayCpt)
            ElseIf (nIndex < nFirstMathOperatorIndex _
              Or nIndex > nLastMathOperatorIndex) _
              And (bOpeningParenthesisFound _
              And (bMathOperateurFound Or bExpressionFound)) Then
              'RECOPY OF THE OTHER ELEMENTS
              uaReducedCondition(nArrayCpt) = uaExpParsingTmp(nIndex)

              nArrayCpt = nArrayCpt + 1
              ReDim Preserve uaReducedCondition(nArrayCpt)
            End If
          Next nIndex

          uaExpParsingTmp = VB6.CopyArray(uaReducedCondition)
          ' Recomputing the last index with the trailing slot excluded is what lets the outer loop
          ' stop at a single token.
          nConditionArrayLength = UBound(uaExpParsingTmp) - 1

          'INITIALISATION DES MARQUEURS
          If bOpeningParenthesisFound Then bOpeningParenthesisFound = False
        Loop

        ' This is reached only after every pass succeeds. Only then is the reduced token array
        ' written back.
        EvaluateMathOperatorsFromCondition = True
        muCondition.uaExpressionParsing = VB6.CopyArray(uaExpParsingTmp)

      Catch ex As Exception

        'AFFICHAGE DE L'ERREUR
        moException.ShowMessage = True
        ' The exception is shown to the user. The function keeps its default False result, and
        ' muCondition keeps its value from before the call.
        moException.HandleException(ex)
      End Try

    End Function

#End Region

End Class
