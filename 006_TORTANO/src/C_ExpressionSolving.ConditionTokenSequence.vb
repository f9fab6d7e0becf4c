' Checks the syntax of a tokenized condition before it is solved. IsValidSequenceOfTokensInCon
' walks the token array once and compares each token's type, and sometimes its text, with the
' token before it, the token after it and the token two places on, so that one space token between
' two tokens can be looked past. The first rule broken writes a localized message, prefixed by the
' offending token, through WriteErrorToLogFile, and the walk ends with False. After the walk, the
' condition must also hold a relation operator or a logical operator other than NOT. Option
' Compare Text makes every string comparison here case-insensitive, including Select Case labels
' and the NOT tests.
Option Compare Text
Imports TORTANO.ExpSolGlobal

Partial Public Class C_ExpressionSolving

    ' Token types as the tokenizer stores them (AddTo*TokensArray), and the math operators.
    Private Const TOKEN_SPACE As String = " "
    ''' <summary>
    ''' The type string of an opening parenthesis is the parenthesis character itself.
    ''' </summary>
    Private Const TOKEN_OPEN_PARENTHESES As String = "("
    ''' <summary>
    ''' The literal ")" used in the operand branches compares equal to this type, so both spellings
    ''' mean a closing parenthesis.
    ''' </summary>
    Private Const TOKEN_CLOSE_PARENTHESES As String = ")"
    Private Const TOKEN_NUMBER As String = "N"
    Private Const TOKEN_VARIABLE As String = "V"
    Private Const TOKEN_FUNCTION As String = "F"
    Private Const MATH_OPERATOR_PLUS As String = "+"
    ''' <summary>
    ''' Minus is the only math operator with its own rules, because it may also be the sign of a
    ''' negative number: it may open an expression or follow another operator.
    ''' </summary>
    Private Const MATH_OPERATOR_MINUS As String = "-"
    Private Const MATH_OPERATOR_MULTIPLY As String = "*"
    Private Const MATH_OPERATOR_DIVIDE As String = "/"
    Private Const MATH_OPERATOR_POWER As String = "^"

    ''' <summary>
    ''' Returns True only when every scanned token fits its neighbours and the closing check passes.
    ''' Otherwise it logs one message and returns False. The array is only read here, never changed,
    ''' even though it is passed ByRef.
    ''' </summary>
    Private Function IsValidSequenceOfTokensInCon(ByRef auTokens() As ExpTokenDetails) As Boolean
        Try
            Dim lsStatus, lsTemp As String
            Dim lsTokenTypeBeforeNext As String
            Dim lsTokenBefore As String
            Dim lsTokenTypeNext As String
            Dim lsTokenNext As String
            Dim lsTokenTypeAfterNext As String
            Dim lsTokenAfterNext As String
            Dim lsToken As String
            Dim lsTokenType As String
            Dim lsPair As String
            Dim liTokenNo As Short
            Dim liMaxPos As Short
            Dim lbOneRelationOpFound As Boolean
            Dim lbAtLeastOneOperand As Boolean
            Dim lbValid As Boolean

            lsStatus = ""

            ' The scan stops one short of the array's upper bound, and neighbours are read only up
            ' to liMaxPos, so the element at UBound is never read. Example: UBound 5 gives
            ' liMaxPos 4, and indexes 0 to 4 are checked. Both counters are Short, so an upper
            ' bound past the Short range raises an overflow that ends in the Catch.
            liMaxPos = UBound(auTokens) - 1

            lbOneRelationOpFound = False
            lbAtLeastOneOperand = False
            ' Fewer than three scanned tokens is reported as an empty expression. Example: UBound
            ' 3 gives liMaxPos 2, which is the smallest array that reaches the loop.
            If liMaxPos < 2 Then
                ' Nothing to do --> error message : Empty expression
                lsStatus = GetLangString(121)
                WriteErrorToLogFile(lsStatus, True)
                Return False
            End If

            ' Each pass classifies the current token and checks it against up to three neighbours.
            ' The first failing rule returns at once, so later tokens are never checked.
            For liTokenNo = 0 To liMaxPos
                ' Store a couple of elements for each token
                ' Before the current token
                If (liTokenNo > 0) Then
                    lsTokenTypeBeforeNext = auTokens(liTokenNo - 1).sTokenType
                    lsTokenBefore = auTokens(liTokenNo - 1).sToken
                Else
                    ' Important: Assign empty names to them when liTokenNo = 0
                    ' This will avoid some syntax errors not to be detected on the first token
                    lsTokenTypeBeforeNext = ""
                    lsTokenBefore = ""
                End If

                ' After the current token
                If (liTokenNo < liMaxPos) Then
                    lsTokenTypeNext = auTokens(liTokenNo + 1).sTokenType
                    lsTokenNext = auTokens(liTokenNo + 1).sToken
                Else
                    ' Important: Assign empty names to them when liTokenNo = liMaxPos
                    ' This will avoid some syntax errors not to be detected on the last token
                    lsTokenTypeNext = ""
                    lsTokenNext = ""
                End If

                ' After the following one
                If (liTokenNo < (liMaxPos - 1)) Then
                    ' Reading two places ahead lets a rule look past one space. Example: in "x >
                    ' 3", the ">" token sees the space at +1 and the number at +2.
                    lsTokenTypeAfterNext = auTokens(liTokenNo + 2).sTokenType
                    lsTokenAfterNext = auTokens(liTokenNo + 2).sToken
                Else
                    ' Important: Assign empty names to them when liTokenNo >= liMaxPos - 1
                    lsTokenTypeAfterNext = ""
                    lsTokenAfterNext = ""
                End If

                lsToken = auTokens(liTokenNo).sToken
                lsTokenType = auTokens(liTokenNo).sTokenType

                ' A progress message is raised once per token. It is cleared with an empty string
                ' only on the success path, so after a failure the last message stays.
                lsTemp = GetLangString(68)
                RaiseEvent ShowProcessingStatus(lsTemp)

                '
                ' ==> Note for the check below: if the token is "-" this is left alone, as we are not sure it is not a part of a negative number
                '
                Select Case lsTokenType
                    ' A space must sit between two real tokens: both neighbours must have one of
                    ' the eight listed types. The empty type used past either end is not in the
                    ' list, so a space as the first or last scanned token fails, and so do two
                    ' spaces in a row.
                    Case TOKEN_SPACE
                        If (lsTokenTypeBeforeNext <> TOKEN_OPEN_PARENTHESES) And _
                            (lsTokenTypeBeforeNext <> TOKEN_CLOSE_PARENTHESES) And _
                            (lsTokenTypeBeforeNext <> TOKEN_NUMBER) And _
                            (lsTokenTypeBeforeNext <> TOKEN_VARIABLE) And _
                            (lsTokenTypeBeforeNext <> TOKEN_FUNCTION) And _
                            (lsTokenTypeBeforeNext <> ms_MATHOPERATOR) And _
                            (lsTokenTypeBeforeNext <> ms_RELATIONOPERATOR) And _
                            (lsTokenTypeBeforeNext <> ms_LOGICALOPERATOR) Then

                            ' Problem with the syntax of the expression
                            lsStatus = lsToken & " " & GetLangString(69)
                            WriteErrorToLogFile(lsStatus, True)
                            Return False
                        End If
                        If (lsTokenTypeNext <> TOKEN_OPEN_PARENTHESES) And _
                            (lsTokenTypeNext <> TOKEN_CLOSE_PARENTHESES) And _
                            (lsTokenTypeNext <> TOKEN_NUMBER) And _
                            (lsTokenTypeNext <> TOKEN_VARIABLE) And _
                            (lsTokenTypeNext <> TOKEN_FUNCTION) And _
                            (lsTokenTypeNext <> ms_MATHOPERATOR) And _
                            (lsTokenTypeNext <> ms_RELATIONOPERATOR) And _
                            (lsTokenTypeNext <> ms_LOGICALOPERATOR) Then

                            ' Problem with the syntax of the expression
                            lsStatus = lsToken & " " & GetLangString(69)
                            WriteErrorToLogFile(lsStatus, True)
                            Return False
                        End If
                    ' The flag is set before the checks; this is harmless, because any failure
                    ' below returns before the final check reads it.
                    Case ms_RELATIONOPERATOR
                        lbOneRelationOpFound = True
                        ' Before the operator, an operand, a space or a closing parenthesis is
                        ' fine. Anything else, including the empty type at the start, passes only
                        ' when it forms <>, <= or >= with this token. Example: "<" followed by "="
                        ' gives "<=" and passes, while "=" as the first token gives the pair "="
                        ' and fails.
                        Select Case lsTokenTypeBeforeNext
                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_SPACE, TOKEN_CLOSE_PARENTHESES
                            Case Else
                                ' Only a pair of relation operators is allowed here
                                lsPair = lsTokenBefore & lsToken
                                If lsPair <> "<>" And lsPair <> "<=" And lsPair <> ">=" Then
                                    lsStatus = lsToken & " " & GetLangString(69)
                                    WriteErrorToLogFile(lsStatus, True)
                                    Return False
                                End If
                        End Select

                        ' After the operator, an operand or an opening parenthesis directly after
                        ' is fine, and so is any token whose text is "-", since it may be a sign.
                        ' Otherwise the operator must combine with the following token into <>, <=
                        ' or >=.
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                ' Past one space, the same test uses the token two places on, and
                                ' only a number, variable or function passes outright there.
                                ' Example: "< 5" passes on the number, and "< -2" passes on the
                                ' sign.
                                Select Case lsTokenTypeAfterNext
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION
                                    Case Else
                                        ' A "-" may be the sign of a negative number
                                        If (lsTokenAfterNext = "-") Then
                                            ' Do nothing
                                        Else
                                            lsPair = lsToken & lsTokenAfterNext
                                            If lsPair <> "<>" And lsPair <> "<=" And lsPair <> ">=" Then
                                                ' Problem with the syntax of the expression
                                                lsStatus = lsToken & " " & GetLangString(69)
                                                WriteErrorToLogFile(lsStatus, True)
                                                Return False
                                            End If
                                        End If
                                End Select
                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_OPEN_PARENTHESES
                            Case Else
                                ' A "-" may be the sign of a negative number
                                If (lsTokenNext = "-") Then
                                    ' Do nothing
                                Else
                                    lsPair = lsToken & lsTokenNext
                                    If lsPair <> "<>" And lsPair <> "<=" And lsPair <> ">=" Then
                                        ' Problem with the syntax of the expression
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                    End If
                                End If
                        End Select

                    ' Every logical operator except NOT sets lbAtLeastOneOperand, which can stand
                    ' in for a missing relation operator in the final check.
                    Case ms_LOGICALOPERATOR
                        If (lsToken <> "NOT") Then
                            lbAtLeastOneOperand = True
                        End If
                        ' Before the operator, a space or either parenthesis is fine, but after an
                        ' opening parenthesis only NOT is allowed. Any other type fails, operands
                        ' included, except NOT as the very first token, whose before type is the
                        ' empty string. So "(NOT" and a leading "NOT" pass, while "(AND" and
                        ' "xAND" fail.
                        Select Case lsTokenTypeBeforeNext
                            Case TOKEN_OPEN_PARENTHESES, TOKEN_SPACE, TOKEN_CLOSE_PARENTHESES
                                If lsTokenTypeBeforeNext = TOKEN_OPEN_PARENTHESES And (lsToken <> "NOT") Then
                                    ' Only NOT may follow an opening parenthesis
                                    lsStatus = lsToken & " " & GetLangString(69)
                                    WriteErrorToLogFile(lsStatus, True)
                                    Return False
                                End If
                            Case Else
                                If Not (lsToken = "NOT" And lsTokenTypeBeforeNext = "") Then
                                    ' Only NOT may start the expression
                                    lsStatus = lsToken & " " & GetLangString(69)
                                    WriteErrorToLogFile(lsStatus, True)
                                    Return False
                                End If
                        End Select
                        ' Only a space or an opening parenthesis may follow. The empty type at the
                        ' end fails, so a logical operator can never be the last scanned token.
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE, TOKEN_OPEN_PARENTHESES
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select

                    ' Numbers, variables and functions share the same rules. Allowed before: a
                    ' math or relation operator, an opening parenthesis, a space or the start. An
                    ' operand, a closing parenthesis or a logical operator directly before fails.
                    Case TOKEN_NUMBER
                        Select Case lsTokenTypeBeforeNext
                            Case ms_MATHOPERATOR, TOKEN_OPEN_PARENTHESES
                            Case "" ' The number is the first element of the string
                                ' This is ok
                            Case TOKEN_SPACE ' The space is checked in its own loop
                            Case ms_RELATIONOPERATOR ' The relation operator is checked in its own loop
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                        ' Allowed after: a math or relation operator, a closing parenthesis or the
                        ' end. Past one space, a logical operator is also allowed unless it is
                        ' NOT, so "A AND" passes here while "A NOT" fails. Two operands split by a
                        ' space, as in "3 4", fail.
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                Select Case lsTokenTypeAfterNext
                                    Case ms_LOGICALOPERATOR
                                        ' NOT is a prefix operator, so it cannot follow an
                                        ' operand.
                                        If (lsTokenAfterNext = "NOT") Then
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                                    Case Else
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                            Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                    ' Same neighbour rules as numbers; only the token type decides.
                    Case TOKEN_VARIABLE
                        Select Case lsTokenTypeBeforeNext
                            Case ms_MATHOPERATOR, TOKEN_OPEN_PARENTHESES
                            Case "" ' The variable is the first element of the string
                                ' This is ok
                            Case TOKEN_SPACE ' The space is checked in its own loop
                            Case ms_RELATIONOPERATOR ' The relation operator is checked in its own loop
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                ' As in the number branch, NOT is rejected after a variable and a
                                ' space.
                                Select Case lsTokenTypeAfterNext
                                    Case ms_LOGICALOPERATOR
                                        If (lsTokenAfterNext = "NOT") Then
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                                    Case Else
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                            Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                    ' Same neighbour rules as numbers and variables; only the token types around
                    ' the function token are tested.
                    Case TOKEN_FUNCTION
                        Select Case lsTokenTypeBeforeNext
                            Case ms_MATHOPERATOR, TOKEN_OPEN_PARENTHESES
                            Case "" ' The function is the first element of the string
                                ' This is ok
                            Case TOKEN_SPACE ' The space is checked in its own loop
                            Case ms_RELATIONOPERATOR ' The relation operator is checked in its own loop
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                Select Case lsTokenTypeAfterNext
                                    Case ms_LOGICALOPERATOR
                                        If (lsTokenAfterNext = "NOT") Then
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                                    Case Else
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                            Case ms_MATHOPERATOR, ")", "", ms_RELATIONOPERATOR
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select

                    ' An opening parenthesis may start the expression or follow any operator, a
                    ' space or another opening parenthesis. An operand or a closing parenthesis
                    ' right before it fails, as in "3(" or ")(".
                    Case TOKEN_OPEN_PARENTHESES
                        Select Case lsTokenTypeBeforeNext
                            Case ms_MATHOPERATOR, TOKEN_OPEN_PARENTHESES, "", ms_RELATIONOPERATOR, TOKEN_SPACE, ms_LOGICALOPERATOR
                            Case Else
                                ' Problem with the syntax of the expression
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False

                        End Select

                        ' Inside the parenthesis, either directly or past one space, the first
                        ' token must be an operand, another opening parenthesis, the end of the
                        ' scan, a "-" sign or NOT. A closing parenthesis there fails, so "()" is
                        ' rejected, and so are "(*" and "(=".
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                Select Case lsTokenTypeAfterNext
                                    Case ms_MATHOPERATOR
                                        If lsTokenAfterNext <> "-" Then
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case ms_LOGICALOPERATOR
                                        If lsTokenAfterNext <> "NOT" Then
                                            ' e.g. ( AND ) is not OK
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, "", TOKEN_OPEN_PARENTHESES
                                    Case Else
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select

                            Case ms_MATHOPERATOR
                                If lsTokenNext <> "-" Then
                                    lsStatus = lsToken & " " & GetLangString(69)
                                    WriteErrorToLogFile(lsStatus, True)
                                    Return False
                                End If
                            Case ms_LOGICALOPERATOR
                                If lsTokenNext <> "NOT" Then
                                    ' e.g. (AND) is not OK
                                    lsStatus = lsToken & " " & GetLangString(69)
                                    WriteErrorToLogFile(lsStatus, True)
                                    Return False
                                End If
                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, "", _
                                TOKEN_OPEN_PARENTHESES
                            Case Else
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False

                        End Select

                    ' A closing parenthesis must follow an operand, a space or another closing
                    ' parenthesis. Examples that fail: "+)" and "()".
                    Case TOKEN_CLOSE_PARENTHESES
                        Select Case lsTokenTypeBeforeNext
                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, _
                                 TOKEN_SPACE, TOKEN_CLOSE_PARENTHESES
                            Case Else
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                        ' After it, either directly or past one space, any operator, another
                        ' closing parenthesis or the end is allowed. An operand or an opening
                        ' parenthesis there fails, as in ")3".
                        Select Case lsTokenTypeNext
                            Case TOKEN_SPACE
                                Select Case lsTokenTypeAfterNext
                                    Case ms_MATHOPERATOR, TOKEN_CLOSE_PARENTHESES, "", ms_RELATIONOPERATOR, ms_LOGICALOPERATOR
                                    Case Else
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                            Case ms_MATHOPERATOR, TOKEN_CLOSE_PARENTHESES, "", ms_RELATIONOPERATOR, ms_LOGICALOPERATOR
                            Case Else
                                lsStatus = lsToken & " " & GetLangString(69)
                                WriteErrorToLogFile(lsStatus, True)
                                Return False
                        End Select
                    ' The operator's text picks the rule: +, *, / and ^ need a left operand, while
                    ' - may also stand as a sign.
                    Case ms_MATHOPERATOR
                        ' Since it is a math operator lsToken is definitely different than NOT
                        ' Therefore, we won't consider the case NOT
                        Select Case lsToken
                            '
                            ' If the operator is one of + * / ^ ...
                            '
                            Case MATH_OPERATOR_PLUS, MATH_OPERATOR_MULTIPLY, MATH_OPERATOR_DIVIDE, MATH_OPERATOR_POWER
                                ' - then it should follow a number, variable, function, closing parenthesis or space ...
                                Select Case lsTokenTypeBeforeNext
                                    ' The left side of a binary operator must be an operand, a
                                    ' closing parenthesis or a space. The start, an opening
                                    ' parenthesis or another operator fails, so "+3" at the
                                    ' beginning and "(*2" are rejected.
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_CLOSE_PARENTHESES, TOKEN_SPACE
                                    Case Else
                                        ' Problem with the syntax of the expression
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                                ' ... and be followed by a number, variable, function and/or opening parenthesis
                                Select Case lsTokenTypeNext
                                    ' The right side, either directly or past one space, must be
                                    ' an operand or an opening parenthesis, or a "-" that may be a
                                    ' sign. Example: "2 * -3" passes on the "-" two places ahead,
                                    ' while "2 * *3" fails on the second "*".
                                    Case TOKEN_SPACE
                                        ' Check the first token after the space
                                        Select Case lsTokenTypeAfterNext
                                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_OPEN_PARENTHESES
                                            Case ms_MATHOPERATOR
                                                ' We need to check if it is a '-'
                                                If lsTokenAfterNext <> "-" Then
                                                    ' Problem with the syntax of the expression
                                                    lsStatus = lsToken & " " & GetLangString(69)
                                                    WriteErrorToLogFile(lsStatus, True)
                                                    Return False
                                                End If
                                            Case Else
                                                ' Problem with the syntax of the expression
                                                lsStatus = lsToken & " " & GetLangString(69)
                                                WriteErrorToLogFile(lsStatus, True)
                                                Return False
                                        End Select
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_OPEN_PARENTHESES
                                    Case ms_MATHOPERATOR
                                        ' We need to check if it is a '-'
                                        If lsTokenNext <> "-" Then
                                            ' Problem with the syntax of the expression
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case Else
                                        ' Problem with the syntax of the expression
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                                '
                                ' If the operator is a "-"
                                '
                            Case MATH_OPERATOR_MINUS
                                ' A minus is accepted after every type except a logical operator.
                                ' So it may open the expression, follow "(" or follow another
                                ' operator, as in "3 - -2" or "x = -1".
                                Select Case lsTokenTypeBeforeNext
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, "", TOKEN_OPEN_PARENTHESES, TOKEN_CLOSE_PARENTHESES, _
                                         TOKEN_SPACE, ms_RELATIONOPERATOR, ms_MATHOPERATOR
                                    Case Else
                                        ' Problem with the syntax of the expression
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                                ' The right side follows the same rule as for the other math
                                ' operators, so another "-" may still come next, as in "- -2".
                                Select Case lsTokenTypeNext
                                    Case TOKEN_SPACE
                                        ' "-" should be followed by an operand or a negative number
                                        ' and not by a boolean operand
                                        Select Case lsTokenTypeAfterNext
                                            Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_OPEN_PARENTHESES
                                            Case ms_MATHOPERATOR
                                                If lsTokenAfterNext <> "-" Then
                                                    lsStatus = lsToken & " " & GetLangString(69)
                                                    WriteErrorToLogFile(lsStatus, True)
                                                    Return False
                                                End If
                                            Case Else
                                                lsStatus = lsToken & " " & GetLangString(69)
                                                WriteErrorToLogFile(lsStatus, True)
                                                Return False
                                        End Select
                                    Case TOKEN_NUMBER, TOKEN_VARIABLE, TOKEN_FUNCTION, TOKEN_OPEN_PARENTHESES
                                    Case ms_MATHOPERATOR
                                        If lsTokenNext <> "-" Then
                                            lsStatus = lsToken & " " & GetLangString(69)
                                            WriteErrorToLogFile(lsStatus, True)
                                            Return False
                                        End If
                                    Case Else
                                        ' Problem with the syntax of the expression
                                        lsStatus = lsToken & " " & GetLangString(69)
                                        WriteErrorToLogFile(lsStatus, True)
                                        Return False
                                End Select
                        End Select

                End Select

            Next liTokenNo

            ' Check if something is missing
            If Not lbOneRelationOpFound And Not lbAtLeastOneOperand Then
                ' No relation operator found or incorrect syntax with logical operators

                ' Problem with the syntax of the expression
                lsStatus = GetLangString(122) & " " & GetLangString(123)
                ' Reached only when every scanned token passed but no relation operator and no
                ' logical operator other than NOT was seen. Examples: "NOT (x)" and "3 + 4" fail
                ' here, while "a = 1" and "x AND y" pass. The message joins two localized strings.
                WriteErrorToLogFile(lsStatus, True)
                Return False

            End If

            ' Every scanned token fits its neighbours and the condition has at least one relation
            ' operator or non-NOT logical operator.
            lbValid = True

            RaiseEvent ShowProcessingStatus("")

            Return lbValid

        Catch loEx As Exception
            ' The exception goes to moException after ShowMessage is set. There is no Return in
            ' this block, so the function then returns the Boolean default, False.
            moException.ShowMessage = True
            moException.HandleException(loEx)
        End Try
    End Function        'IsValidSequenceOfTokensInCon

End Class
