' Checks number literals and variable names, spots a MIN, MAX or ROUND call at the start of a
' string, and appends tokens to the class-level token arrays (expression tokens, condition tokens,
' and the two argument lists of each function entry in the expression and condition function
' arrays). Each failed check writes a language string to the error log and leaves the function
' returning False. Each method sends exceptions to moException with ShowMessage set, so a failure
' there also yields False or a token that was not added. Option Compare Text makes every = and Mid
' comparison here case-insensitive, so "min(" matches ms_MIN_SYNTAX and prefixes match in any
' case.
Option Compare Text

Partial Public Class C_ExpressionSolving

    ''' <summary>
    ''' Only the path that reaches the end assigns True, so every early exit and any caught
    ''' exception return False. Example: "12.5" passes, ".5" fails the leading decimal symbol test,
    ''' "5." fails the trailing test, and "" or "   " fails the empty test after trimming.
    ''' </summary>
    Private Function IsValidNumber(ByVal sExpression As String) As Boolean
        Dim iLenVariableName As Short
        Dim sMessage As String
        Try

            sExpression = Trim(sExpression)
            If sExpression = "" Then
                sMessage = GetLangString(52) 'If you see this message then the value label has not
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            ElseIf Mid(sExpression, 1, 1) = gsDecimalSymbol Then '.1234 not allowed
                sMessage = GetLangString(53) 'cannot start with a decimal point
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            Else
                ' The length gives the position of the last character. A lone decimal symbol is
                ' already rejected by the leading-character test.
                iLenVariableName = Len(sExpression)
                If Mid(sExpression, iLenVariableName, 1) = gsDecimalSymbol Then '1234. not allowed
                    sMessage = GetLangString(53) 'cannot end with a decimal point
                    WriteErrorToLogFile(sMessage, True)
                    Exit Function
                End If
            End If

            If Not IsNumeric(sExpression) Then
                sMessage = GetLangString(54)
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            End If
            IsValidNumber = True
            Exit Function
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Appends one token and its type code to muaExpressionTokens. The array must already be
    ''' dimensioned, because UBound on an unallocated array raises and the token is then dropped in
    ''' the Catch.
    ''' </summary>
    Private Sub AddToExpTokensArray(ByVal sToken As String, ByVal sTokenType As String)
        Dim iUboundIndex As Short
        Try


            ' The array grows by one, but the token goes into the slot that was last before
            ' growing. Example: UBound 2 becomes 3, the token lands at index 2, and index 3 is
            ' left empty. The last element is therefore always the empty slot that the next call
            ' fills. The Short index overflows past 32767 and ends in the Catch.
            iUboundIndex = UBound(muaExpressionTokens) + 1
            ReDim Preserve muaExpressionTokens(iUboundIndex)
            iUboundIndex = iUboundIndex - 1
            muaExpressionTokens(iUboundIndex).sToken = sToken
            muaExpressionTokens(iUboundIndex).sTokenType = sTokenType
            ' Both debug lines log the text and the readable type name, so the token order can be
            ' traced in the debug file.
            WriteDebugToFile(GetLangString(55) & " " & sToken, False)
            WriteDebugToFile(GetLangString(56) & " " & GetNameOfTokenType(sTokenType), False)
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a token to argument 1 or 2 of function entry iIndex, in the condition function array
    ''' when bFromCondition is set and in the expression function array otherwise. iIndex must be a
    ''' valid entry of the chosen array.
    ''' </summary>
    Private Sub AddToFunctionTokensArray(ByVal sToken As String, ByVal sTokenType As String, ByVal bIsFirstArgument As Boolean, ByVal iIndex As Short, Optional ByVal bFromCondition As Boolean = False)
        Dim iUboundIndex As Short
        Dim uaTempTokens() As ExpTokenDetails
        Try

            ' The same two flags pick the source here and the destination further down, so the
            ' list that is read is the list that is written back.
            If bIsFirstArgument Then
                If bFromCondition Then
                    uaTempTokens = CType(VB6.CopyArray(muaConTokenFunctions(iIndex).uaArgument1Tokens), ExpTokenDetails())
                Else
                    uaTempTokens = CType(VB6.CopyArray(muaExpTokenFunctions(iIndex).uaArgument1Tokens), ExpTokenDetails())
                End If
            Else
                If bFromCondition Then
                    uaTempTokens = CType(VB6.CopyArray(muaConTokenFunctions(iIndex).uaArgument2Tokens), ExpTokenDetails())
                Else
                    uaTempTokens = CType(VB6.CopyArray(muaExpTokenFunctions(iIndex).uaArgument2Tokens), ExpTokenDetails())
                End If
            End If

            ' This is the same growth pattern as AddToExpTokensArray: the token fills the former
            ' last slot and a new empty slot is left at the end.
            iUboundIndex = UBound(uaTempTokens) + 1
            ReDim Preserve uaTempTokens(iUboundIndex)
            iUboundIndex = iUboundIndex - 1
            uaTempTokens(iUboundIndex).sToken = sToken
            uaTempTokens(iUboundIndex).sTokenType = sTokenType
            WriteDebugToFile(GetLangString(57) & " " & sToken, False)
            WriteDebugToFile(GetLangString(58) & " " & GetNameOfTokenType(sTokenType), False)
            ' ReDim Preserve gives the local variable a new, larger array, so the field keeps its
            ' old length unless the result is assigned back.
            If bIsFirstArgument Then
                If bFromCondition Then
                    muaConTokenFunctions(iIndex).uaArgument1Tokens = CType(VB6.CopyArray(uaTempTokens), ExpTokenDetails())
                Else
                    muaExpTokenFunctions(iIndex).uaArgument1Tokens = CType(VB6.CopyArray(uaTempTokens), ExpTokenDetails())
                End If
            Else
                If bFromCondition Then
                    muaConTokenFunctions(iIndex).uaArgument2Tokens = CType(VB6.CopyArray(uaTempTokens), ExpTokenDetails())
                Else
                    muaExpTokenFunctions(iIndex).uaArgument2Tokens = CType(VB6.CopyArray(uaTempTokens), ExpTokenDetails())
                End If
            End If
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Does the same as AddToExpTokensArray but for muaConditionTokens, with its own debug message
    ''' strings.
    ''' </summary>
    Private Sub AddToConTokensArray(ByVal sToken As String, ByVal sTokenType As String)
        Dim iUboundIndex As Short
        Try

            iUboundIndex = UBound(muaConditionTokens) + 1
            ReDim Preserve muaConditionTokens(iUboundIndex)
            iUboundIndex = iUboundIndex - 1
            muaConditionTokens(iUboundIndex).sToken = sToken
            muaConditionTokens(iUboundIndex).sTokenType = sTokenType
            WriteDebugToFile(GetLangString(59) & " " & sToken, False)
            WriteDebugToFile(GetLangString(60) & " " & GetNameOfTokenType(sTokenType), False)
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed name passes three checks in order: the character-set
    ''' checks, at least one configured variable rule (or there are no rules at all), and the
    ''' reserved-word test. The name is logged with the reason for the first check it fails.
    ''' </summary>
    Private Function IsValidVariable(ByVal sVariable As String) As Boolean
        Dim iLoopCount As Short
        Dim iFirstSpecialChar As Short
        Dim iLenOpeningChar As Short
        Dim iLenClosingChar As Short
        Dim iLenVariableName As Short
        Dim bValidStartChar As Boolean
        Dim sOpeningVariableChar As String
        Dim sClosingVariableChar As String
        Dim iIndex As Short
        Dim sChar As String
        Dim sPrefix As String 'this holds the prefix (characters before the opening operator)
        Dim iLenPrefix As Short
        Dim sMessage As String

        Try


            sVariable = Trim(sVariable)
            If sVariable = "" Then
                sMessage = GetLangString(61) 'If this message appears then the variable was not formed according to XML instructions
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            End If

            iLenVariableName = Len(sVariable)

            ' Every character must belong to msCharSetVariableName. The first character gets an
            ' extra check, and the loop also notes whether any character lies outside
            ' msSpecialChars.
            For iLoopCount = 1 To iLenVariableName
                sChar = Mid(sVariable, iLoopCount, 1)
                iFirstSpecialChar = InStr(1, msCharSetVariableName, sChar, CompareMethod.Text)
                If iFirstSpecialChar <= 0 Then
                    sMessage = GetLangString(32) & " " & sChar & " " & GetLangString(63) & " " & sVariable
                    WriteErrorToLogFile(sMessage, True)
                    Exit Function
                End If
                If iLoopCount = 1 Then
                    If InStr(msSpecialChars, sChar, CompareMethod.Text) > 0 Then 'check start character
                        ' A special character may start the name only if it is also an opening
                        ' variable character and the name has more than one character. A lone
                        ' opening character is therefore rejected.
                        If InStr(msOpeningVarNameChars, sChar, CompareMethod.Text) <= 0 Or iLenVariableName = 1 Then
                            sMessage = GetLangString(32) & " " & sChar & " " & GetLangString(125) & " " & GetLangString(63) & " " & sVariable
                            WriteErrorToLogFile(sMessage, True)
                            Exit Function
                        End If
                    End If
                End If
                ' At this point bValidStartChar means that some ordinary (non-special) character
                ' was seen, so a name made only of special characters fails the test below.
                If InStr(msSpecialChars, sChar, CompareMethod.Text) <= 0 Then
                    bValidStartChar = True
                End If
            Next
            If Not bValidStartChar Then
                sMessage = GetLangString(64) & " " & sVariable & " " & GetLangString(126) 'Start character not valid
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            End If

            ' The flag is reused to mean that some variable rule matched.
            bValidStartChar = False
            If miVariableRulesCount > 0 Then
                For iIndex = 0 To miVariableRulesCount - 1
                    sOpeningVariableChar = msaVarNameOpeningChars(muaVariableRules(iIndex).iOpeningChar)
                    sPrefix = muaVariableRules(iIndex).sPrefix
                    ' Closing index 1 is mapped to "]" directly, and any other index is looked up
                    ' in msaVarNameOpeningChars.
                    If muaVariableRules(iIndex).iClosingChar = 1 Then
                        sClosingVariableChar = "]"
                    Else
                        sClosingVariableChar = msaVarNameOpeningChars(muaVariableRules(iIndex).iClosingChar)
                    End If
                    iLenPrefix = Len(sPrefix)
                    iLenOpeningChar = Len(sOpeningVariableChar)
                    iLenClosingChar = Len(sClosingVariableChar)
                    ' Example rule: opening "[", prefix "A", closing "]". "[Abc]" starts with "[",
                    ' has "A" at position 2 and ends with "]", and its length 5 exceeds 1+1+1, so
                    ' at least one name character lies between them. "[A]" fails the length test.
                    If sOpeningVariableChar = Left(sVariable, iLenOpeningChar) And
                       sPrefix = Mid(sVariable, iLenOpeningChar + 1, iLenPrefix) And
                       sClosingVariableChar = Right(sVariable, iLenClosingChar) Then 'Check prefix characters between the opening variable characters and the beloning variable name
                        If iLenVariableName > iLenOpeningChar + iLenPrefix + iLenClosingChar Then '   variable [] after prefix not allowed
                            ' The opening string must not appear again after its first occurrence.
                            ' A zero-length opening is accepted directly, because searching for it
                            ' would otherwise always report a position.
                            If InStr(iLenOpeningChar + 1, sVariable, sOpeningVariableChar, CompareMethod.Text) <= 0 Or iLenOpeningChar = 0 Then
                                ' The first occurrence of the closing string must be its final
                                ' position. In "[Abc]" that is 5-1+1=5, so a closing character
                                ' inside the name fails.
                                If InStr(sVariable, sClosingVariableChar, CompareMethod.Text) = iLenVariableName - iLenClosingChar + 1 Or iLenClosingChar = 0 Then
                                    bValidStartChar = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' With no rules configured, any name that passed the character checks is accepted.
                bValidStartChar = True
            End If
            If Not bValidStartChar Then
                sMessage = GetLangString(64) & " " & sVariable & " " & GetLangString(126) 'Start character not valid
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            End If

            ' This runs last, so a reserved word is rejected even when it matches a rule.
            If IsReservedWord(sVariable) Then
                sMessage = GetLangString(64) & " " & sVariable & " " & GetLangString(65) 'Is a reserved word and can't be used as variable name
                WriteErrorToLogFile(sMessage, True)
                Exit Function
            End If
            IsValidVariable = True
            Exit Function
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try


    End Function


    '******************************************************************************************************************************
    '    Function      : IsFunctionAtStartOfString     
    '    Date          : 8 Jan 2004
    '    Description   : This function checks if a string starts with a an ExpSol function - MIN(,MAX( and ROUND(. If the beginning
    '                    of a string is a function the text of the function up to its closing parenthesis is passed back
    '
    '    Parameters    :   sExpression IP. The string that must be evaluated
    '                     (i)bFunctionEnd OP TRUE when the closing parenthesis of the function was found - e.g. for
    '                                    MAX(10.2,MAX(15,MIN(1,12))) the outer closing parenthesis
    '                     (i)sFunction OP contains the function text up to and including its closing parenthesis
    '    Returns       :   TRUE - the string starts with one of the defined functions.
    '
    '    Change History:
    '    Date        Reason
    '******************************************************************************************************************************
    Private Function IsFunctionAtStartOfString(ByVal sExpression As String, ByRef bFunctionEnd As Boolean, ByRef sFunction As String) As Boolean
        Dim Lcount As Short
        Dim iParantOpenings As Short
        Dim iParantClosings As Short
        Dim iLenExpr As Short
        Dim sChar As String
        Dim iLenFunStart As Short
        Try


            ' When no function matches, sFunction keeps whatever value the caller passed in,
            ' because only a match assigns it.
            IsFunctionAtStartOfString = False
            bFunctionEnd = False

            'find which function
            If Mid(sExpression, 1, Len(ms_MIN_SYNTAX)) = ms_MIN_SYNTAX Then
                iLenFunStart = Len(ms_MIN_SYNTAX)
                sFunction = ms_MIN_SYNTAX
                IsFunctionAtStartOfString = True
            ElseIf Mid(sExpression, 1, Len(ms_MAX_SYNTAX)) = ms_MAX_SYNTAX Then
                iLenFunStart = Len(ms_MAX_SYNTAX)
                sFunction = ms_MAX_SYNTAX
                IsFunctionAtStartOfString = True
            ElseIf Mid(sExpression, 1, Len(ms_ROUND_SYNTAX)) = ms_ROUND_SYNTAX Then
                iLenFunStart = Len(ms_ROUND_SYNTAX)
                sFunction = ms_ROUND_SYNTAX
                IsFunctionAtStartOfString = True
            End If

            If IsFunctionAtStartOfString Then
                'check if number of parant open and close matches
                iLenExpr = Len(sExpression)
                ' The count starts at 1 because the scan begins after the matched function text,
                ' which per the header ends with the function's own opening parenthesis.
                iParantOpenings = 1
                iParantClosings = 0

                ' Example: "MAX(15,MIN(1,12))+3" with "MAX(" matched. The "(" after MIN raises the
                ' openings to 2, and the two ")" bring the closings to 2. The loop then stops with
                ' sFunction "MAX(15,MIN(1,12))" and the trailing "+3" unread.
                For Lcount = iLenFunStart + 1 To iLenExpr
                    sChar = Mid(sExpression, Lcount, 1)
                    If sChar = "(" Then
                        iParantOpenings = iParantOpenings + 1
                    ElseIf sChar = ")" Then
                        iParantClosings = iParantClosings + 1
                    End If
                    sFunction = sFunction & sChar
                    ' If the parentheses never balance, the function still returns True,
                    ' bFunctionEnd stays False, and sFunction holds the function text followed by
                    ' the whole rest of the string.
                    If iParantClosings = iParantOpenings Then
                        bFunctionEnd = True
                        Exit For
                    End If
                Next
            End If
            Exit Function
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function

End Class
