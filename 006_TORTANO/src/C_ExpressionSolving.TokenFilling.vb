Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports PriroZo

Partial Public Class C_ExpressionSolving

#Region "CONSTANT DECLARATIONS"

#End Region

#Region "Member Variables"

#End Region

#Region "UTILITY FUNCTIONS"

    '''***************************************************************************
    ''' Name	    : GetMathOperatorIndex
    ''' Purpose     : Returns the math operator index for a given MO string
    '''**************************************************************************
    Private Function GetMathOperatorIndex(ByVal sOperator As String) As Short
        Dim i, iReqValue As Short
        iReqValue = 0
        Try

            For i = 0 To mi_MATH_OPERATORS 'Checks for all the math operators
                ' Under Option Compare Text operators match without regard to case. Only slots
                ' 0 to 4 are searched.
                If sOperator = muaMathsOperators(i).sOperator Then
                    ' A string not found returns 0, the same as the first operator. A caught
                    ' failure also returns 0.
                    iReqValue = i
                    Exit For
                End If
            Next
            GetMathOperatorIndex = iReqValue
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Function

    '''***************************************************************************
    ''' Name	    : GetLogicalOperatorIndex
    ''' Purpose     : Returns the logical operator index for a given LO string
    '''**************************************************************************
    Private Function GetLogicalOperatorIndex(ByVal sOperator As String) As Short
        Dim i, iReqValue As Short
        iReqValue = 0
        Try

            ' Only slots 0 to 2 are searched. A string not found returns 0, the same as the
            ' first operator.
            For i = 0 To mi_LOGICAL_OPERATORS 'Checks for all the logical operators
                If sOperator = muaLogicalOperators(i).sOperator Then
                    iReqValue = i
                    Exit For
                End If
            Next
            GetLogicalOperatorIndex = iReqValue
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Function

    '''***************************************************************************
    ''' Name	    : GetRelationalOperatorIndex
    ''' Purpose     : Returns the relational operator index for a given RO string
    '''**************************************************************************
    Private Function GetRelationalOperatorIndex(ByVal sOperator As String) As Short
        Dim i, iReqValue As Short
        iReqValue = 0
        Try

            ' Only slots 0 to 5 are searched. A string not found returns 0, the same as the
            ' first operator.
            For i = 0 To mi_RELATION_OPERATORS 'Checks for all the relation operators
                If sOperator = muaRelationalOperators(i).sOperator Then
                    iReqValue = i
                    Exit For
                End If
            Next
            GetRelationalOperatorIndex = iReqValue
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Function


#End Region

#Region "PARSING PROPER"

    '''***************************************************************************
    ''' Name	    : AddNewVariable
    ''' Purpose     : Takes the variable as argument and checks the existence in the global store
    '''				  if not existing adds the variable in the array end and returns the index.
    '''**************************************************************************
    Private Sub AddNewVariable(ByVal sVariable As String, ByRef iIndex As Short)
        Dim iVarIndex, iFoundIndex As Short
        Dim Str As String
        Try

            'In the Local store check the existence of the new variable.
            If SearchVariableInArray(sVariable, iFoundIndex) = False Then
                'Increment the Array size facilitating a new variable to be added
                iVarIndex = UBound(muaVariableDetails) + 1
                ' Every store keeps one empty trailing slot, so the real entries are 0 to
                ' UBound - 1. Growing by one and stepping back puts the new variable in the
                ' old spare slot and leaves a fresh spare at the end. With UBound 3, the new
                ' name goes to slot 3 and slot 4 becomes the spare.
                ReDim Preserve muaVariableDetails(iVarIndex)
                ' Step back to the slot that was the spare before the resize. For a new entry
                ' the returned index always points here.
                iVarIndex = iVarIndex - 1
                muaVariableDetails(iVarIndex).sVariableName = sVariable
                iFoundIndex = iVarIndex

                Str = ExpSolGlobal.GetLangString(84) & " " & sVariable
                WriteDebugToFile(Str, False)
            End If
            'Pass the valid variable index
            iIndex = iFoundIndex
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub

    '''***************************************************************************
    ''' Name	    : AddNewFunction
    ''' Purpose     : Takes the function as argument and checks the existence in the global store
    '''				  if not existing adds the function in the array end and returns the index.
    '''**************************************************************************
    Private Sub AddNewFunction(ByVal sFunction As String, ByRef iIndex As Short)
        Dim iFunIndex, iFoundIndex As Short
        Dim Str As String
        Try

            'In the Local store check the existence of the new variable.
            If SearchFunctionInArray(sFunction, iFoundIndex) = False Then
                'Increment the Array size facilitating a new function to be added
                iFunIndex = UBound(muaFunctionDetails) + 1
                ReDim Preserve muaFunctionDetails(iFunIndex)
                ' This sizes the argument array (entries 0 to 2) of the new trailing slot, so
                ' each slot already has its arguments when a later call fills it. It must run
                ' before iFunIndex is decremented. A ReDim without Preserve clears the array,
                ' so run afterwards it would wipe the arguments of the entry being filled.
                ReDim muaFunctionDetails(iFunIndex).uaArgumentDetails(2)
                iFunIndex = iFunIndex - 1
                muaFunctionDetails(iFunIndex).sFunctionName = sFunction
                iFoundIndex = iFunIndex
                Str = ExpSolGlobal.GetLangString(85) & sFunction
                WriteDebugToFile(Str, False)
            End If
            'Pass the valid function index
            iIndex = iFoundIndex
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub


    '''***************************************************************************
    ''' Name	    : AddNewExpression
    ''' Purpose     : Takes the expression as argument and checks the existence in the global store
    '''				  if not existing adds the expression in the array end and returns the index.
    '''**************************************************************************
    Private Sub AddNewExpression(ByVal sExpression As String, ByRef iIndex As Short)
        Dim iExpIndex, iFoundIndex As Short
        Dim Str, sLangStr1, sLangStr2 As String
        Try

            'In the Local store check the existence of the new variable.
            If SearchExpressionInArray(sExpression, iFoundIndex) = False Then

                'Increment the Array size facilitating a new expression to be added
                iExpIndex = UBound(muaExpression) + 1
                ReDim Preserve muaExpression(iExpIndex)
                ' The same applies to expressions. The new spare gets an empty parse array
                ' before the step back, so the entry being filled keeps its own.
                ReDim muaExpression(iExpIndex).uaExpressionParsing(0)
                iExpIndex = iExpIndex - 1
                muaExpression(iExpIndex).sExpression = sExpression
                iFoundIndex = iExpIndex
            End If
            ' Slot 0 holds the top-level expression. With UBound above 1 at least two entries
            ' exist, so a match at 0 means a sub-expression equals its parent, and evaluating
            ' it would loop forever. On this path iIndex is left as the caller passed it in.
            If iFoundIndex = 0 And UBound(muaExpression) > 1 Then
                'Not Allowed to have the parent expression as the child...it results in Infinite Loop
                'Concat the strings so we can send back one language string to the calling program.
                sLangStr1 = ExpSolGlobal.GetLangString(86)
                sLangStr2 = ExpSolGlobal.GetLangString(87)
                Str = sLangStr1 & sLangStr2
                WriteErrorToLogFile(Str, True)
                mbErrorOccured = True
                Exit Sub
            End If
            'Pass the valid expression index
            iIndex = iFoundIndex

        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub

    '''***************************************************************************
    ''' Name	    : FillAllTokensFromConditionToArray
    ''' Purpose     : Calls the functions to fill the variables, functions and also the conditions
    ''' 			  operators in to the array by the same matching order. 
    '''**************************************************************************
    Private Sub FillAllTokensFromConditionToArray()
        Dim i, Toki As Short
        Dim ElementIndex As Short
        Dim sTokType, sToken As String
        Try
            ' The function-argument pass extends these same ranges. If that pass ran before
            ' this method, this reset would discard what it recorded.
            miStartFunIndexOfCondition = -1 : miEndFunIndexOfCondition = -1
            miStartExpIndexOfCondition = -1 : miEndExpIndexOfCondition = -1
            'Deatil of the condition and explicitly assigned to regain the uncommented values.
            muCondition.sCondition = msCondition
            For Toki = 0 To UBound(muaConditionTokens) - 1
                'Redim Preserve the array with the required values.
                ReDim Preserve muCondition.uaExpressionParsing(Toki + 1)

                sTokType = muaConditionTokens(Toki).sTokenType
                sToken = muaConditionTokens(Toki).sToken
                ' Reset for each token, so token types other than variables, functions and
                ' operators, such as numbers, store index 0.
                ElementIndex = 0
                ' Under Option Compare Text the type codes match without regard to case.
                Select Case sTokType
                    Case "V" : AddNewVariable(sToken, ElementIndex)
                    Case "F"
                        AddNewFunction(sToken, ElementIndex)
                        ' The start index is the first function met in token order, not the
                        ' smallest index. The end index is the largest seen. Both stay -1 when
                        ' the condition has no functions.
                        If miStartFunIndexOfCondition = -1 Then miStartFunIndexOfCondition = ElementIndex
                        If ElementIndex > miEndFunIndexOfCondition Then miEndFunIndexOfCondition = ElementIndex
                    Case ms_MATHOPERATOR : ElementIndex = GetMathOperatorIndex(sToken)
                    Case ms_LOGICALOPERATOR : ElementIndex = GetLogicalOperatorIndex(sToken)
                    Case ms_RELATIONOPERATOR : ElementIndex = GetRelationalOperatorIndex(sToken)
                    Case Else
                        'Do Nothing
                End Select

                With Me.muCondition
                    .uaExpressionParsing(Toki).sElementType = sTokType
                    .uaExpressionParsing(Toki).iElementIndex = ElementIndex
                    ' Only "N" tokens that parse as numbers are precomputed. Any other "N"
                    ' token stays uncalculated, with index 0.
                    If sTokType = "N" And IsNumeric(sToken) Then
                        .uaExpressionParsing(Toki).bCalculated = True
                        'Fill the immediately calculated value into the structure.
                        .uaExpressionParsing(Toki).nValue = moGlobalGen.CSng1(sToken)
                    End If
                End With
            Next 'End For (Filling the Tokens of the condition into the structure)
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub

    '''***************************************************************************
    ''' Name	    : FillAllTokensFromExpressionToArray
    ''' Purpose     : Fills the expression tokens into the expression array
    '''**************************************************************************
    Private Sub FillAllTokensFromExpressionToArray(ByVal sExpression As String)
        Dim i, j, Toki As Short
        Dim ElementIndex As Short
        Dim sTokType, sToken As String
        Try
            ' added for new expression
            j = 0
            ' j is only changed when the expression is accepted, so it stays 0 if the
            ' expression is rejected.
            AddNewExpression(sExpression, j)
            For Toki = 0 To UBound(muaExpressionTokens) - 1
                'Redim Preserve the array with the required values.
                ReDim Preserve muaExpression(j).uaExpressionParsing(Toki + 1)
                sTokType = muaExpressionTokens(Toki).sTokenType
                sToken = muaExpressionTokens(Toki).sToken
                ElementIndex = 0
                Select Case sTokType
                    Case "V" : AddNewVariable(sToken, ElementIndex)
                    Case "F" : AddNewFunction(sToken, ElementIndex)
                    Case ms_MATHOPERATOR : ElementIndex = GetMathOperatorIndex(sToken)
                    Case Else
                        'Do Nothing
                End Select

                With Me.muaExpression(j)
                    .uaExpressionParsing(Toki).sElementType = sTokType
                    .uaExpressionParsing(Toki).iElementIndex = ElementIndex
                    If sTokType = "N" And IsNumeric(sToken) Then
                        .uaExpressionParsing(Toki).bCalculated = True
                        'Fill the immediately calculated value into the structure.
                        .uaExpressionParsing(Toki).nValue = moGlobalGen.CSng1(sToken)
                    End If
                End With
            Next 'End For (Filling the Tokens of the condition into the structure)
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub

    '''**************************************************************************
    ''' Name	    : FillAllTokensFromConFunctionToArray
    ''' Purpose     : Fill the function array variables with the right values.
    '''**************************************************************************
    Private Sub FillAllTokensFromConFunctionToArray()
        Dim Toki, i As Short 'Index variables
        Dim FunIndex, ElementIndex, ExpIndex As Short 'depends upon the arguments in the function
        Dim sArgument1, sArgument2, sTokType, sToken As String 'Strings used to store values
        Dim Str, sLangStr1, sLangStr2 As String
        Try

            For Toki = 0 To UBound(muaConTokenFunctions) - 1

                'Add the variables and operators into the Local global array and take the index of
                'existing var or oper in Local store...Then fill the funstructure's index element
                FunIndex = 0

                'Adds the function with its arguments into the global store
                AddNewFunction(muaConTokenFunctions(Toki).sFunction, FunIndex)

                sArgument1 = muaConTokenFunctions(Toki).sArgument1

                AddNewExpression(sArgument1, ExpIndex)
                ' The start is the first argument expression met, and the end is the largest
                ' expression index seen so far.
                If miStartExpIndexOfCondition = -1 Then miStartExpIndexOfCondition = ExpIndex
                If ExpIndex > miEndExpIndexOfCondition Then miEndExpIndexOfCondition = ExpIndex
                ' Index 0 is the top-level expression, and an argument equal to it would make
                ' the expression contain itself. Processing stops at the first such argument,
                ' and the remaining functions are left unfilled.
                If ExpIndex = 0 Then
                    'Not Allowed to have the parent expression as the child...it results in Infinite Loop
                    'Concat string so we can pass one language string back to the calling function.
                    sLangStr1 = ExpSolGlobal.GetLangString(88)
                    sLangStr2 = ExpSolGlobal.GetLangString(89)
                    Str = sLangStr1 & " " & sArgument1 & " " & sLangStr2
                    WriteErrorToLogFile(Str, True)
                    mbErrorOccured = True
                    Exit Sub
                End If
                ' Tokens are written only into the last real slot. That holds right after the
                ' argument was appended, so an expression found earlier in the store keeps its
                ' existing tokens and is not parsed again.
                If ExpIndex = UBound(muaExpression) - 1 Then
                    For i = 0 To UBound(muaConTokenFunctions(Toki).uaArgument1Tokens) - 1
                        ReDim Preserve muaExpression(ExpIndex).uaExpressionParsing(i + 1)
                        sTokType = muaConTokenFunctions(Toki).uaArgument1Tokens(i).sTokenType
                        sToken = muaConTokenFunctions(Toki).uaArgument1Tokens(i).sToken
                        ElementIndex = 0
                        Select Case sTokType
                            Case "V" : AddNewVariable(sToken, ElementIndex)
                            Case "F"
                                AddNewFunction(sToken, ElementIndex)
                                ' Functions nested inside arguments only widen the end index.
                                ' The start index stays as set from the condition tokens.
                                If ElementIndex > miEndFunIndexOfCondition Then miEndFunIndexOfCondition = ElementIndex
                            Case ms_MATHOPERATOR : ElementIndex = GetMathOperatorIndex(sToken)
                            Case ms_LOGICALOPERATOR : ElementIndex = GetLogicalOperatorIndex(sToken)
                            Case ms_RELATIONOPERATOR : ElementIndex = GetRelationalOperatorIndex(sToken)
                            Case Else
                                'Do Nothing
                        End Select

                        With Me.muaExpression(ExpIndex)
                            .uaExpressionParsing(i).sElementType = sTokType
                            .uaExpressionParsing(i).iElementIndex = ElementIndex
                            If sTokType = "N" And IsNumeric(sToken) Then
                                .uaExpressionParsing(i).bCalculated = True
                                'Fill the immediately calculated value into the structure.
                                .uaExpressionParsing(i).nValue = moGlobalGen.CSng1(sToken)
                            End If
                        End With
                    Next 'End For (Filling the Tokens of the condition into the structure)
                    ' The argument text is written again after its tokens are filled, so the
                    ' entry holds the text that matches those tokens.
                    muaExpression(ExpIndex).sExpression = sArgument1
                End If

                ' Argument 0 always refers to an expression entry through its index in the
                ' expression store, even when the argument is a plain number.
                With muaFunctionDetails(FunIndex).uaArgumentDetails(0)
                    .sElementType = "E"
                    .iElementIndex = ExpIndex
                    'Should check for immediate calculated value of the arguments 1 and 2
                    If muaExpression(ExpIndex).bCalculated = True Then
                        .nValue = muaExpression(ExpIndex).nValue
                        .bCalculated = True
                    ElseIf IsNumeric(sArgument1) Then
                        muaExpression(ExpIndex).nValue = moGlobalGen.CSng1(sArgument1)
                        muaExpression(ExpIndex).bCalculated = True
                        .nValue = muaExpression(ExpIndex).nValue
                        .bCalculated = True
                    End If
                End With

                sArgument2 = muaConTokenFunctions(Toki).sArgument2

                ExpIndex = 0
                AddNewExpression(sArgument2, ExpIndex)
                If miStartExpIndexOfCondition = -1 Then miStartExpIndexOfCondition = ExpIndex
                If ExpIndex > miEndExpIndexOfCondition Then miEndExpIndexOfCondition = ExpIndex
                If ExpIndex = 0 Then
                    'Not Allowed to have the parent expression as the child...it results in Infinite Loop
                    sLangStr1 = ExpSolGlobal.GetLangString(88)
                    sLangStr2 = ExpSolGlobal.GetLangString(89)
                    Str = sLangStr1 & " " & sArgument2 & " " & sLangStr2
                    WriteErrorToLogFile(Str, True)
                    mbErrorOccured = True
                    Exit Sub
                End If
                If ExpIndex = UBound(muaExpression) - 1 Then
                    For i = 0 To UBound(muaConTokenFunctions(Toki).uaArgument2Tokens) - 1
                        ReDim Preserve muaExpression(ExpIndex).uaExpressionParsing(i + 1)
                        sTokType = muaConTokenFunctions(Toki).uaArgument2Tokens(i).sTokenType
                        sToken = muaConTokenFunctions(Toki).uaArgument2Tokens(i).sToken
                        ElementIndex = 0
                        Select Case sTokType
                            Case "V" : AddNewVariable(sToken, ElementIndex)
                            Case "F"
                                AddNewFunction(sToken, ElementIndex)
                                If ElementIndex > miEndFunIndexOfCondition Then miEndFunIndexOfCondition = ElementIndex
                            Case ms_MATHOPERATOR : ElementIndex = GetMathOperatorIndex(sToken)
                            Case ms_LOGICALOPERATOR : ElementIndex = GetLogicalOperatorIndex(sToken)
                            Case ms_RELATIONOPERATOR : ElementIndex = GetRelationalOperatorIndex(sToken)
                            Case Else
                                'Do Nothing
                        End Select

                        With muaExpression(ExpIndex)
                            .uaExpressionParsing(i).sElementType = sTokType
                            .uaExpressionParsing(i).iElementIndex = ElementIndex
                            If sTokType = "N" And IsNumeric(sToken) Then
                                .uaExpressionParsing(i).bCalculated = True
                                'Fill the immediately calculated value into the structure.
                                .uaExpressionParsing(i).nValue = moGlobalGen.CSng1(sToken)
                            End If
                        End With
                    Next 'End For (Filling the Tokens of the condition into the structure)
                    muaExpression(ExpIndex).sExpression = sArgument2
                End If
                ' The second argument goes to entry 1. Entry 2 of the argument array is not
                ' filled here.
                With muaFunctionDetails(FunIndex).uaArgumentDetails(1)
                    .sElementType = "E"
                    .iElementIndex = ExpIndex
                    'Should check for immediate calculated value of the arguments 1 and 2
                    If muaExpression(ExpIndex).bCalculated = True Then
                        .nValue = muaExpression(ExpIndex).nValue
                        .bCalculated = True
                    ElseIf IsNumeric(sArgument2) Then
                        muaExpression(ExpIndex).nValue = moGlobalGen.CSng1(sArgument2)
                        muaExpression(ExpIndex).bCalculated = True
                        .nValue = muaExpression(ExpIndex).nValue
                        .bCalculated = True
                    End If
                End With
            Next 'End For (Filling the Token Functions of the condition into the structure)
        Catch exc As Exception
            moException.ShowMessage = True
            moException.HandleException(exc)
        End Try
    End Sub

#End Region

End Class
