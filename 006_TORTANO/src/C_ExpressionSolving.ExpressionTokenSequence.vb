Option Compare Text


Imports System.Math
Imports System.DateTime
Imports ZenroMex

Partial Public Class C_ExpressionSolving

    Private Function IsValidSequenceOfTokensInExp( _
                    ByRef auTokens() As ExpSolGlobal.ExpTokenDetails) _
    As Boolean

        Try
            Dim sErrorFound As String

            sErrorFound = ""

            Dim nLastToken As Short
            ' Indices 0 to UBound-1 are visited, so the element at UBound is never checked. For
            ' example, with UBound 4, tokens 0 to 3 are checked and token 3 sees an empty next
            ' type. A one-element or empty array skips the loop and returns True. An unallocated
            ' array makes UBound throw, so the function returns False. So does a UBound too large
            ' for a Short.
            nLastToken = UBound(auTokens) - 1

            Dim nToken As Short

            For nToken = 0 To nLastToken
                Dim sPrevTokenType As String
                Dim sPrevToken As String
                ' The first token gets an empty previous type, which the branches below read as
                ' the start of the expression.
                If nToken > 0 Then
                    sPrevTokenType = auTokens(nToken - 1).sTokenType
                    sPrevToken = auTokens(nToken - 1).sToken
                Else
                    sPrevTokenType = ""
                    sPrevToken = ""
                End If
                Dim sNextTokenType As String
                Dim sNextToken As String

                ' The last visited token gets an empty next type instead of reading
                ' auTokens(nLastToken + 1). This makes it count as the end of the expression.
                If nToken < nLastToken Then
                    sNextTokenType = auTokens(nToken + 1).sTokenType
                    sNextToken = auTokens(nToken + 1).sToken
                Else
                    sNextTokenType = ""
                    sNextToken = ""
                End If

                Dim sCurrToken As String
                Dim sCurrTokenType As String
                sCurrToken = auTokens(nToken).sToken
                sCurrTokenType = auTokens(nToken).sTokenType

                Dim sMsg As String
                ' The same status text is raised once per token, so listeners receive one event
                ' for every token checked.
                sMsg = ExpSolGlobal.GetLangString(66)
                RaiseEvent ShowProcessingStatus(sMsg)

                ' A token type not listed here, or an operator token other than + - * / ^, is not
                ' checked and never fails the sequence.
                Select Case sCurrTokenType

                    Case "N"
                        'A number can only come after an open parenthesis, a math operator,
                        ' or start of string (if minus sign exists at start).
                        ' a number can only come before a close parenthesis, a math operator, or end of string.
                        Select Case sPrevTokenType
                            Case ms_MATHOPERATOR, "("
                            Case "" 'This is after the start of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                ' Each failure exits with the default return value of False, so
                                ' the status text is not cleared on that path.
                                Exit Function
                        End Select
                        Select Case sNextTokenType
                            Case ms_MATHOPERATOR, ")"
                            Case "" 'This is at the end of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                    Case "V"
                        'A variable can only come after an open parenthesis, a math operator, or start of string (if minus sign exists at start).
                        ' A variable can only come before a close parenthesis, a math operator, or end of string.
                        Select Case sPrevTokenType
                            Case ms_MATHOPERATOR, "("
                            Case "" 'This is after the start of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select
                        Select Case sNextTokenType
                            Case ms_MATHOPERATOR, ")"
                            Case "" 'This is at the end of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select
                    Case "F"
                        'A function can only come after an open parenthesis, a math operator, or start of string (if minus sign exists at start).
                        ' a function can only come before a close parenthesis, a math operator, or end of string.
                        Select Case sPrevTokenType
                            Case ms_MATHOPERATOR, "("
                            Case "" 'This is after the start of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select
                        Select Case sNextTokenType
                            Case ms_MATHOPERATOR, ")"
                            Case "" 'This is at the end of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                    Case "("
                        'A open should come after an open paren, a math operator, or the beginning of the string (in the case of a negative number following).
                        'It should come before another open paren, a number, a variable, a function, or a minus after a math operator. 
                        'A close paren work not work very well (i.e. 2+(-)3)
                        Select Case sPrevTokenType
                            Case ms_MATHOPERATOR, "("
                            Case "" 'This is after the start of the string
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                        Select Case sNextTokenType
                            Case ms_MATHOPERATOR
                                ' Only a minus may follow an open parenthesis, so (-3) passes but
                                ' (*3) fails.
                                If sNextToken <> "-" Then
                                    sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                    WriteErrorToLogFile(sErrorFound, True)
                                    Exit Function
                                End If
                            ' The empty type lets an open parenthesis be the last token checked.
                            Case "N", "V", "F", "", "("
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                    Case ")"
                        'A closing paren should come after a number, variable, function or close paren
                        ' A close parens can also come after a math operator or start of the string if there's a sign that comes
                        'before the paren. Example: -(3+4). However, this gets tricky becuase it is also possible to have 5+-6.
                        Select Case sPrevTokenType
                            ' A close parenthesis may not follow "(" or an operator, so () and
                            ' (3+) are both rejected.
                            Case "N", "V", "F", ")"
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                        'A close paren should come before a math operator, another close paren, or the end of the string.
                        Select Case sNextTokenType
                            Case ms_MATHOPERATOR, ")", ""
                            Case Else
                                sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                WriteErrorToLogFile(sErrorFound, True)
                                Exit Function
                        End Select

                    Case "MO"

                        Select Case sCurrToken
                            Case "+", "*", "/", "^"
                                'These can only come after a number, variable, function, or close parenthesis
                                Select Case sPrevTokenType
                                    Case "N", "V", "F", ")"
                                    Case Else
                                        sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                        WriteErrorToLogFile(sErrorFound, True)
                                        Exit Function
                                End Select
                                'These can only come before a number, variable, function, open parenthesis, or minus sign
                                ' if the next opertor is a minus, then it would be okay to have 3*-6
                                Select Case sNextTokenType
                                    Case "N", "V", "F", "("
                                    Case ms_MATHOPERATOR
                                        ' A binary operator may be followed only by a minus
                                        ' operator, so 3*-6 passes while 3*+6 fails.
                                        If sNextToken <> "-" Then
                                            sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                            WriteErrorToLogFile(sErrorFound, True)
                                            Exit Function
                                        End If
                                    Case Else
                                        'something other than above must be an error
                                        sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                        WriteErrorToLogFile(sErrorFound, True)
                                        Exit Function
                                End Select
                            Case "-"
                                'The minus can come after a number, variable, function, start of the string, a paren or a math operator
                                Select Case sPrevTokenType
                                    ' Unlike the other operators, a minus may start the expression
                                    ' or follow another operator, which allows a leading or
                                    ' doubled sign.
                                    Case "N", "V", "F", "", "(", ")", ms_MATHOPERATOR
                                    Case Else
                                        sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                        WriteErrorToLogFile(sErrorFound, True)
                                        Exit Function
                                End Select
                                'These can only come before a number, variable, function, open parenthesis, or minus sign
                                ' if the next opertor is a minus, then it would be okay to have 3*-6
                                Select Case sNextTokenType
                                    Case "N", "V", "F", "("
                                    Case ms_MATHOPERATOR
                                        ' A minus may be followed by another minus, so runs such
                                        ' as 5--6 pass this check.
                                        If sNextToken <> "-" Then
                                            sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                            WriteErrorToLogFile(sErrorFound, True)
                                            Exit Function
                                        End If
                                    Case Else
                                        'something other than above must be an error
                                        sErrorFound = sCurrToken & " " & ExpSolGlobal.GetLangString(67)
                                        WriteErrorToLogFile(sErrorFound, True)
                                        Exit Function
                                End Select
                        End Select
                End Select
            Next nToken

            ' True is set only after every visited token passed. An early exit or an exception
            ' leaves the result False.
            IsValidSequenceOfTokensInExp = True

            ' The status is cleared only on success. Failure and exception paths leave the last
            ' message shown.
            RaiseEvent ShowProcessingStatus("")

        Catch ex As Exception
            ' ShowMessage is set before HandleException so the handler sees the flag for this
            ' call.
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

End Class
