' Turns tokenised function calls and user-supplied variable values into linked entries of the
' shared expression, function and variable arrays, then evaluates those entries in repeated sweeps
' until every value is known or a pass limit is reached. FillAllTokensFromExpFunctionToArray links
' each function's two arguments to expression entries. GetVariableValuesFromEvent asks the host
' through an event for each missing variable value and tokenises non-numeric answers into further
' entries. The Calculate routines then sweep the arrays from the highest index down, using the
' GetXxxWithAllNumbers helpers to copy finished values into pending slots before evaluating. Every
' array is walked only to UBound minus one, so its last slot is a spare, and Option Compare Text
' makes every string comparison here ignore case, including the Select Case on token types.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ZENROMEX
Imports PriroZo

Partial Public Class C_ExpressionSolving
    ''' <summary>
    ''' For each tokenised function call, registers the function and both argument strings, storing
    ''' each argument as an "E" link from the function's argument slot to an expression entry. An
    ''' argument expression that is already present is reused as it is; only a freshly appended one
    ''' gets its token list built. The first argument that fails to register logs a message, sets
    ''' mbErrorOccured and ends the whole walk, so later calls stay unlinked.
    ''' </summary>
    Private Sub FillAllTokensFromExpFunctionToArray()
        Try
            Dim iNewExpIndex As Short
            Dim iNewfunIndex As Short
            Dim nExpressionLoopCount As Short
            Dim nFuntionLoopCount As Short
            Dim iNewTokenExpIndex As Short
            Dim sExpression As String
            Dim sTokenType As String
            Dim iNewElementIndex As Short
            Dim sToken As String
            Dim sTempMessage As String

            ' The loop stops at UBound minus one because the array's last slot is a spare, not a
            ' used entry.
            For nFuntionLoopCount = 0 To UBound(muaExpTokenFunctions) - 1
                ' Set to zero before the call; the code then reads the function's index back from
                ' this argument.
                iNewfunIndex = 0
                ' Adding new function to the function array
                AddNewFunction(muaExpTokenFunctions(nFuntionLoopCount).sFunction, iNewfunIndex)

                '_______________ Adding first argument of the function to the expression array_____________

                sExpression = muaExpTokenFunctions(nFuntionLoopCount).sArgument1

                ' The expression's index is read back from iNewExpIndex, and zero is treated as
                ' failure just below.
                AddNewExpression(sExpression, iNewExpIndex)

                ' On a zero index, a message built from strings 88 and 89 around the argument text
                ' goes to the error log and the routine stops.
                If iNewExpIndex = 0 Then
                    sTempMessage = GetLangString(88) & " " & sExpression & " " & GetLangString(89)
                    WriteErrorToLogFile(sTempMessage, True)
                    mbErrorOccured = True
                    Exit Sub
                End If

                ' Only an expression in the last used slot is taken as newly added and gets its
                ' tokens copied; a match on an earlier entry keeps that entry's token list.
                ' Example: with UBound(muaExpression) = 4, index 3 is new and filled, while index
                ' 2 is an existing entry.
                If iNewExpIndex = UBound(muaExpression) - 1 Then
                    For nExpressionLoopCount = 0 To UBound(muaExpTokenFunctions(nFuntionLoopCount).uaArgument1Tokens) - 1
                        ' Growing the array to one past the current token keeps a spare slot at
                        ' the end, which matches the UBound minus one bound that
                        ' GetExpTokenArrayWithAllNumbers loops to; Preserve keeps the tokens
                        ' already written.
                        ReDim Preserve muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount + 1)
                        ' Tokens are read from the same call whose argument is being built,
                        ' because this index is the function loop counter itself.
                        iNewTokenExpIndex = nFuntionLoopCount
                        sTokenType = muaExpTokenFunctions(iNewTokenExpIndex).uaArgument1Tokens(nExpressionLoopCount).sTokenType
                        sToken = muaExpTokenFunctions(iNewTokenExpIndex).uaArgument1Tokens(nExpressionLoopCount).sToken
                        iNewElementIndex = 0

                        ' Variables and nested functions are registered and their array indexes
                        ' stored, and operators store the index from GetMathOperatorIndex. Any
                        ' other type, numbers included, keeps index zero.
                        Select Case sTokenType
                            Case "V"
                                AddNewVariable(sToken, iNewElementIndex)
                            Case "F"
                                AddNewFunction(sToken, iNewElementIndex)
                            Case ms_MATHOPERATOR
                                iNewElementIndex = GetMathOperatorIndex(sToken)
                            Case Else

                        End Select

                        muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).sElementType = sTokenType
                        muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).iElementIndex = iNewElementIndex

                        ' Number tokens are marked calculated here so later sweeps never look them
                        ' up; a token typed "N" whose text is not numeric stays pending.
                        If sTokenType = "N" And IsNumeric(sToken) Then
                            muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).bCalculated = True
                            muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).nValue = moGlobalGen.CSng1(sToken)
                        End If
                    Next
                    muaExpression(iNewExpIndex).sExpression = sExpression
                End If

                ' Slot 0 of uaArgumentDetails holds the first argument and slot 1 the second, and
                ' GetFunArgArrayWithAllNumbers reads only these two.
                muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).sElementType = "E"
                muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).iElementIndex = iNewExpIndex

                ' A reused expression that is already solved passes its value straight to the
                ' argument. Otherwise a plain numeric argument such as "2.5" is solved on the
                ' spot, so GetFunArgArrayWithAllNumbers finds it already done.
                If muaExpression(iNewExpIndex).bCalculated = True Then
                    muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).nValue = muaExpression(iNewExpIndex).nValue
                    muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).bCalculated = True
                Else
                    If IsNumeric(sExpression) Then
                        muaExpression(iNewExpIndex).nValue = moGlobalGen.CSng1(sExpression)
                        muaExpression(iNewExpIndex).bCalculated = True
                        muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).nValue = muaExpression(iNewExpIndex).nValue
                        muaFunctionDetails(iNewfunIndex).uaArgumentDetails(0).bCalculated = True
                    End If
                End If

                '_______________ End of adding first argument of the function to the expression array_____________

                '_______________ Adding second argument of the function to the expression array_____________

                sExpression = muaExpTokenFunctions(nFuntionLoopCount).sArgument2

                ' Cleared here so that the failure test below cannot see the first argument's
                ' index.
                iNewExpIndex = 0
                AddNewExpression(sExpression, iNewExpIndex)

                If iNewExpIndex = 0 Then
                    sTempMessage = GetLangString(88) & " " & sExpression & " " & GetLangString(89)
                    WriteErrorToLogFile(sTempMessage, True)
                    mbErrorOccured = True
                    Exit Sub
                End If

                ' Applies the same new-entry test as for the first argument: only an expression in
                ' the last used slot gets its tokens from uaArgument2Tokens.
                If iNewExpIndex = UBound(muaExpression) - 1 Then
                    For nExpressionLoopCount = 0 To UBound(muaExpTokenFunctions(nFuntionLoopCount).uaArgument2Tokens) - 1
                        ReDim Preserve muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount + 1)
                        iNewTokenExpIndex = nFuntionLoopCount
                        sTokenType = muaExpTokenFunctions(iNewTokenExpIndex).uaArgument2Tokens(nExpressionLoopCount).sTokenType
                        sToken = muaExpTokenFunctions(iNewTokenExpIndex).uaArgument2Tokens(nExpressionLoopCount).sToken
                        iNewElementIndex = 0

                        Select Case sTokenType
                            Case "V"
                                AddNewVariable(sToken, iNewElementIndex)
                            Case "F"
                                AddNewFunction(sToken, iNewElementIndex)
                            Case ms_MATHOPERATOR
                                iNewElementIndex = GetMathOperatorIndex(sToken)
                            Case Else

                        End Select

                        muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).sElementType = sTokenType
                        muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).iElementIndex = iNewElementIndex

                        If sTokenType = "N" And IsNumeric(sToken) Then
                            muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).bCalculated = True
                            muaExpression(iNewExpIndex).uaExpressionParsing(nExpressionLoopCount).nValue = moGlobalGen.CSng1(sToken)

                        End If
                    Next
                    muaExpression(iNewExpIndex).sExpression = sExpression
                End If

                ' The second argument is linked through slot 1, with the same reuse and numeric
                ' shortcut as slot 0.
                muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).sElementType = "E"
                muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).iElementIndex = iNewExpIndex

                If muaExpression(iNewExpIndex).bCalculated = True Then
                    muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).nValue = muaExpression(iNewExpIndex).nValue
                    muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).bCalculated = True
                Else

                    If IsNumeric(sExpression) Then
                        muaExpression(iNewExpIndex).nValue = moGlobalGen.CSng1(sExpression)
                        muaExpression(iNewExpIndex).bCalculated = True
                        muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).nValue = muaExpression(iNewExpIndex).nValue
                        muaFunctionDetails(iNewfunIndex).uaArgumentDetails(1).bCalculated = True
                    End If

                End If

                '_______________ End of adding second argument of the function to the expression array_____________

            Next
        Catch e As Exception
            ' An unexpected exception is shown to the user through moException instead of being
            ' passed to the caller.
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Sub
    ''' <summary>
    ''' Walks the variable list and raises GetVariableValue for each variable that has no stored
    ''' value, so the host can supply one. A numeric answer becomes an "N" value at once. Any other
    ''' answer is tokenised into a new expression that the variable then points to, and
    ''' mbAllVariablesSolved is cleared so CalculateVariableValues has work to do. An answer equal
    ''' to msExpression, or one that fails IsValidExpression, stops the walk and sets
    ''' mbErrorOccured.
    ''' </summary>
    Private Sub GetVariableValuesFromEvent()
        Try
            Dim bErrorOccured As Boolean
            Dim iCounter As Short
            Dim iNewExpIndex As Short
            Dim sTempMessage As String
            Dim sVariableName As String
            Dim sVariableValue As String
            Dim iTotalNumberOfVariables As Short

            ' The bound is kept in a variable, not a fixed For range, because tokenising an answer
            ' can append new variables that must also be asked for.
            iTotalNumberOfVariables = UBound(muaVariableDetails) - 1
            iCounter = 0
            ' Starts true and is cleared only when some answer needs evaluating, so all-numeric
            ' answers leave nothing for CalculateVariableValues to do.
            mbAllVariablesSolved = True
            'Get Value for Variables

            Do While iCounter <= iTotalNumberOfVariables
                sTempMessage = GetLangString(90)
                RaiseEvent ShowProcessingStatus(sTempMessage)

                ' A blank that AllowBlankSpaces takes into the token is not part of the name.
                sVariableName = Trim(muaVariableDetails(iCounter).sVariableName)
                sVariableValue = muaVariableDetails(iCounter).sValueFromUser

                ' A variable that already holds a value in sValueFromUser is not asked for again.
                If sVariableValue = "" Then

                    RaiseEvent GetVariableValue(sVariableName, sVariableValue)

                    ' An answer equal to msExpression, compared without regard to case, is logged
                    ' as an error and ends the walk.
                    If sVariableValue = msExpression Then
                        sTempMessage = GetLangString(91) & sVariableName & " " & GetLangString(92)
                        WriteErrorToLogFile(sTempMessage, True)
                        bErrorOccured = True
                        Exit Do
                    End If

                    sTempMessage = GetLangString(64) & sVariableName
                    WriteDebugToFile(sTempMessage, False)

                    sTempMessage = GetLangString(93) & sVariableValue
                    WriteDebugToFile(sTempMessage, False)

                    If Not IsValidExpression(sVariableValue) Then
                        bErrorOccured = True
                        Exit Do
                    End If
                    ' The answer is stored before branching, so the check above skips this
                    ' variable if the walk runs again.
                    muaVariableDetails(iCounter).sValueFromUser = sVariableValue

                    ' Example: an answer of "3" becomes an "N" value of 3 right away, while "b*2"
                    ' is sent to the tokeniser.
                    If IsNumeric(sVariableValue) Then
                        muaVariableDetails(iCounter).nValue = moGlobalGen.CSng1(sVariableValue)
                        muaVariableDetails(iCounter).bCalculated = True
                        muaVariableDetails(iCounter).sElementType = "N"
                    Else
                        ' Example: answering "b*2" for variable a adds an expression for b*2 and,
                        ' if b is new, a variable entry for b. The recomputed bound below then
                        ' makes this loop ask for b as well.
                        FillAllTokensFromExpressionToArray(sVariableValue)
                        iTotalNumberOfVariables = UBound(muaVariableDetails) - 1
                        muaVariableDetails(iCounter).sElementType = "E"
                        ' The new expression is taken to be in the last used slot, the same
                        ' new-entry rule that FillAllTokensFromExpFunctionToArray applies.
                        iNewExpIndex = UBound(muaExpression) - 1
                        muaVariableDetails(iCounter).iElementIndex = iNewExpIndex
                        mbAllVariablesSolved = False
                        ' Function calls found in the answer are linked to expression entries now,
                        ' so the solving loops can reach them.
                        FillAllTokensFromExpFunctionToArray()
                    End If
                End If
                iCounter += 1
            Loop
            ' The local flag can only raise mbErrorOccured; it never clears an error that was set
            ' elsewhere.
            If bErrorOccured Then mbErrorOccured = True
            RaiseEvent ShowProcessingStatus("")
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Sub
    ''' <summary>
    ''' Repeats sweeps over the expression and function arrays until GetVariablesWithNumbers reports
    ''' that every variable has a number, or a pass limit is reached. Each sweep copies known values
    ''' into pending tokens and arguments, evaluates whatever has become fully numeric, then lets
    ''' variables take the results they point to. Reaching the limit only ends the loop; nothing is
    ''' logged here, so unsolved variables show only through their bCalculated flags.
    ''' </summary>
    Private Sub CalculateVariableValues()
        Try
            Dim nExpressionLoopCount As Short
            Dim nFuntionLoopCount As Short
            Dim sVariableValue As String
            Dim sFunctionValue As String
            Dim sTempMessage As String
            Dim nCounter As Short
            Dim bMaxIterationCrosed As Boolean
            Dim bExpressionParsedToNumber As Boolean

            If mbAllVariablesSolved = True Then
                Exit Sub
            End If
            bMaxIterationCrosed = False
            nCounter = 0
            sVariableValue = ""
            sTempMessage = GetLangString(95)
            RaiseEvent ShowProcessingStatus(sTempMessage)

            Do

                ' The pass limit is the sum of the two arrays' upper bounds. With
                ' UBound(muaExpression) = 5 and UBound(muaFunctionDetails) = 3, the flag is set
                ' when the count reaches 8; because it is tested before the exit check, exactly
                ' eight passes run.
                If nCounter >= UBound(muaExpression) + UBound(muaFunctionDetails) Then
                    bMaxIterationCrosed = True
                End If

                If mbAllVariablesSolved Or bMaxIterationCrosed Then
                    Exit Do
                End If

                ' Walking downward handles later-appended entries, such as expressions built from
                ' variable answers and function arguments, before the earlier entries that use
                ' them. One pass can therefore often resolve a whole chain.
                For nExpressionLoopCount = UBound(muaExpression) - 1 To 1 Step -1 '' Skipping first expression because it contains only one variable.

                    If Not muaExpression(nExpressionLoopCount).bCalculated Then

                        bExpressionParsedToNumber = GetExpTokenArrayWithAllNumbers(nExpressionLoopCount)

                        If bExpressionParsedToNumber Then
                            sVariableValue = EvaluateExpressionArray(nExpressionLoopCount)
                            ' An evaluation error abandons the whole routine at once, which also
                            ' skips the status reset below.
                            If mbErrorOccured = True Then
                                Exit Sub
                            End If

                            ' An empty result leaves the expression pending so that a later pass
                            ' can try it again.
                            If sVariableValue <> "" Then
                                muaExpression(nExpressionLoopCount).nValue = moGlobalGen.CSng1(sVariableValue)
                                muaExpression(nExpressionLoopCount).bCalculated = True
                            End If
                        End If
                    End If
                Next nExpressionLoopCount

                ' Functions are swept after expressions, so arguments solved in this pass are
                ' available to them at once.
                For nFuntionLoopCount = UBound(muaFunctionDetails) - 1 To 0 Step -1

                    If Not muaFunctionDetails(nFuntionLoopCount).bCalculated Then
                        bExpressionParsedToNumber = GetFunArgArrayWithAllNumbers(nFuntionLoopCount)

                        If bExpressionParsedToNumber Then
                            sFunctionValue = EvaluateFunction(nFuntionLoopCount)

                            If sFunctionValue <> "" Then
                                muaFunctionDetails(nFuntionLoopCount).nValue = moGlobalGen.CSng1(sFunctionValue)
                                muaFunctionDetails(nFuntionLoopCount).bCalculated = True
                            End If
                        End If
                    End If
                Next nFuntionLoopCount

                ' This is the only place where the loop's finishing flag is updated.
                mbAllVariablesSolved = GetVariablesWithNumbers()

                nCounter += 1
            Loop
            RaiseEvent ShowProcessingStatus("")
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Sub
    ''' <summary>
    ''' Solves every expression and function entry, index zero included, through repeated downward
    ''' sweeps while tracking whether each array is fully calculated. It ends when both arrays are
    ''' solved or after the pass-limit flag is set. If the flag was set, it logs string 97 and sets
    ''' mbErrorOccured.
    ''' </summary>
    Private Sub CalculateExpressionValues()
        Try
            Dim bIsAllExpressionSolved As Boolean
            Dim bIsAllFunctionSolved As Boolean
            Dim bMaxIterationCrossed As Boolean = False
            Dim iIterationCount As Short = 0
            Dim nExpressionLoopCount As Short
            Dim nFuntionLoopCount As Short
            Dim sVariableValue As String = ""
            Dim sFunctionValue As String
            Dim sTempMessage As String
            Dim bExpressionParsedToNumber As Boolean

            sTempMessage = GetLangString(96)
            RaiseEvent ShowProcessingStatus(sTempMessage)

            Do
                'Do this loop while expressions in muaExpression array selection flag is false
                If bIsAllExpressionSolved And bIsAllFunctionSolved Or bMaxIterationCrossed Then
                    Exit Do
                End If
                ' Unlike CalculateVariableValues, the limit is tested after the exit check, so the
                ' pass that sets the flag still runs. With upper bounds 5 and 3, up to nine passes
                ' run.
                If iIterationCount >= UBound(muaExpression) + UBound(muaFunctionDetails) Then
                    bMaxIterationCrossed = True
                End If
                ' Both flags start each pass as true, and any entry still pending after its
                ' evaluation attempt clears them.
                bIsAllExpressionSolved = True
                bIsAllFunctionSolved = True
                For nExpressionLoopCount = UBound(muaExpression) - 1 To 0 Step -1
                    If Not muaExpression(nExpressionLoopCount).bCalculated Then

                        bExpressionParsedToNumber = GetExpTokenArrayWithAllNumbers(nExpressionLoopCount)

                        If bExpressionParsedToNumber Then
                            sVariableValue = EvaluateExpressionArray(nExpressionLoopCount)
                            If mbErrorOccured = True Then
                                Exit Sub
                            End If
                            If sVariableValue <> "" Then
                                muaExpression(nExpressionLoopCount).nValue = moGlobalGen.CSng1(sVariableValue)
                                muaExpression(nExpressionLoopCount).bCalculated = True
                            End If
                        End If
                    End If

                    ' Checked after the evaluation attempt, so an entry solved in this very pass
                    ' does not hold the loop open.
                    If Not muaExpression(nExpressionLoopCount).bCalculated Then
                        bIsAllExpressionSolved = False
                    End If

                Next nExpressionLoopCount

                For nFuntionLoopCount = UBound(muaFunctionDetails) - 1 To 0 Step -1
                    If Not muaFunctionDetails(nFuntionLoopCount).bCalculated Then
                        bExpressionParsedToNumber = GetFunArgArrayWithAllNumbers(nFuntionLoopCount)

                        If bExpressionParsedToNumber Then
                            sFunctionValue = EvaluateFunction(nFuntionLoopCount)
                            If sFunctionValue <> "" Then
                                muaFunctionDetails(nFuntionLoopCount).nValue = moGlobalGen.CSng1(sFunctionValue)
                                muaFunctionDetails(nFuntionLoopCount).bCalculated = True
                            End If
                        End If
                    End If

                    If Not muaFunctionDetails(nFuntionLoopCount).bCalculated Then
                        bIsAllFunctionSolved = False
                    End If

                Next nFuntionLoopCount

                iIterationCount += 1
            Loop
            RaiseEvent ShowProcessingStatus("")
            ' Crossing the limit is reported in the error log and leaves mbErrorOccured set for
            ' the caller.
            If bMaxIterationCrossed Then
                mbErrorOccured = True
                sTempMessage = GetLangString(97)
                WriteErrorToLogFile(sTempMessage, True)
                Exit Sub
            End If
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same sweep as CalculateExpressionValues but only over the expression and function
    ''' index ranges recorded for the condition, walking from each end index down to its start index
    ''' inclusive. When both start indexes are -1, there is nothing to solve and it returns at once.
    ''' </summary>
    Private Sub CalculateConditionExpressionValues()
        Try
            Dim bIsAllExpressionSolved As Boolean
            Dim bIsAllFunctionSolved As Boolean
            Dim bMaxIterationCrossed As Boolean
            Dim iIterationCount As Short = 0
            Dim nExpressionLoopCount As Short
            Dim nFuntionLoopCount As Short
            Dim sVariableValue As String = ""
            Dim sFunctionValue As String
            Dim sTempMessage As String
            Dim bExpressionParsedToNumber As Boolean
            Dim iEndExpIndex As Short
            Dim iStartExpIndex As Short
            Dim iStartFunIndex As Short
            Dim iEndFunIndex As Short

            bMaxIterationCrossed = False
            If miStartExpIndexOfCondition = -1 And miStartFunIndexOfCondition = -1 Then
                Exit Sub
            End If
            sTempMessage = GetLangString(98)
            RaiseEvent ShowProcessingStatus(sTempMessage)

            Do
                'Do this loop while expressions in muaExpression array selection flag is false
                If bIsAllExpressionSolved And bIsAllFunctionSolved Or bMaxIterationCrossed Then
                    Exit Do
                End If
                ' The limit is the sum of the two end indexes. With miEndExpIndexOfCondition = 6
                ' and miEndFunIndexOfCondition = 2, the flag is set when the count reaches 8, and
                ' the pass that sets it still runs.
                If iIterationCount >= miEndExpIndexOfCondition + miEndFunIndexOfCondition Then
                    bMaxIterationCrossed = True
                End If
                bIsAllExpressionSolved = True
                bIsAllFunctionSolved = True

                ' The range bounds are read again from the fields at the start of each pass.
                iEndExpIndex = miEndExpIndexOfCondition
                iStartExpIndex = miStartExpIndexOfCondition

                For nExpressionLoopCount = iEndExpIndex To iStartExpIndex Step -1
                    If Not muaExpression(nExpressionLoopCount).bCalculated Then

                        bExpressionParsedToNumber = GetExpTokenArrayWithAllNumbers(nExpressionLoopCount)

                        If bExpressionParsedToNumber Then
                            sVariableValue = EvaluateExpressionArray(nExpressionLoopCount)
                            If mbErrorOccured = True Then
                                Exit Sub
                            End If
                            If sVariableValue <> "" Then
                                muaExpression(nExpressionLoopCount).nValue = moGlobalGen.CSng1(sVariableValue)
                                muaExpression(nExpressionLoopCount).bCalculated = True
                            End If
                        End If
                    End If

                    If Not muaExpression(nExpressionLoopCount).bCalculated Then
                        bIsAllExpressionSolved = False
                    End If

                Next nExpressionLoopCount

                iEndFunIndex = miEndFunIndexOfCondition
                iStartFunIndex = miStartFunIndexOfCondition

                For nFuntionLoopCount = iEndFunIndex To iStartFunIndex Step -1
                    If Not muaFunctionDetails(nFuntionLoopCount).bCalculated Then
                        bExpressionParsedToNumber = GetFunArgArrayWithAllNumbers(nFuntionLoopCount)

                        If bExpressionParsedToNumber Then
                            sFunctionValue = EvaluateFunction(nFuntionLoopCount)
                            If sFunctionValue <> "" Then
                                muaFunctionDetails(nFuntionLoopCount).nValue = moGlobalGen.CSng1(sFunctionValue)
                                muaFunctionDetails(nFuntionLoopCount).bCalculated = True
                            End If
                        End If
                    End If

                    If Not muaFunctionDetails(nFuntionLoopCount).bCalculated Then
                        bIsAllFunctionSolved = False
                    End If
                Next nFuntionLoopCount

                iIterationCount += 1
            Loop
            RaiseEvent ShowProcessingStatus("")
            ' Failure here logs message 99, which is distinct from the general expression failure
            ' message.
            If bMaxIterationCrossed Then
                mbErrorOccured = True
                sTempMessage = GetLangString(99)
                WriteErrorToLogFile(sTempMessage, True)
                Exit Sub
            End If
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Sub
    ''' <summary>
    ''' Copies the value of each calculated variable or function that expression iIndex references
    ''' into the matching token and marks that token calculated. Returns True only when no "V" or
    ''' "F" token is left pending; operator and number tokens are not examined. If an exception is
    ''' handled, the function falls through and returns False.
    ''' </summary>
    Private Function GetExpTokenArrayWithAllNumbers(ByVal iIndex As Short) As Boolean
        Try
            Dim bHasVarFunction As Boolean = False
            Dim nLoopCount As Short
            Dim nValue As Single
            Dim nFunctionValue As Single
            For nLoopCount = 0 To UBound(muaExpression(iIndex).uaExpressionParsing) - 1
                If Not muaExpression(iIndex).uaExpressionParsing(nLoopCount).bCalculated Then
                    ' Tokens that are already calculated are skipped, including numbers filled in
                    ' by FillAllTokensFromExpFunctionToArray, so each reference is copied only
                    ' once.
                    Select Case muaExpression(iIndex).uaExpressionParsing(nLoopCount).sElementType
                        Case "V"
                            If muaVariableDetails(muaExpression(iIndex).uaExpressionParsing(nLoopCount).iElementIndex).bCalculated Then
                                nValue = muaVariableDetails(muaExpression(iIndex).uaExpressionParsing(nLoopCount).iElementIndex).nValue
                                muaExpression(iIndex).uaExpressionParsing(nLoopCount).bCalculated = True
                                muaExpression(iIndex).uaExpressionParsing(nLoopCount).nValue = nValue
                            Else
                                ' Scanning continues after a pending reference, so every other
                                ' ready reference is still copied in this call.
                                bHasVarFunction = True
                            End If
                        Case "F"
                            If muaFunctionDetails(muaExpression(iIndex).uaExpressionParsing(nLoopCount).iElementIndex).bCalculated Then
                                nFunctionValue = muaFunctionDetails(muaExpression(iIndex).uaExpressionParsing(nLoopCount).iElementIndex).nValue
                                muaExpression(iIndex).uaExpressionParsing(nLoopCount).bCalculated = True
                                muaExpression(iIndex).uaExpressionParsing(nLoopCount).nValue = nFunctionValue
                            Else
                                bHasVarFunction = True
                            End If
                        Case Else

                    End Select
                End If
            Next

            Return (Not bHasVarFunction)
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Function
    ''' <summary>
    ''' Checks the two argument slots of function iIndex and copies the value of any linked
    ''' expression that is now calculated. An argument whose type is not "E" never counts as
    ''' pending, so only an unsolved linked expression makes the result False.
    ''' </summary>
    Private Function GetFunArgArrayWithAllNumbers(ByVal iIndex As Short) As Boolean
        Try
            Dim bHasVarFunction As Boolean = False
            Dim nFunctionValue As Single
            If Not muaFunctionDetails(iIndex).uaArgumentDetails(0).bCalculated Then
                Select Case muaFunctionDetails(iIndex).uaArgumentDetails(0).sElementType
                    Case "E"
                        If muaExpression(muaFunctionDetails(iIndex).uaArgumentDetails(0).iElementIndex).bCalculated Then
                            nFunctionValue = muaExpression(muaFunctionDetails(iIndex).uaArgumentDetails(0).iElementIndex).nValue
                            muaFunctionDetails(iIndex).uaArgumentDetails(0).bCalculated = True
                            muaFunctionDetails(iIndex).uaArgumentDetails(0).nValue = nFunctionValue
                        Else
                            bHasVarFunction = True
                        End If
                    Case Else

                End Select
            End If

            ' Slot 1 is checked even when slot 0 is pending, so a ready second argument is still
            ' filled in.
            If Not muaFunctionDetails(iIndex).uaArgumentDetails(1).bCalculated Then
                Select Case muaFunctionDetails(iIndex).uaArgumentDetails(1).sElementType
                    Case "E"
                        If muaExpression(muaFunctionDetails(iIndex).uaArgumentDetails(1).iElementIndex).bCalculated Then
                            nFunctionValue = muaExpression(muaFunctionDetails(iIndex).uaArgumentDetails(1).iElementIndex).nValue
                            muaFunctionDetails(iIndex).uaArgumentDetails(1).bCalculated = True
                            muaFunctionDetails(iIndex).uaArgumentDetails(1).nValue = nFunctionValue
                        Else
                            bHasVarFunction = True
                        End If
                    Case Else

                End Select
            End If

            Return (Not bHasVarFunction)
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Function
    ''' <summary>
    ''' Lets each uncalculated variable take the value of the function or expression it points to,
    ''' once that entry is calculated. Returns True only when every variable is calculated, and
    ''' CalculateVariableValues uses this as its finishing test.
    ''' </summary>
    Private Function GetVariablesWithNumbers() As Boolean
        Try
            Dim nLoopCount As Short
            Dim bHasVarFunction As Boolean = False
            Dim nFunctionValue As Single
            Dim nExpressionValue As Single
            For nLoopCount = 0 To UBound(muaVariableDetails) - 1
                If Not muaVariableDetails(nLoopCount).bCalculated Then
                    Select Case muaVariableDetails(nLoopCount).sElementType
                        Case "F"
                            If muaFunctionDetails(muaVariableDetails(nLoopCount).iElementIndex).bCalculated Then
                                nFunctionValue = muaFunctionDetails(muaVariableDetails(nLoopCount).iElementIndex).nValue
                                muaVariableDetails(nLoopCount).bCalculated = True
                                muaVariableDetails(nLoopCount).nValue = nFunctionValue
                            Else
                                bHasVarFunction = True
                            End If
                        Case "E"
                            If muaExpression(muaVariableDetails(nLoopCount).iElementIndex).bCalculated Then
                                nExpressionValue = muaExpression(muaVariableDetails(nLoopCount).iElementIndex).nValue
                                muaVariableDetails(nLoopCount).bCalculated = True
                                muaVariableDetails(nLoopCount).nValue = nExpressionValue
                            Else
                                bHasVarFunction = True
                            End If
                        ' A variable of any other type, such as an "N" without a value or one with
                        ' no type set, counts as pending and keeps the result False.
                        Case Else
                            bHasVarFunction = True
                    End Select
                End If
            Next
            Return (Not bHasVarFunction)
        Catch e As Exception
            With moException
                .ShowMessage = True
                .HandleException(e)
            End With
        End Try
    End Function
End Class
