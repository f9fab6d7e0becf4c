' Validates and tokenizes the function calls matched by the MIN, MAX and ROUND syntax constants
' inside an expression or its condition, and runs the whole solve of a condition-guarded
' expression. IsValidFunctionsInExp walks each stored call character by character. It splits the
' call into two arguments and hands finished tokens to shared helpers. It appends any nested call
' it meets to the same function array, so a later pass of its loop validates that call as well.
' The Add routines grow those arrays but keep one empty slot at the end, which is why the scans
' here stop one short of UBound. SolveExpression calls validation, tokenizing and calculation
' steps in a fixed order and stops at the first failure. Option Compare Text makes every = test,
' Select Case test and prefix match below case-insensitive.
Option Compare Text


Partial Public Class C_ExpressionSolving

    'Constants

    'This function is used to check if the syntax of functions in the expression is correct or not.
    'If all the functions are correct then it stores the tokens of these functions and their arguments in an array.
#Region "Check and Fill the tokens of the Functions for both Expression or Condition and Add these tokens in Respective Array"

    ''' <summary>
    ''' Returns True only when every stored call passes all checks. Any failed check logs a message
    ''' and jumps to ExitLabel, leaving the default False. When bFromCondition is True, the
    ''' condition's function array is checked instead of the expression's.
    ''' </summary>
    Private Function IsValidFunctionsInExp(Optional ByVal bFromCondition As Boolean = False) As Boolean

        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim sTokenOfExp As String
        Dim iPos As Short
        Dim iLenOfOperatorFun As Short
        Dim iLenOfExp As Short
        Dim sToken As String
        Dim sErrMsg As String
        Dim sFunctionFound As String
        Dim bFoundCompleteFunction As Boolean
        Dim bStartingBracket As Boolean
        Dim bDecimalPointInNumber As Boolean
        Dim bStartingOperator As Boolean
        Dim bFirstFunctionIsValid As Boolean
        Dim baSaveFunctionArguments() As ExpSolGlobal.TokenFunctionDetails
        Dim iFunIndexOfExp As Short
        Dim bIsValidSeqToken As Boolean
        Dim sArgument1 As String
        Dim sArgument2 As String
        Dim sFullfunction As String
        Dim iLenofFunctionArgument As Short
        Dim sRemainingFunction As String
        Dim sStatusMsg As String
        Dim sFunctionInString As String

        Try
            sFunctionFound = ""

            sErrMsg = ""

            If bFromCondition = True Then
                ' Works on a copy of the selected array, and the copy is refreshed later in each
                ' pass. Nested calls and argument texts are written into the module array, not
                ' into this copy.
                baSaveFunctionArguments = VB6.CopyArray(muaConTokenFunctions)
            Else
                baSaveFunctionArguments = VB6.CopyArray(muaExpTokenFunctions)
            End If

            k = 0 'No of start brackets ( --( --- ) ) in the exp
            j = 0 'No of closing brackets in the exp.
            ' The last element is the spare slot kept by the Add routines, so the last real call
            ' is at UBound - 1. For example, UBound 3 means entries 0 to 2 are checked.
            l = UBound(baSaveFunctionArguments) - 1
            iFunIndexOfExp = 0

            sStatusMsg = GetLangString(70)
            RaiseEvent ShowProcessingStatus(sStatusMsg)

            ' l is raised each time a nested call is appended, so the loop also visits calls found
            ' while scanning earlier ones.
            Do While iFunIndexOfExp <= l
                sFullfunction = baSaveFunctionArguments(iFunIndexOfExp).sFunction
                iLenofFunctionArgument = Len(sFullfunction)

                sToken = GetLangString(71) & " " & sFullfunction
                Call WriteDebugToFile(sToken, False)
                ' The first prefix that matches sets how many leading characters to strip, and it
                ' sets which function the round check near the end of the pass sees.
                If Mid(sFullfunction, 1, Len(ms_MIN_SYNTAX)) = ms_MIN_SYNTAX Then
                    iLenOfOperatorFun = Len(ms_MIN_SYNTAX)
                    sFunctionFound = ms_MIN_SYNTAX

                ElseIf Mid(sFullfunction, 1, Len(ms_MAX_SYNTAX)) = ms_MAX_SYNTAX Then
                    iLenOfOperatorFun = Len(ms_MAX_SYNTAX)
                    sFunctionFound = ms_MAX_SYNTAX

                ElseIf Mid(sFullfunction, 1, Len(ms_ROUND_SYNTAX)) = ms_ROUND_SYNTAX Then
                    iLenOfOperatorFun = Len(ms_ROUND_SYNTAX)
                    sFunctionFound = ms_ROUND_SYNTAX
                End If

                ' Removes the prefix and the final character from the length. For example, a
                ' 4-character prefix on a 12-character call leaves 7 characters of argument text,
                ' starting at position 5.
                iLenofFunctionArgument = iLenofFunctionArgument - (iLenOfOperatorFun + 1)

                sFullfunction = Mid(sFullfunction, iLenOfOperatorFun + 1, iLenofFunctionArgument)
                If sFullfunction = "" Then
                    sErrMsg = GetLangString(72) 'The function contains empty brackets.
                    Call WriteErrorToLogFile(sErrMsg, True)
                    GoTo ExitLabel
                End If
                ' Two arguments and one separator need at least three characters, so shorter text
                ' cannot hold both arguments.
                If iLenofFunctionArgument < 3 Then
                    sErrMsg = GetLangString(73) & " " & sFullfunction 'Invalid number of arguments in the function.
                    Call WriteErrorToLogFile(sErrMsg, True)
                    GoTo ExitLabel
                End If
                Dim sFirstArg As String = ""
                ' bStartingBracket turns True once the separator is passed. From then on, tokens
                ' are filed under the second argument.
                bStartingBracket = False
                sArgument1 = ""
                sArgument2 = ""
                For iPos = 1 To iLenofFunctionArgument
                    'Extract each token. There may be more than one token in the function for example
                    'in the function 'Max( 10,a+2 )'. The tokens of the function Max(10, a+2)
                    'are ( ,10,,,a,+,2,).
                    sTokenOfExp = Mid(sFullfunction, iPos, 1)
                    ' A separator overwrites the split each time one is met. Separators inside a
                    ' nested call are never seen, because the scan jumps over that call's text
                    ' below. For example, with argument text 10,a+2 the separator at position 3
                    ' gives 10 and Right(…, 6 - 3) = a+2.
                    If sTokenOfExp = msFunctionArgumentSeparator Then
                        'In every function such as sqr(10,sq(10,100)) the first argumnet is 10
                        'while the second argument is sq(10,100)
                        sArgument1 = Left(sFullfunction, iPos - 1)
                        sArgument2 = Right(sFullfunction, (iLenofFunctionArgument - iPos))
                        sToken = GetLangString(74) & " " & sArgument1
                        WriteDebugToFile(sToken, False)
                        sToken = GetLangString(75) & " " & sArgument2
                        WriteDebugToFile(sToken, False)
                    End If
                    ' Every character must belong to the allowed expression set before any
                    ' positional or token check.
                    iLenOfExp = InStr(1, msExpressionCharSet, sTokenOfExp, CompareMethod.Text)
                    If iLenOfExp <= 0 Then
                        sErrMsg = GetLangString(32) & sTokenOfExp & " " & GetLangString(33) 'The token % is not a valid token.
                        Call WriteErrorToLogFile(sErrMsg, True)
                        GoTo ExitLabel
                    End If
                    ' The first character of the argument text is further limited to its own set.
                    If iPos = 1 Then
                        iLenOfExp = InStr(1, msFirstCharSetExp, sTokenOfExp, CompareMethod.Text)
                        If iLenOfExp <= 0 Then
                            sErrMsg = GetLangString(34) & " " & sTokenOfExp & " " & GetLangString(35) 'The token % is invalid at this position.
                            Call WriteErrorToLogFile(sErrMsg, True)
                            GoTo ExitLabel
                        End If
                    End If

                    ' The last character of the argument text must come from the set of allowed
                    ' endings.
                    If iPos = iLenofFunctionArgument Then
                        iLenOfExp = InStr(1, msLastCharSetExp, sTokenOfExp, CompareMethod.Text)
                        If iLenOfExp <= 0 Then
                            sErrMsg = GetLangString(36) & " " & sTokenOfExp & " " & GetLangString(35) 'The token % is invalid at this position.
                            Call WriteErrorToLogFile(sErrMsg, True)
                            GoTo ExitLabel
                        End If
                    End If

                    'check which token is sTokenOfExp.
                    Select Case sTokenOfExp
                        Case "("
                            ' The number or variable being built is finished and checked before
                            ' the bracket is counted in k and stored as a token.
                            If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel
                            k = k + 1

                            sFirstArg = sTokenOfExp
                            ' The flag passed to AddToFunctionTokensArray is True before the
                            ' separator and False after it. This tells it which argument the token
                            ' belongs to.
                            If bStartingBracket = True Then
                                AddToFunctionTokensArray(sFirstArg, sTokenOfExp, False, iFunIndexOfExp, bFromCondition) 'This is for the token
                            Else
                                AddToFunctionTokensArray(sFirstArg, sTokenOfExp, True, iFunIndexOfExp, bFromCondition) 'This is for the token
                            End If
                        Case ")"
                            ' A closing bracket also finishes the pending token first, and j
                            ' counts it against k.
                            If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel
                            j = j + 1
                            sFirstArg = sTokenOfExp
                            If bStartingBracket = True Then
                                AddToFunctionTokensArray(sFirstArg, sTokenOfExp, False, iFunIndexOfExp, bFromCondition) 'This is for the token
                            Else
                                AddToFunctionTokensArray(sFirstArg, sTokenOfExp, True, iFunIndexOfExp, bFromCondition) 'This is for the token
                            End If
                        ' A digit extends a variable name while one is being built, as in a1.
                        ' Otherwise it starts or extends a number, and bDecimalPointInNumber
                        ' serves as the inside-a-number flag.
                        Case "0" To "9" 'This is just for the numbers from 0 to 9
                            If bStartingOperator = True Then
                                sFirstArg = sFirstArg & sTokenOfExp
                            Else
                                If bDecimalPointInNumber = False Then
                                    bDecimalPointInNumber = True
                                    sFirstArg = sTokenOfExp
                                Else
                                    sFirstArg = sFirstArg & sTokenOfExp
                                End If

                            End If
                        ' A decimal symbol that starts a number gets a leading zero, so .5 is kept
                        ' as 0.5. Inside a number it is simply appended.
                        Case gsDecimalSymbol
                            If bDecimalPointInNumber = False Then
                                bDecimalPointInNumber = True
                                sFirstArg = "0" & sTokenOfExp
                            Else
                                sFirstArg = sFirstArg & sTokenOfExp
                            End If

                        ' An operator ends the current token and is stored with the math-operator
                        ' type, so later sequence checks treat all five operators alike.
                        Case "-", "+", "^", "*", "/"
                            'If Complete Previous Token is Valid Functions in Exp
                            If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel

                            sFirstArg = sTokenOfExp
                            If bStartingBracket = True Then
                                AddToFunctionTokensArray(sFirstArg, ms_MATHOPERATOR, False, iFunIndexOfExp, bFromCondition) 'This is for the token
                            Else
                                AddToFunctionTokensArray(sFirstArg, ms_MATHOPERATOR, True, iFunIndexOfExp, bFromCondition) 'This is for the token
                            End If
                        ' A second separator at this level means more than two arguments, so it
                        ' fails. The first separator finishes the first argument's last token and
                        ' switches to the second argument.
                        Case msFunctionArgumentSeparator
                            If bStartingBracket = True Then
                                sErrMsg = GetLangString(76) & " " & GetLangString(33)
                                Call WriteErrorToLogFile(sErrMsg, True)
                                GoTo ExitLabel
                            Else
                                If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel
                                bStartingBracket = True
                            End If
                        Case Else
                            'Mathematical Variable check
                            If InStr(msCharSetVariableName, sTokenOfExp, CompareMethod.Text) > 0 Then
                                If bStartingOperator = False Then
                                    'Now check whether this variable is an inbuilt function such as min function or not.
                                    bFoundCompleteFunction = False
                                    sRemainingFunction = Mid(sFullfunction, iPos)

                                    sFunctionInString = ""

                                    ' IsFunctionAtStartOfString inspects the rest of the argument
                                    ' text from this position. When it finds a call, it fills
                                    ' sFunctionInString with that call's text, which is used below
                                    ' as the token and to skip ahead.
                                    bFoundCompleteFunction = IsFunctionAtStartOfString(sRemainingFunction, bFirstFunctionIsValid, sFunctionInString)

                                    If bFoundCompleteFunction = True Then
                                        If Not bFirstFunctionIsValid Then
                                            sErrMsg = GetLangString(37) & ms_MIN_SYNTAX & " " & GetLangString(38) 'The min( % must be within brackets.
                                            Call WriteErrorToLogFile(sErrMsg, True)
                                            GoTo ExitLabel
                                        End If

                                        'Since the function is found we store it in the function tokens array.
                                        If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel

                                        ' A nested call becomes a single token of type F in the
                                        ' current argument. It is also appended to the function
                                        ' array, so its own arguments are validated in a later
                                        ' pass of the outer loop.
                                        If bStartingBracket = True Then
                                            AddToFunctionTokensArray(sFunctionInString, "F", False, iFunIndexOfExp, bFromCondition) 'This is for the token
                                            If bFromCondition = True Then
                                                AddToConTokenFunctionArray(sFunctionInString)
                                            Else
                                                AddToExpTokenFunctionArray(sFunctionInString)
                                            End If
                                        Else
                                            AddToFunctionTokensArray(sFunctionInString, "F", True, iFunIndexOfExp, bFromCondition) 'This is for the token
                                            If bFromCondition = True Then
                                                AddToConTokenFunctionArray(sFunctionInString)
                                            Else
                                                AddToExpTokenFunctionArray(sFunctionInString)
                                            End If
                                        End If

                                        ' Skips the rest of the nested call. For example, with
                                        ' iPos 4 and a 10-character call, iPos becomes 13, and the
                                        ' For step moves on to 14, the first character after the
                                        ' call.
                                        iLenOfOperatorFun = Len(sFunctionInString)
                                        iPos = iPos + iLenOfOperatorFun - 1
                                        ' One more call now sits in the array, so the loop's last
                                        ' index grows by one.
                                        l = l + 1
                                    Else
                                        bStartingOperator = True 'This variable is initialised to True because next function cannot start with a variable.
                                        sFirstArg = sTokenOfExp 'For the token to be start of the variable.
                                    End If
                                Else
                                    'For the token to be continuites the same variable name.
                                    sFirstArg = sFirstArg & sTokenOfExp
                                End If
                            Else
                                ' A character that passed the expression set but is neither an
                                ' operator, bracket, digit nor variable character is rejected
                                ' here.
                                sErrMsg = sTokenOfExp & " " & GetLangString(67) 'The function is not defined in the code.
                                Call WriteErrorToLogFile(sErrMsg, True)
                                GoTo ExitLabel
                            End If
                    End Select
                    ' This is checked after every character, so a closing bracket that comes
                    ' before its opening bracket fails at once, as in )a(.
                    If k < j Then
                        sErrMsg = GetLangString(39) 'The number of closing brackets is more than the number of opening brackets.
                        Call WriteErrorToLogFile(sErrMsg, True)
                        GoTo ExitLabel
                    End If
                Next iPos

                'To check the last function is valid or not
                If bStartingBracket = False Then
                    sErrMsg = GetLangString(77)
                    Call WriteErrorToLogFile(sErrMsg, True)
                    GoTo ExitLabel
                End If

                ' Finishes the token still being built at the end of the text, such as the 2 in
                ' a+2.
                If CompletePrevTokenIsValidFunctionsInExp(sFirstArg, bStartingBracket, bDecimalPointInNumber, bStartingOperator, iFunIndexOfExp, bFromCondition) = False Then GoTo ExitLabel

                ' k and j are not reset between calls. Each call that passes leaves them equal, so
                ' this compares running totals safely.
                If k > j Then
                    sErrMsg = GetLangString(40) 'The number of opening brackets is more than the number of closing brackets.
                    Call WriteErrorToLogFile(sErrMsg, True)
                    GoTo ExitLabel
                End If

                ' For the round function, a numeric second argument below zero is rejected. A
                ' non-numeric second argument, such as a variable, is not checked here.
                If sFunctionFound = ms_ROUND_SYNTAX Then
                    If IsNumeric(sArgument2) Then
                        If moGlobalGen.CSng1(sArgument2) < 0 Then
                            sErrMsg = GetLangString(78)
                            'Round number arguments may not be less than zero
                            Call WriteErrorToLogFile(sErrMsg, True)
                            GoTo ExitLabel
                        End If
                    End If
                End If

                ' Refreshes the copy so it reflects what the helpers wrote to the module array
                ' during the scan, before the argument token lists are read.
                If bFromCondition = True Then
                    baSaveFunctionArguments = VB6.CopyArray(muaConTokenFunctions)
                Else
                    baSaveFunctionArguments = VB6.CopyArray(muaExpTokenFunctions)
                End If

                ' Both argument token lists must form a valid token sequence. The second list is
                ' checked only if the first one passes.
                bIsValidSeqToken = IsValidSequenceOfTokensInExp(baSaveFunctionArguments(iFunIndexOfExp).uaArgument1Tokens)
                If bIsValidSeqToken = True Then
                    bIsValidSeqToken = IsValidSequenceOfTokensInExp(baSaveFunctionArguments(iFunIndexOfExp).uaArgument2Tokens)
                    If bIsValidSeqToken = False Then GoTo ExitLabel
                Else
                    GoTo ExitLabel
                End If

                ' The argument texts go into the module array. The copy is then refreshed so the
                ' next pass reads current data, including calls appended meanwhile.
                If bFromCondition = True Then
                    muaConTokenFunctions(iFunIndexOfExp).sArgument1 = sArgument1
                    muaConTokenFunctions(iFunIndexOfExp).sArgument2 = sArgument2
                    baSaveFunctionArguments = VB6.CopyArray(muaConTokenFunctions)
                Else
                    muaExpTokenFunctions(iFunIndexOfExp).sArgument1 = sArgument1
                    muaExpTokenFunctions(iFunIndexOfExp).sArgument2 = sArgument2
                    baSaveFunctionArguments = VB6.CopyArray(muaExpTokenFunctions)
                End If

                iFunIndexOfExp = iFunIndexOfExp + 1
            Loop
            ' Reached only when every call passed. With UBound 0, l is -1, the loop is skipped,
            ' and True is returned.
            bIsValidSeqToken = True

            If sErrMsg <> "" Then
                WriteErrorToLogFile(sErrMsg, True)
            End If

            ' Clears the status text that was raised at the start.
            RaiseEvent ShowProcessingStatus("")

            IsValidFunctionsInExp = bIsValidSeqToken
        Catch Err_Renamed As Exception
            ' An exception is shown and handled here, and the function then returns False.
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
' Every failed check jumps here, past the assignment of the result, so the function returns False.
ExitLabel:
    End Function

    'This function adds the functions present in the expression to the array.

    Private Sub AddToExpTokenFunctionArray(ByVal sFunction As String)
        Dim iMaxExpFunIndex As Short
        Dim sDebugMsg As String
        Try
            'as the function is found we store it in the function tokens array.
            iMaxExpFunIndex = UBound(muaExpTokenFunctions) + 1
            ' Grows the array by one element. For example, at UBound 2 (entries 0 and 1 used, 2
            ' spare), the array becomes UBound 3 and the new function is written to index 2.
            ReDim Preserve muaExpTokenFunctions(iMaxExpFunIndex)
            ' The new spare slot gets one-element token lists, so taking UBound of them later does
            ' not hit an unallocated array.
            ReDim muaExpTokenFunctions(iMaxExpFunIndex).uaArgument1Tokens(0)
            ReDim muaExpTokenFunctions(iMaxExpFunIndex).uaArgument2Tokens(0)

            ' Stepping back one index targets the former spare slot, so the newest call sits just
            ' before the empty last element.
            iMaxExpFunIndex = iMaxExpFunIndex - 1
            muaExpTokenFunctions(iMaxExpFunIndex).sFunction = sFunction 'Here the last element of the function array is the one which contains the last function.

            ' Records that the expression contains at least one function.
            mbFunctionFoundInExpression = True
            sDebugMsg = GetLangString(79) & " " & sFunction
            WriteDebugToFile(sDebugMsg, False)
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Sub
    'This function adds the functions present in the condition to the array.


    Private Sub AddToConTokenFunctionArray(ByVal sFunction As String)
        Dim iMaxConFunIndex As Short
        Dim sDebugMsg As String
        Try
            'as the function is found we store it in the function tokens array.
            iMaxConFunIndex = UBound(muaConTokenFunctions) + 1
            ' Same growth pattern as the expression version: the array grows by one and the former
            ' spare slot receives the call.
            ReDim Preserve muaConTokenFunctions(iMaxConFunIndex)
            ReDim muaConTokenFunctions(iMaxConFunIndex).uaArgument1Tokens(0)
            ReDim muaConTokenFunctions(iMaxConFunIndex).uaArgument2Tokens(0)

            iMaxConFunIndex = iMaxConFunIndex - 1
            muaConTokenFunctions(iMaxConFunIndex).sFunction = sFunction 'Here the last element of the function array is the one which contains the last function.

            ' Records that the condition contains at least one function.
            mbFunctionFoundInCondition = True
            sDebugMsg = (GetLangString(79)) & " " & sFunction
            WriteDebugToFile(sDebugMsg, False)
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Sub

#End Region
    'This function returns True, if the sString is  a reserved word/function.

    Private Function IsReservedWord(ByVal sString As String) As Boolean
        Dim bIsReservedWord As Boolean
        Dim i As Short
        Try
            ' The upper bound is inclusive, so mi_RESERVED_WORDS is the last index checked, not a
            ' count. Under Option Compare Text, words that differ only in case match.
            For i = 0 To mi_RESERVED_WORDS
                If sString = msaReservedWords(i) Then
                    bIsReservedWord = True
                    Exit For
                End If
            Next i
            IsReservedWord = bIsReservedWord
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Function

    'This function validates the condition and the expression, calculates the values
    'and stores the result of the expression.
    Public Function SolveExpression() As Boolean
        Dim bConditionResult As Boolean
        Dim bValid As Boolean
        Dim sDebugMsg As String
        Dim sErrMsg As String

        ' Resets the per-run state, so an earlier call's message, division flag and result cannot
        ' leak into this solve.
        msExpressionErrorMessage = ""
        mbDivisionByZeroFound = False
        sDebugMsg = GetLangString(101) & " " & msExpression & vbCrLf
        sDebugMsg = sDebugMsg & GetLangString(107) & msCondition
        WriteDebugToFile(sDebugMsg, False)
        mbErrorOccured = False
        bConditionResult = False
        ' This flag stays True through the run. It is cleared before each explicit CloseDebugFile
        ' and again at the end.
        mbDoNotCloseDebugFile = True
        msExpressionResultValue = ""
        Try
            ' The condition and the expression text are both validated first. If either is
            ' invalid, the variables are reset, the debug file is closed and False is returned.
            bValid = IsValidCondition(msCondition)
            If Not bValid Then
                InitVariables()
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            bValid = IsValidExpression(msExpression)
            If Not bValid Then
                InitVariables()
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            ' InitVariables runs between validation and tokenizing on the success path, as well as
            ' on each validation failure.
            InitVariables()

            ' With an empty condition, every condition step is skipped and the expression is
            ' solved without a guard.
            If msCondition <> "" Then
                FillAllTokensFromConditionToArray()
                If mbErrorOccured Then
                    mbDoNotCloseDebugFile = False
                    CloseDebugFile()
                    Exit Function
                End If
            End If

            FillAllTokensFromExpressionToArray(msExpression)
            If mbErrorOccured Then
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            If msCondition <> "" Then
                ' The condition's functions are tokenized only when miStartFunIndexOfCondition is
                ' not -1.
                If miStartFunIndexOfCondition <> -1 Then
                    FillAllTokensFromConFunctionToArray()
                    If mbErrorOccured Then
                        mbDoNotCloseDebugFile = False
                        CloseDebugFile()
                        Exit Function
                    End If
                End If
            End If

            ' Tokenizing of the expression's functions runs after the plain expression and
            ' condition tokens are filled.
            FillAllTokensFromExpFunctionToArray()
            If mbErrorOccured Then
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            ' Variable values are requested through an event only after all tokens exist. The
            ' values must then pass AreValidVariableValues before any calculation.
            GetVariableValuesFromEvent()
            If mbErrorOccured Then
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            bValid = AreValidVariableValues()
            If Not bValid Then
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            CalculateVariableValues()
            If mbErrorOccured Then
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                ' When a division by zero is found and mbIgnoreDivByZeroValidity is set, the solve
                ' returns True even though no result value is stored.
                If mbDivisionByZeroFound And mbIgnoreDivByZeroValidity Then SolveExpression = True
                Exit Function
            End If

            ' mbErrorOccured was already handled above, so the deciding test here is whether all
            ' variables were solved.
            If mbErrorOccured Or Not mbAllVariablesSolved Then
                sErrMsg = GetLangString(80)
                WriteErrorToLogFile(sErrMsg, True)
                mbDoNotCloseDebugFile = False
                CloseDebugFile()
                Exit Function
            End If

            If msCondition <> "" Then
                CalculateConditionValues()
                If mbErrorOccured Then
                    mbDoNotCloseDebugFile = False
                    CloseDebugFile()
                    If mbDivisionByZeroFound And mbIgnoreDivByZeroValidity Then SolveExpression = True
                    Exit Function
                End If

                ' The condition holds when element 0 of its parse array is nonzero. A value of 0
                ' stops the solve with a logged message, while 1 or -1 lets it continue.
                bConditionResult = (muCondition.uaExpressionParsing(0).nValue <> 0)
                If Not bConditionResult Then
                    sErrMsg = GetLangString(81)
                    WriteErrorToLogFile(sErrMsg, True)
                    mbDoNotCloseDebugFile = False
                    Exit Function
                End If
                sDebugMsg = GetLangString(82)
                WriteDebugToFile(sDebugMsg, False)
            End If

            ' An ignored division by zero sets True here, but execution still continues, so a
            ' calculated result, if there is one, is still stored.
            CalculateExpressionValues()
            If mbErrorOccured Then
                If mbDivisionByZeroFound And mbIgnoreDivByZeroValidity Then SolveExpression = True
            End If

            ' The result comes only from element 0 of muaExpression, and only when that element
            ' was calculated. Otherwise the return value stays False, unless the division case
            ' above set it to True.
            If muaExpression(0).bCalculated Then
                msExpressionResultValue = CStr(muaExpression(0).nValue)
                ' An 80-dash line separates the result from the earlier debug output.
                sDebugMsg = New String("-"c, 80) & vbCrLf
                sDebugMsg = sDebugMsg & GetLangString(83) & " " & msExpressionResultValue
                WriteDebugToFile(sDebugMsg, True)
                SolveExpression = True
            End If
            mbDoNotCloseDebugFile = False
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Function

#Region "Searching in the Array"
    '------------------------------------------------------------------------------------------------------------------
    '***************Function to Search in the variable details array*****************************
    'search the variable in variable details array.
    Private Function SearchVariableInArray(ByVal sVariable As String, ByRef iIndex As Short) As Boolean
        Dim bReturnValue As Boolean
        Dim iUBoundOfArray As Short
        Dim i As Short
        Try
            bReturnValue = False
            ' iIndex is 0 both on a miss and on a match at index 0, so callers must rely on the
            ' return value.
            iIndex = 0
            ' Leaves out the last element. The scan is linear, the first match wins, and matching
            ' ignores case.
            iUBoundOfArray = UBound(muaVariableDetails) - 1

            For i = 0 To iUBoundOfArray
                If sVariable = muaVariableDetails(i).sVariableName Then
                    iIndex = i
                    bReturnValue = True
                    Exit For
                End If
            Next i
            SearchVariableInArray = bReturnValue
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Function
    '***************Function to Search in the function details array*****************************
    'search the function in function details array.

    Private Function SearchFunctionInArray(ByVal sFunction As String, ByRef iIndex As Short) As Boolean
        Dim bReturnValue As Boolean
        Dim iUBoundOfArray As Short
        Dim i As Short
        Try
            bReturnValue = False
            iIndex = 0
            ' Same scheme as the variable search: the last element is left out, the first match
            ' wins, and iIndex is 0 on a miss.
            iUBoundOfArray = UBound(muaFunctionDetails) - 1

            For i = 0 To iUBoundOfArray
                If sFunction = muaFunctionDetails(i).sFunctionName Then
                    iIndex = i
                    bReturnValue = True
                    Exit For
                End If
            Next i
            SearchFunctionInArray = bReturnValue
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Function
    '-------------------------------------------------------------------
    '***************Function to Search in the equation array*****************************

    'search the expression in expression array
    Private Function SearchExpressionInArray(ByVal sExpression As String, ByRef iIndex As Short) As Boolean
        Dim bReturnValue As Boolean
        Dim iUBoundOfArray As Short
        Dim i As Short
        Try
            bReturnValue = False
            iIndex = 0
            ' Same scheme again, over muaExpression. With UBound 0, the loop is skipped and False
            ' is returned.
            iUBoundOfArray = UBound(muaExpression) - 1

            For i = 0 To iUBoundOfArray
                If sExpression = muaExpression(i).sExpression Then
                    'This expression is found in the array.
                    iIndex = i
                    bReturnValue = True
                    Exit For
                End If
            Next i
            SearchExpressionInArray = bReturnValue
        Catch Err_Renamed As Exception
            moException.ShowMessage = True
            Call moException.HandleException(Err_Renamed)
        End Try
    End Function

#End Region

End Class
