' Evaluates one parsed arithmetic expression from muaExpression by reducing it step by step rather
' than by building a tree. Each pass of the outer loop finds the innermost parenthesised group
' that closes first, or the whole expression when no parentheses remain. It collapses that group
' to one number by applying one operator at a time, in the priority order stored in
' muaMathsOperators, and then splices the number back where the group stood. A run of minus signs
' after an operator is folded into sign flips of the following value, and errors such as division
' by zero set mbErrorOccured and make the function return an empty string. Option Compare Text
' makes the comparisons of element types and operator symbols case-insensitive, and Option Strict
' Off lets Double power results narrow into Single and lets the final number become text
' implicitly.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.odbc

Partial Public Class C_ExpressionSolving

    ''' <summary>
    ''' Returns the value of expression iIndex as text, or an empty string when a reduction fails or
    ''' an exception is caught. For 2 * ( 3 + 4 ), the first pass reduces 3 + 4 to 7, which gives 2
    ''' * 7; the second pass finds no parentheses and reduces that to 14, so "14" is returned.
    ''' </summary>
    Private Function EvaluateExpressionArray(ByVal iIndex As Short) As String

        Dim dSolution As String = ""
        ' Despite its name, this holds the index of the last opening parenthesis seen before the
        ' first closing one. It stays 0 when there is none, and index 0 is then where the reduced
        ' value is placed.
        Dim iRightParenthesisPosition As Short
        ' Index of the first closing parenthesis; it is only used when bInnerParenthesisFound is
        ' set.
        Dim iLeftParenthesisPosition As Short
        ' Counts the sign flips folded into the operand to the right of an operator, which is
        ' multiplied by -1 raised to this count.
        Dim iLowerLimitPriority As Short
        Dim iActualOperatorIndex As Short
        Dim iActualOperatorPriority As Short
        Dim iOperatorLeftIndex As Short
        Dim iOperatorRightIndex As Short
        Dim iActualElement As Short
        Dim iActualElementSign As Short
        Dim iInsertPosition As Short
        ' Number of elements in uaHighPriorityBase; because each append leaves an empty slot, this
        ' is also its UBound.
        Dim iLastElementValue As Short
        Dim iProgram As Short
        Dim bInnerParenthesisFound As Boolean
        Dim bLowerLimitPriorityFound As Boolean
        Dim sLogString As String
        Dim sOperator As String
        ' Holds the result of the latest single-operator reduction; being Single, every
        ' intermediate value is rounded to single precision.
        Dim fVal As Single

        iRightParenthesisPosition = 0
        iLeftParenthesisPosition = 0
        iInsertPosition = 0
        iLastElementValue = 0
        fVal = 0
        bInnerParenthesisFound = False
        bLowerLimitPriorityFound = False
        ' Preset so that the error exits and the exception path return an empty string.
        EvaluateExpressionArray = ""

        sLogString = ExpSolGlobal.GetLangString(100) & muaExpression(iIndex).sExpression
        WriteDebugToFile(sLogString, False)

        Try

            ' Reductions rewrite this copy, so the parsed form stored in muaExpression stays as it
            ' is.
            Dim uaExpressionTemp() As ExpSolGlobal.ExpressionDistribution = VB6.CopyArray(muaExpression(iIndex).uaExpressionParsing)
            Dim uaLowPriorityExpression() As ExpSolGlobal.ExpressionDistribution
            Dim uaHighPriorityExpression() As ExpSolGlobal.ExpressionDistribution
            Dim uaHighPriorityBase() As ExpSolGlobal.ExpressionDistribution
            Dim uaTempExpression() As ExpSolGlobal.ExpressionDistribution
            ' Each working array starts with one slot; every append writes into the last slot and
            ' then grows the array by one, leaving an empty slot at the end.
            ReDim uaTempExpression( iInsertPosition )
            ReDim uaHighPriorityBase( iLastElementValue )
            ReDim uaHighPriorityExpression( iLastElementValue )
            ReDim uaLowPriorityExpression( iLastElementValue )

            ' The loop treats UBound - 1 as the last real element, counting on the trailing empty
            ' slot; an expression of one value gives 0 and skips the loop entirely.
            Dim iUpperLimit As Short = UBound(uaExpressionTemp) - 1

            ' Each pass removes one parenthesised group or, when none is left, collapses the whole
            ' expression; the loop stops once a single value remains.
            While Not iUpperLimit = 0

                ' Reset for each pass because the scan below finds the group afresh.
                iRightParenthesisPosition = 0
                iLeftParenthesisPosition = 0
                iLastElementValue = 0

                sLogString = ""

                ' Copies elements into uaHighPriorityBase until the first closing parenthesis, and
                ' every opening parenthesis restarts the copy. The base therefore holds the
                ' innermost group that closes first, or the whole expression; for 1 + ( 2 * ( 3 -
                ' 1 ) ) it becomes 3 - 1.
                For iProgram = 0 To iUpperLimit

                    Select Case uaExpressionTemp(iProgram).sElementType

                        Case ms_MATHOPERATOR

                            uaHighPriorityBase(iLastElementValue) = uaExpressionTemp(iProgram)
                            iLastElementValue = iLastElementValue + 1
                            ReDim Preserve uaHighPriorityBase(iLastElementValue)

                            sLogString = sLogString & " " & muaMathsOperators(uaExpressionTemp(iProgram).iElementIndex).sOperator

                        Case "("

                            iRightParenthesisPosition = iProgram

                            ' Stays set until the end of the pass, where it decides whether the
                            ' elements outside the group are kept.
                            bInnerParenthesisFound = True

                            iLastElementValue = 0
                            ReDim uaHighPriorityBase(iLastElementValue)

                            sLogString = "("

                        Case ")"

                            sLogString = sLogString & " )"

                            iLeftParenthesisPosition = iProgram

                            ' Stopping here leaves later elements, including any later groups, to
                            ' the following passes.
                            Exit For

                        Case Else

                            uaHighPriorityBase(iLastElementValue) = uaExpressionTemp(iProgram)
                            iLastElementValue = iLastElementValue + 1
                            ReDim Preserve uaHighPriorityBase(iLastElementValue)

                            sLogString = sLogString & " " & uaExpressionTemp(iProgram).nValue

                    End Select

                Next iProgram

                uaHighPriorityExpression = VB6.CopyArray(uaHighPriorityBase)

                dSolution = ""
                fVal = 0
                ' Operator table entries are tried from index 4 down to 0, and each one supplies
                ' the priority that the elements must match.
                iActualOperatorIndex = 4 'uant maxim priority
                sLogString = ExpSolGlobal.GetLangString(101) & sLogString
                WriteDebugToFile(sLogString, False)

                ' Reduces the group one operator at a time. The first check only catches a group
                ' of one value, such as ( 5 ). After a reduction, the copied empty slots keep
                ' iLastElementValue above 1, so the loop ends when iActualOperatorIndex drops
                ' below 0, and fVal keeps the result of the last reduction.
                While True

                    If iLastElementValue - 1 = 0 Then
                        fVal = uaHighPriorityExpression(0).nValue
                        Exit While
                    End If
                    If iActualOperatorIndex < 0 Then Exit While

                    iActualOperatorPriority = muaMathsOperators(iActualOperatorIndex).iPriority

                    ' Scans left to right and stops at the first operator whose priority matches,
                    ' so operators of equal priority are applied left to right.
                    For iActualElement = 0 To iLastElementValue - 1
                        bLowerLimitPriorityFound = False

                        ' Refreshed from the base before each element is examined, so the
                        ' reduction and the rebuild read the current state of the group.
                        uaHighPriorityExpression = VB6.CopyArray(uaHighPriorityBase)

                        iActualElementSign = uaHighPriorityExpression(iActualElement).iElementIndex

                        If (uaHighPriorityExpression(iActualElement).sElementType = ms_MATHOPERATOR) Then

                            If (muaMathsOperators(iActualElementSign).iPriority = iActualOperatorPriority) Then

                                ' The operands are taken to sit directly on either side; the
                                ' branches below move the right index past any extra minus signs.
                                iOperatorLeftIndex = iActualElement - 1
                                iOperatorRightIndex = iActualElement + 1

                                ' An operator in first position has no left operand, so only a
                                ' leading minus is accepted, and it acts as a sign.
                                If iOperatorLeftIndex < 0 Then

                                    iOperatorLeftIndex = 0

                                    Select Case muaMathsOperators(iActualElementSign).sOperator

                                        Case "-"

                                            ' Each minus, the leading one included, flips the sign
                                            ' once, so - 3 gives -3 and - - 3 gives 3. After the
                                            ' first extra minus, every further operator in the run
                                            ' counts as one more flip.
                                            iLowerLimitPriority = 1

                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then
                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then
                                                    iOperatorRightIndex = iOperatorRightIndex + 1
                                                    iLowerLimitPriority = iLowerLimitPriority + 1
                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR
                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1
                                                    End While
                                                End If
                                            End If
                                            fVal = uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority)

                                        ' Any other leading operator ends the whole evaluation as
                                        ' an error.
                                        Case Else

                                            Dim logstring As String = ExpSolGlobal.GetLangString(102)
                                            WriteErrorToLogFile(logstring, True)
                                            mbErrorOccured = True
                                            EvaluateExpressionArray = ""
                                            Exit Function

                                    End Select

                                Else

                                    Select Case muaMathsOperators(iActualElementSign).sOperator

                                        Case "-"


                                            ' For 5 - - 3, the right index skips the second minus
                                            ' and the count becomes 2, so fVal is 5 + 3 = 8.
                                            iLowerLimitPriority = 1

                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then

                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then

                                                    iOperatorRightIndex = iOperatorRightIndex + 1
                                                    iLowerLimitPriority = iLowerLimitPriority + 1

                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR

                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1

                                                    End While

                                                    ' When an operator precedes this minus, the minus is
                                                    ' a sign: only the signed right value is computed,
                                                    ' and the left index moves onto the minus itself so
                                                    ' the preceding operator survives the rebuild. For
                                                    ' example, 2 * - - 3 becomes 2 * 3.
                                                    If uaHighPriorityExpression(iOperatorLeftIndex).sElementType = ms_MATHOPERATOR Then

                                                        fVal = uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority)

                                                        iOperatorLeftIndex = iOperatorLeftIndex + 1

                                                    Else

                                                        fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue + (uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority))

                                                    End If

                                                End If

                                            Else

                                                ' The minus follows another operator here, so it
                                                ' only negates the right value; 2 * - 3 becomes 2 *
                                                ' -3 and keeps the *.
                                                If uaHighPriorityExpression(iOperatorLeftIndex).sElementType = ms_MATHOPERATOR Then

                                                    fVal = uaHighPriorityExpression(iOperatorRightIndex).nValue * -1
                                                    iOperatorLeftIndex = iOperatorLeftIndex + 1

                                                Else

                                                    fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue - uaHighPriorityExpression(iOperatorRightIndex).nValue

                                                End If

                                            End If

                                        Case "+"

                                            ' A minus directly after the plus is folded into the
                                            ' sign of the right operand: for 2 + - 3 the count is
                                            ' 1, so fVal is 2 + (-3) = -1.
                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then

                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then

                                                    iLowerLimitPriority = 1
                                                    iOperatorRightIndex = iOperatorRightIndex + 1

                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR

                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1

                                                    End While

                                                    fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue + (uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority))

                                                End If

                                            Else

                                                fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue + uaHighPriorityExpression(iOperatorRightIndex).nValue

                                            End If

                                        ' A following minus run is folded in the same way as for
                                        ' +, so 4 * - 2 gives -8.
                                        Case "*"

                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then

                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then

                                                    iLowerLimitPriority = 1
                                                    iOperatorRightIndex = iOperatorRightIndex + 1

                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR

                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1

                                                    End While

                                                    fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue * (uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority))

                                                End If

                                            Else

                                                fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue * uaHighPriorityExpression(iOperatorRightIndex).nValue

                                            End If

                                        Case "/"

                                            ' A following minus run is folded into the divisor, so
                                            ' 8 / - 2 gives -4.
                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then

                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then

                                                    iOperatorRightIndex = iOperatorRightIndex + 1
                                                    iLowerLimitPriority = 1

                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR

                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1

                                                    End While

                                                    ' Zero is tested before the sign is applied. Besides
                                                    ' the general error flag, mbDivisionByZeroFound is
                                                    ' set to mark this case.
                                                    If uaHighPriorityExpression(iOperatorRightIndex).nValue = 0 Then

                                                        mbDivisionByZeroFound = True

                                                        Dim logstring As String = ExpSolGlobal.GetLangString(103) & " " & ExpSolGlobal.GetLangString(104)
                                                        WriteErrorToLogFile(logstring, True)
                                                        mbErrorOccured = True
                                                        EvaluateExpressionArray = ""
                                                        Exit Function

                                                    End If

                                                    fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue / (uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority))

                                                End If

                                            Else

                                                If uaHighPriorityExpression(iOperatorRightIndex).nValue = 0 Then

                                                    mbDivisionByZeroFound = True

                                                    Dim logstring As String = ExpSolGlobal.GetLangString(103) & " " & ExpSolGlobal.GetLangString(104)
                                                    WriteErrorToLogFile(logstring, True)
                                                    mbErrorOccured = True
                                                    EvaluateExpressionArray = ""
                                                    Exit Function

                                                End If

                                                fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue / uaHighPriorityExpression(iOperatorRightIndex).nValue

                                            End If

                                        ' Power goes through the Double ^ operator, and a
                                        ' following minus negates the exponent, so 2 ^ - 1 gives
                                        ' 0.5.
                                        Case "^"

                                            If uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR Then

                                                If muaMathsOperators(uaHighPriorityExpression(iOperatorRightIndex).iElementIndex).sOperator = "-" Then

                                                    iOperatorRightIndex = iOperatorRightIndex + 1
                                                    iLowerLimitPriority = 1

                                                    While uaHighPriorityExpression(iOperatorRightIndex).sElementType = ms_MATHOPERATOR

                                                        iOperatorRightIndex = iOperatorRightIndex + 1
                                                        iLowerLimitPriority = iLowerLimitPriority + 1

                                                    End While

                                                    fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue ^ (uaHighPriorityExpression(iOperatorRightIndex).nValue * ((-1) ^ iLowerLimitPriority))

                                                End If

                                            Else

                                                fVal = uaHighPriorityExpression(iOperatorLeftIndex).nValue ^ uaHighPriorityExpression(iOperatorRightIndex).nValue

                                            End If

                                        ' A symbol with no branch here ends the evaluation as an
                                        ' error.
                                        Case Else

                                            Dim logstring As String = ExpSolGlobal.GetLangString(102)
                                            WriteErrorToLogFile(logstring, True)
                                            mbErrorOccured = True
                                            EvaluateExpressionArray = ""
                                            Exit Function

                                    End Select

                                End If

                                ' Rebuilds the group with fVal in place of the operator and its
                                ' operands. The element at the left index becomes a number, the
                                ' elements after it up to the right index are dropped, and the
                                ' rest are copied, the empty trailing slot included. For example,
                                ' [5, -, 3, empty] becomes [2, empty, empty].
                                iInsertPosition = 0

                                sLogString = ""

                                For iProgram = 0 To iLastElementValue

                                    If iProgram = iOperatorLeftIndex Then

                                        uaLowPriorityExpression(iInsertPosition).sElementType = "N"
                                        uaLowPriorityExpression(iInsertPosition).nValue = fVal
                                        iInsertPosition = iInsertPosition + 1
                                        ReDim Preserve uaLowPriorityExpression(iInsertPosition)

                                        sLogString = sLogString & " " & CStr(fVal)

                                    Else

                                        If (iProgram < iOperatorLeftIndex) Or (iProgram > iOperatorRightIndex) Then

                                            uaLowPriorityExpression(iInsertPosition) = uaHighPriorityExpression(iProgram)
                                            iInsertPosition = iInsertPosition + 1
                                            ReDim Preserve uaLowPriorityExpression(iInsertPosition)

                                            ' Only numbers and operators are logged; the empty
                                            ' slots have an empty type and are skipped.
                                            If (uaHighPriorityExpression(iProgram).sElementType <> ms_MATHOPERATOR) And (uaHighPriorityExpression(iProgram).sElementType <> "") Then

                                                sLogString = sLogString & " " & uaHighPriorityExpression(iProgram).nValue

                                            Else

                                                If uaHighPriorityExpression(iProgram).sElementType = ms_MATHOPERATOR Then
                                                    sLogString = sLogString & " " & muaMathsOperators(uaHighPriorityExpression(iProgram).iElementIndex).sOperator
                                                End If

                                            End If

                                        End If

                                    End If

                                Next iProgram

                                WriteDebugToFile(ExpSolGlobal.GetLangString(101) & " " & sLogString, False)

                                bLowerLimitPriorityFound = True

                                Exit For

                            End If

                        End If

                    Next iActualElement

                    ' After a reduction the index is raised here and lowered again below, so the
                    ' same priority is searched once more. Only when no operator of that priority
                    ' remains does the search move down to the next index.
                    If bLowerLimitPriorityFound = True Then

                        iActualOperatorIndex = iActualOperatorIndex + 1
                        uaHighPriorityBase = VB6.CopyArray(uaLowPriorityExpression)
                        ' This length includes the empty slots carried over, which is why the
                        ' single-value check no longer fires after a reduction.
                        iLastElementValue = UBound(uaHighPriorityBase)

                    End If

                    iActualOperatorIndex = iActualOperatorIndex - 1

                End While

                ' Splices the group's value back into the full expression: the value takes the
                ' place of the opening parenthesis, and everything through the closing one is
                ' dropped. For 2 * ( 3 + 4 ) the result is 2 * 7.
                iInsertPosition = 0
                ReDim uaTempExpression(iInsertPosition)

                ' Stopping at iUpperLimit leaves out the old empty slot, so the new array ends
                ' with exactly one.
                For iProgram = 0 To iUpperLimit

                    If iProgram = iRightParenthesisPosition Then

                        uaTempExpression(iInsertPosition).sElementType = "N"
                        uaTempExpression(iInsertPosition).nValue = fVal
                        iInsertPosition = iInsertPosition + 1
                        ReDim Preserve uaTempExpression(iInsertPosition)

                    Else

                        ' With no parenthesis found, the position is 0 and the flag is false, so
                        ' only the reduced value survives the splice.
                        If ((iProgram < iRightParenthesisPosition) Or (iProgram > iLeftParenthesisPosition)) And bInnerParenthesisFound Then

                            uaTempExpression(iInsertPosition) = uaExpressionTemp(iProgram)
                            iInsertPosition = iInsertPosition + 1
                            ReDim Preserve uaTempExpression(iInsertPosition)

                        End If

                    End If

                Next iProgram

                uaExpressionTemp = VB6.CopyArray(uaTempExpression)
                ' Once one value is left this becomes 0, and the outer loop ends.
                iUpperLimit = UBound(uaExpressionTemp) - 1

                ' Cleared so the next pass treats its input as having no group unless its own scan
                ' finds one.
                If Not bInnerParenthesisFound = False Then bInnerParenthesisFound = False

            End While

            ' Option Strict Off converts the Single to text here.
            dSolution = uaExpressionTemp(0).nValue
            sLogString = ExpSolGlobal.GetLangString(105) & " " & dSolution
            WriteDebugToFile(sLogString, False)

            EvaluateExpressionArray = dSolution

        Catch ex As Exception

            ' Runtime errors raised during evaluation go to moException with ShowMessage set. The
            ' result is then the empty string set at the start, unless the final assignment had
            ' already run.
            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try

    End Function

End Class
