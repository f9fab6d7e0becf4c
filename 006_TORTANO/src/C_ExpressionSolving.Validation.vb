' Checks whether an expression or a condition is well formed by scanning it one character at a
' time and splitting it into brackets, numbers, names, function calls and operators.
' IsValidExpression fills muaExpressionTokens and muaExpTokenFunctions, and IsValidCondition fills
' muaConditionTokens and muaConTokenFunctions. Both methods clear those member arrays before
' scanning, so each call replaces the previous result. Both call GetArgumentSeparator before
' tokenizing, then check the order of the tokens and, if a function appeared, its arguments. Any
' failure is logged with WriteErrorToLogFile and ends the method, which then returns False.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class C_ExpressionSolving

    '/* All variables and functions related to Expression validation */
#Region " variables and functions related to Expression validation "

    ''' <summary>
    ''' Chooses the character that separates function arguments. The configured
    ''' msFunctionArgumentSeparator is kept only if, after trimming, it is exactly one character,
    ''' differs from the decimal symbol, and does not appear in the variable-name character set. The
    ''' flag is set True only when all three checks pass. Otherwise a default is chosen: ";" when
    ''' the decimal symbol is "," and "," in every other case. For example, a configured "." with
    ''' decimal symbol "." falls back to ",".
    ''' </summary>
    Private Sub GetArgumentSeparator()

        Try
            Dim lnPos As Short
            Dim lbSeparatorSamePresentCharSet As Boolean

            ' The separator is trimmed and written back, so a padded value such as " ; " is stored
            ' as ";" before it is tested.
            msFunctionArgumentSeparator = Trim(msFunctionArgumentSeparator)

            lbSeparatorSamePresentCharSet = False

            If msFunctionArgumentSeparator <> "" And Len(msFunctionArgumentSeparator) = 1 Then

                If ExpSolGlobal.gsDecimalSymbol <> msFunctionArgumentSeparator Then

                    lnPos = InStr(1, msCharSetVariableName, msFunctionArgumentSeparator)

                    If lnPos <= 0 Then lbSeparatorSamePresentCharSet = True

                End If

            End If

            If Not lbSeparatorSamePresentCharSet Then

                If ExpSolGlobal.gsDecimalSymbol = "," Then
                    msFunctionArgumentSeparator = ";"
                Else
                    msFunctionArgumentSeparator = ","
                End If

            End If

        Catch ex As Exception

            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the whole expression passes the character-set, bracket, token-order
    ''' and function checks. Every early Exit Function returns the default False, and so does the
    ''' Catch path after the exception handler runs. An optional "name=" prefix is checked as a
    ''' variable and removed before the right-hand side is validated.
    ''' </summary>
    Public Function IsValidExpression(ByVal sExpression As String) As Boolean
        Try
            Dim lnLeftBracketToken As Short, lnRightBracketToken As Short
            Dim lnLoop As Short, lsCharacter As String
            Dim lnPos As Short, lnExpLength As Short
            Dim sErrorText As String, sDebugMsg As String
            Dim lbIsNumericCharacterSet As Boolean
            Dim lsPreviousToken As String
            Dim lsValueEntered As Boolean
            Dim lbIsFunctionAtStartOfString As Boolean
            Dim lsFunctionName As String
            Dim lbFunctionExists As Boolean
            Dim lnFunctionNameLength As Short
            Dim lbValidExp As Boolean
            Dim sMessage As String
            Dim sTempExpression As String


            ' Clears any error message left over from an earlier call.
            msExpressionErrorMessage = ""
            lsFunctionName = ""
            sExpression = Trim(sExpression)

            'Write out the expression
            sDebugMsg = New String("-", 80) & vbCrLf
            sDebugMsg = sDebugMsg & ExpSolGlobal.GetLangString(111) + vbCrLf
            sDebugMsg = sDebugMsg & ExpSolGlobal.GetLangString(23) + " " & sExpression

            WriteDebugToFile(sDebugMsg, False)

            If Not mbValidDecimalSymbol Then

                sErrorText = ExpSolGlobal.GetLangString(24)
                WriteErrorToLogFile(sErrorText, True)

                Exit Function

            End If

            ' Only the first "=" splits the text. For "X=A+B", the part "X" is checked with
            ' IsValidVariable and "A+B" becomes the expression; any later "=" stays in the
            ' right-hand side and fails the character-set check unless that set allows it.
            lnPos = InStr(1, sExpression, "=")

            sTempExpression = ""

            If lnPos > 0 Then

                sTempExpression = Left$(sExpression, lnPos - 1)

                If Not IsValidVariable(sTempExpression) Then

                    sErrorText = ExpSolGlobal.GetLangString(112)

                    WriteErrorToLogFile(sErrorText, True)

                    Exit Function

                End If

                sExpression = Mid$(sExpression, lnPos + 1)

                sDebugMsg = ExpSolGlobal.GetLangString(25) & " " & sExpression

                WriteDebugToFile(sDebugMsg, False)

            End If

            ' Catches both an empty input and an input such as "X=" whose right-hand side is
            ' empty.
            If sExpression = "" Then

                sErrorText = ExpSolGlobal.GetLangString(26)

                WriteErrorToLogFile(sErrorText, True)

                Exit Function

            End If

            sMessage = ExpSolGlobal.GetLangString(27) & sExpression

            RaiseEvent ShowProcessingStatus(sMessage)

            sExpression = RemoveExtraWhiteSpaces(sExpression)

            ' This loop runs only when blanks are not allowed. It walks from one blank to the
            ' next, and each pass cuts the working copy just after the blank it found.
            lnPos = 1
            sTempExpression = sExpression

            If Not mbAllowBlankSpaces Then

                While True

                    lnPos = InStr(sTempExpression, " ")

                    If lnPos <= 0 Then Exit While

                    ' A blank is rejected when both of its neighbours are name characters or the
                    ' decimal symbol, because removing it would silently join two operands. For
                    ' example, in "AB CD" the neighbours "B" and "C" would merge into "ABCD" if
                    ' both belong to the name set, so the error reports "B". A blank next to an
                    ' operator or a bracket passes and is stripped below.
                    If InStr(msCharSetVariableName & gsDecimalSymbol, Mid$(sTempExpression, lnPos - 1, 1)) > 0 And _
                        InStr(msCharSetVariableName & gsDecimalSymbol, Mid$(sTempExpression, lnPos + 1, 1)) > 0 Then

                        sErrorText = ExpSolGlobal.GetLangString(124) & " " & Mid$(sTempExpression, lnPos - 1, 1)
                        WriteErrorToLogFile(sErrorText, True)

                        Exit Function

                    End If

                    lnPos = lnPos + 1
                    sTempExpression = Mid$(sTempExpression, lnPos)

                End While

                ' After the check, all blanks are removed so that the scan below never sees them
                ' when blanks are not allowed.
                sExpression = RemoveAllWhiteSpaces(sExpression)

                sDebugMsg = ExpSolGlobal.GetLangString(28) & " " & sExpression

                WriteDebugToFile(sDebugMsg, False)

            End If

            'CHANGE IT TO UPPERCASE
            sExpression = UCase$(sExpression)

            sDebugMsg = ExpSolGlobal.GetLangString(30) & " " & sExpression

            WriteDebugToFile(sDebugMsg, False)


            'INITIALIZE GLOBAL VARIABLES
            lnLeftBracketToken = 0
            lnRightBracketToken = 0
            mbFunctionFoundInExpression = False
            mbErrorOccured = False

            ' Resizing to a single slot discards the tokens and function entries of any earlier
            ' validation. The argument token arrays of slot 0 are sized as well, so they exist
            ' before the Add helpers use them.
            ReDim muaExpressionTokens(0)

            ReDim muaExpTokenFunctions(0)
            ReDim muaExpTokenFunctions(0).uaArgument1Tokens(0)
            ReDim muaExpTokenFunctions(0).uaArgument2Tokens(0)

            ' The separator must be settled before the function checks run, because those checks
            ' split arguments on msFunctionArgumentSeparator.
            GetArgumentSeparator()

            sDebugMsg = ExpSolGlobal.GetLangString(31) & " " & Me.msFunctionArgumentSeparator

            WriteDebugToFile(sDebugMsg, False)

            lnExpLength = Len(sExpression)

            lsPreviousToken = ""

            ' lsPreviousToken holds the token being built. Digits, the decimal symbol and name
            ' characters extend it. Brackets, operators and function names first flush it through
            ' CompletePrevTokenIsValidExpression and then add their own entry to the token array.
            For lnLoop = 1 To lnExpLength

                lsCharacter = Mid$(sExpression, lnLoop, 1)

                'CHECK WHETHER THE CHARACTER ENTERED IN THE EXPRESSION BELONGS TO THE CHARACTER SET

                lnPos = InStr(1, msExpressionCharSet, lsCharacter)

                If lnPos <= 0 Then

                    sErrorText = ExpSolGlobal.GetLangString(32) & lsCharacter & " " & ExpSolGlobal.GetLangString(33)

                    WriteErrorToLogFile(sErrorText, True)

                    Exit Function

                End If

                ' A one-character expression is both the first and the last character, so it must
                ' pass both the first-character set and the last-character set.
                If lnLoop = 1 Then

                    lnPos = InStr(1, msFirstCharSetExp, lsCharacter)

                    If lnPos <= 0 Then

                        sErrorText = ExpSolGlobal.GetLangString(34) & " " & lsCharacter & " " & ExpSolGlobal.GetLangString(35)

                        WriteErrorToLogFile(sErrorText, True)

                        Exit Function

                    End If

                End If

                If lnLoop = lnExpLength Then

                    lnPos = InStr(1, msLastCharSetExp, lsCharacter)

                    If lnPos <= 0 Then

                        sErrorText = ExpSolGlobal.GetLangString(36) & " " & lsCharacter & " " & ExpSolGlobal.GetLangString(35)

                        WriteErrorToLogFile(sErrorText, True)

                        Exit Function

                    End If

                End If

                Select Case lsCharacter
                    Case "(" 'RUN ON LEFT BRACKET CONDITION

                        lsPreviousToken = lsPreviousToken.Trim

                        ' The pending number or name is validated and stored before the bracket is
                        ' counted, so the tokens keep their order in the text.
                        If Not CompletePrevTokenIsValidExpression(lsPreviousToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lnLeftBracketToken = lnLeftBracketToken + 1
                        lsPreviousToken = lsCharacter
                        AddToExpTokensArray(lsPreviousToken, lsCharacter)

                    Case ")" 'RUN ON RIGHT BRACKET CONDITION
                        lsPreviousToken = lsPreviousToken.Trim

                        If Not CompletePrevTokenIsValidExpression(lsPreviousToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lnRightBracketToken = lnRightBracketToken + 1
                        lsPreviousToken = lsCharacter
                        AddToExpTokensArray(lsPreviousToken, lsCharacter)

                    ' A digit extends a name that is already in progress, so "A1" stays one token.
                    ' Otherwise the digit starts or extends a number.
                    Case "0" To "9" 'RUN ON NUMERIC CHARACTER
                        If lsValueEntered Then
                            lsPreviousToken = lsPreviousToken & lsCharacter
                        Else
                            If Not lbIsNumericCharacterSet Then
                                lbIsNumericCharacterSet = True
                                lsPreviousToken = lsCharacter
                            Else
                                lsPreviousToken = lsPreviousToken & lsCharacter
                            End If
                        End If

                    ' This branch is reached only after the digit range has been tried. A decimal
                    ' symbol that starts a number gets a leading zero, so ".5" is stored as "0.5"
                    ' when the decimal symbol is ".".
                    Case gsDecimalSymbol
                        If Not lbIsNumericCharacterSet Then
                            lbIsNumericCharacterSet = True
                            lsPreviousToken = "0" & lsCharacter
                        Else
                            lsPreviousToken = lsPreviousToken & lsCharacter
                        End If

                    ' All five operators, including "-", are stored as math-operator tokens.
                    ' Whether an operator may stand in a given place is decided later by
                    ' IsValidSequenceOfTokensInExp.
                    Case "-", "+", "^", "*", "/"
                        lsPreviousToken = lsPreviousToken.Trim

                        If Not CompletePrevTokenIsValidExpression(lsPreviousToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lsPreviousToken = lsCharacter
                        AddToExpTokensArray(lsPreviousToken, ms_MATHOPERATOR)

                    Case Else
                        ' A blank that AllowBlankSpaces lets through belongs to a name only after
                        ' the name has begun: before a name or a number it starts none.
                        If lsCharacter = " " And Not lsValueEntered Then
                        ElseIf InStr(msCharSetVariableName, lsCharacter) > 0 Then
                            ' Only the first character of a name triggers a function lookup; the
                            ' later characters of the same name are appended in the Else branch
                            ' below.
                            If Not lsValueEntered Then

                                lbIsFunctionAtStartOfString = False

                                sTempExpression = Mid$(sExpression, lnLoop)

                                ' The remaining text is passed in parentheses, so the lookup works
                                ' on a copy. The lookup reports whether a function name starts
                                ' here, whether its call is complete, and the matched name.
                                lbIsFunctionAtStartOfString = IsFunctionAtStartOfString((sTempExpression), lbFunctionExists, lsFunctionName)

                                If lbIsFunctionAtStartOfString Then
                                    ' The text starts with a known function (MIN, MAX or ROUND) whose
                                    ' brackets never close; the message names that function.
                                    If Not lbFunctionExists Then
                                        ' Left$ up to the first "(" puts the function name and its
                                        ' bracket into the message, for example "MAX(". If the
                                        ' text has no "(", the fragment is empty.
                                        sErrorText = ExpSolGlobal.GetLangString(37) + Left$(sTempExpression, InStr(sTempExpression, "(")) + " " + ExpSolGlobal.GetLangString(38)
                                        WriteErrorToLogFile(sErrorText, True)
                                        Exit Function
                                    End If

                                    lsPreviousToken = lsPreviousToken.Trim

                                    If Not CompletePrevTokenIsValidExpression(lsPreviousToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function

                                    ' The function name goes into the main token stream as an "F"
                                    ' token and also gets its own entry, which
                                    ' IsValidFunctionsInExp uses later.
                                    AddToExpTokensArray(lsFunctionName, "F")

                                    AddToExpTokenFunctionArray(lsFunctionName)

                                    lnFunctionNameLength = Len(lsFunctionName)
                                    ' Changing the For variable skips the rest of the name. For
                                    ' "MAX(" starting at position 3, lnLoop becomes 3+3-1=5, and
                                    ' Next moves to 6, the "(".
                                    lnLoop = lnLoop + lnFunctionNameLength - 1
                                Else
                                    lsValueEntered = True
                                    lsPreviousToken = lsCharacter
                                End If
                            Else
                                lsPreviousToken = lsPreviousToken & lsCharacter
                            End If
                        Else
                            ' A character can reach this point only when it is in the expression
                            ' character set but is not a bracket, digit, decimal symbol, operator
                            ' or name character.
                            sErrorText = lsCharacter & " " & ExpSolGlobal.GetLangString(67)

                            WriteErrorToLogFile(sErrorText, True)

                            Exit Function

                        End If
                End Select

                ' This is checked after every character, so a closing bracket with no opener
                ' before it fails at once. For example, ")A(" fails at the first character even
                ' though the counts would balance at the end.
                If lnLeftBracketToken < lnRightBracketToken Then

                    sErrorText = ExpSolGlobal.GetLangString(39)

                    WriteErrorToLogFile(sErrorText, True)

                    Exit Function

                End If
            Next

            ' The last token has no delimiter after it, so it is flushed and validated here.
            If Not CompletePrevTokenIsValidExpression(lsPreviousToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function

            ' More "(" than ")" at the end means at least one bracket was never closed.
            If lnLeftBracketToken > lnRightBracketToken Then
                sErrorText = ExpSolGlobal.GetLangString(40)
                WriteErrorToLogFile(sErrorText, True)
                Exit Function
            End If

            lbValidExp = True
            ' The bracket counts only show balance. This pass checks whether each token may follow
            ' the one before it across the whole array.
            lbValidExp = IsValidSequenceOfTokensInExp(muaExpressionTokens)

            If Not lbValidExp Then

                RaiseEvent ShowProcessingStatus("")

                Exit Function
            End If

            ' Function arguments are checked only when a function token was recorded; False
            ' selects the expression arrays, not the condition ones.
            If lbValidExp And mbFunctionFoundInExpression Then

                lbValidExp = IsValidFunctionsInExp(False)

            End If

            If lbValidExp Then
                sDebugMsg = ExpSolGlobal.GetLangString(41)
                WriteDebugToFile(sDebugMsg, Not mbDoNotCloseDebugFile)
            Else
                sDebugMsg = ExpSolGlobal.GetLangString(42)
            End If

            RaiseEvent ShowProcessingStatus("")

            IsValidExpression = lbValidExp

        Catch ex As Exception

            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Validates a condition in the same way as IsValidExpression, with four differences. An empty
    ''' condition counts as valid. There is no "name=" split. The relational operators &lt;, &gt;
    ''' and = become their own tokens. Blanks are kept and stored as " " tokens instead of being
    ''' removed. The result is True only when every check passes; early exits and the Catch path
    ''' return False.
    ''' </summary>
    Public Function IsValidCondition(ByVal sCondition As String) As Boolean
        Try
            Dim lbIsFunctionAtStartOfString As Boolean
            Dim lnPos As Short, lnLoop As Short, lsCharacter As String, lnExpLength As Short
            Dim lnLeftBracketToken As Short, lnRightBracketToken As Short
            Dim sErrorText As String, sDebugMsg As String
            Dim lsCurrentToken As String
            Dim lbIsNumericCharacterSet As Boolean
            Dim lsValueEntered As Boolean
            Dim lbFunctionExists As Boolean
            Dim lsFunctionName As String, lnFunctionNameLength As Short
            Dim sMessage As String
            Dim sTempExpression As String
            Dim lbValidCon As Boolean

            msExpressionErrorMessage = ""
            lsFunctionName = ""
            sCondition = Trim(sCondition)

            'Write out the condition
            sDebugMsg = New String("-", 80) & vbCrLf
            sDebugMsg = sDebugMsg & ExpSolGlobal.GetLangString(113) + vbCrLf
            sDebugMsg = sDebugMsg & ExpSolGlobal.GetLangString(43) + " " & sCondition

            WriteDebugToFile(sDebugMsg, False)

            If Not mbValidDecimalSymbol Then

                sErrorText = ExpSolGlobal.GetLangString(24)
                WriteErrorToLogFile(sErrorText, True)

                Exit Function

            End If

            ' Unlike an expression, a blank condition is accepted and returns True without any
            ' tokenizing.
            If sCondition = "" Then

                IsValidCondition = True

                Exit Function

            End If

            sMessage = ExpSolGlobal.GetLangString(44) & sCondition

            RaiseEvent ShowProcessingStatus(sMessage)

            ' Runs of blanks are collapsed here but never removed, because in a condition a blank
            ' is a token in its own right (see the " " case below).
            sCondition = RemoveExtraWhiteSpaces(sCondition)

            sDebugMsg = ExpSolGlobal.GetLangString(45) & " " & sCondition

            WriteDebugToFile(sDebugMsg, False)


            'CHANGE IT TO UPPERCASE
            sCondition = UCase$(sCondition)

            sDebugMsg = ExpSolGlobal.GetLangString(47) & " " & sCondition

            WriteDebugToFile(sDebugMsg, False)


            'INITIALIZE GLOBAL VARIABLES
            mbFunctionFoundInCondition = False

            ' The condition arrays are cleared just as the expression arrays are, so results from
            ' an earlier condition do not carry over.
            ReDim muaConditionTokens(0)

            ReDim muaConTokenFunctions(0)
            ReDim muaConTokenFunctions(0).uaArgument1Tokens(0)
            ReDim muaConTokenFunctions(0).uaArgument2Tokens(0)

            lnLeftBracketToken = 0
            lnRightBracketToken = 0

            GetArgumentSeparator()

            sDebugMsg = ExpSolGlobal.GetLangString(31) & " " & Me.msFunctionArgumentSeparator

            WriteDebugToFile(sDebugMsg, False)


            lnExpLength = Len(sCondition)
            lsCurrentToken = ""
            ' Here the token being built is passed to CompletePrevTokenIsValidCondtion without
            ' trimming, unlike in IsValidExpression.
            For lnLoop = 1 To lnExpLength
                lsCharacter = Mid(sCondition, lnLoop, 1)

                'CHECK WHETHER THE CHARACTER ENTERED IN THE CONDITION BELONGS TO THE CHARACTER SET

                lnPos = InStr(1, msConditionCharSet, lsCharacter)

                If lnPos <= 0 Then

                    sErrorText = ExpSolGlobal.GetLangString(32) & lsCharacter & " " & ExpSolGlobal.GetLangString(48)

                    WriteErrorToLogFile(sErrorText, True)

                    Exit Function

                End If

                If lnLoop = 1 Then

                    lnPos = InStr(1, msFirstCharSetExp, lsCharacter)

                    If lnPos <= 0 Then

                        sErrorText = ExpSolGlobal.GetLangString(34) & " " & lsCharacter & " " & ExpSolGlobal.GetLangString(49)

                        WriteErrorToLogFile(sErrorText, True)

                        Exit Function

                    End If

                End If

                If lnLoop = lnExpLength Then

                    lnPos = InStr(1, msLastCharSetExp, lsCharacter)

                    If lnPos <= 0 Then

                        sErrorText = ExpSolGlobal.GetLangString(36) & " " & lsCharacter & " " & ExpSolGlobal.GetLangString(49)

                        WriteErrorToLogFile(sErrorText, True)

                        Exit Function

                    End If

                End If

                Select Case lsCharacter
                    Case "("
                        'RUN ON LEFT BRACKET CONDITION
                        If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lnLeftBracketToken = lnLeftBracketToken + 1
                        lsCurrentToken = lsCharacter
                        AddToConTokensArray(lsCurrentToken, lsCharacter)
                    Case ")"
                        'RUN ON RIGHT BRACKET CONDITION
                        If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lnRightBracketToken = lnRightBracketToken + 1
                        lsCurrentToken = lsCharacter
                        AddToConTokensArray(lsCurrentToken, lsCharacter)
                    ' This follows the same digit rule as in expressions: digits extend a name in
                    ' progress, otherwise they start or extend a number.
                    Case "0" To "9"
                        'RUN ON NUMERIC CHARACTER
                        If (lsValueEntered) Then
                            lsCurrentToken = lsCurrentToken & lsCharacter
                        ElseIf Not lbIsNumericCharacterSet Then
                            lbIsNumericCharacterSet = True
                            lsCurrentToken = lsCharacter
                        Else
                            lsCurrentToken = lsCurrentToken & lsCharacter
                        End If
                    ' A leading decimal symbol becomes "0" plus the symbol, as in expressions.
                    Case gsDecimalSymbol
                        If Not lbIsNumericCharacterSet Then
                            lbIsNumericCharacterSet = True
                            lsCurrentToken = "0" & lsCharacter
                        Else
                            lsCurrentToken = lsCurrentToken & lsCharacter
                        End If
                    Case "-", "+", "^", "*", "/"
                        If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lsCurrentToken = lsCharacter
                        AddToConTokensArray(lsCurrentToken, ms_MATHOPERATOR)
                    ' Each relational character becomes its own token, so "<=" is stored as "<"
                    ' followed by "="; IsValidSequenceOfTokensInCon decides whether that pair is
                    ' allowed.
                    Case "<", ">", "="
                        If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lsCurrentToken = lsCharacter
                        AddToConTokensArray(lsCurrentToken, ms_RELATIONOPERATOR)
                    ' A blank ends the pending token and is recorded as a token of type " ".
                    Case " "
                        If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                        lsCurrentToken = lsCharacter
                        AddToConTokensArray(lsCurrentToken, " ")
                    Case Else
                        If InStr(msCharSetVariableName, lsCharacter) > 0 Then
                            If Not lsValueEntered Then
                                lbIsFunctionAtStartOfString = False

                                sTempExpression = Mid$(sCondition, lnLoop)

                                ' The function lookup works as in IsValidExpression, with the same
                                ' error for a function whose brackets never close.
                                lbIsFunctionAtStartOfString = IsFunctionAtStartOfString((sTempExpression), lbFunctionExists, lsFunctionName)

                                If lbIsFunctionAtStartOfString Then
                                    If Not lbFunctionExists Then
                                        sErrorText = ExpSolGlobal.GetLangString(37) + Left$(sTempExpression, InStr(sTempExpression, "(")) + " " + ExpSolGlobal.GetLangString(38)
                                        WriteErrorToLogFile(sErrorText, True)
                                        Exit Function
                                    End If

                                    If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function
                                    AddToConTokensArray(lsFunctionName, "F")

                                    AddToConTokenFunctionArray(lsFunctionName)

                                    lnFunctionNameLength = Len(lsFunctionName)
                                    ' This skips the rest of the function name, using the same
                                    ' arithmetic as in IsValidExpression.
                                    lnLoop = lnLoop + lnFunctionNameLength - 1
                                Else
                                    lsValueEntered = True
                                    lsCurrentToken = lsCharacter
                                End If
                            Else
                                lsCurrentToken = lsCurrentToken & lsCharacter
                            End If
                        Else
                            ' This error uses a different message entry (69) from the expression
                            ' scan (67), although the character test is the same.
                            sErrorText = lsCharacter & " " & ExpSolGlobal.GetLangString(69)

                            WriteErrorToLogFile(sErrorText, True)

                            Exit Function

                        End If
                End Select

                ' As in the expression scan, a ")" that comes before its matching "(" fails at
                ' once.
                If lnLeftBracketToken < lnRightBracketToken Then
                    sErrorText = ExpSolGlobal.GetLangString(39)
                    WriteErrorToLogFile(sErrorText, True)
                    Exit Function
                End If
            Next

            ' The last pending token is flushed because nothing follows it to end it.
            If Not CompletePrevTokenIsValidCondtion(lsCurrentToken, lbIsNumericCharacterSet, lsValueEntered) Then Exit Function

            If lnLeftBracketToken > lnRightBracketToken Then
                sErrorText = ExpSolGlobal.GetLangString(40)
                WriteErrorToLogFile(sErrorText, True)
                Exit Function
            End If

            lbValidCon = True
            ' Checks the order of the tokens in the condition array; on failure the status display
            ' is cleared before the method returns False.
            lbValidCon = IsValidSequenceOfTokensInCon(muaConditionTokens)

            If Not lbValidCon Then

                RaiseEvent ShowProcessingStatus("")

                Exit Function
            End If

            If lbValidCon And mbFunctionFoundInCondition Then

                ' True makes IsValidFunctionsInExp work on the condition's function entries.
                lbValidCon = IsValidFunctionsInExp(True)

            End If

            If lbValidCon Then
                sDebugMsg = ExpSolGlobal.GetLangString(50)
                WriteDebugToFile(sDebugMsg, Not mbDoNotCloseDebugFile)
            Else
                sDebugMsg = ExpSolGlobal.GetLangString(51)
            End If

            RaiseEvent ShowProcessingStatus("")

            IsValidCondition = lbValidCon

        Catch ex As Exception

            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try

    End Function

#End Region


End Class
