' Evaluates parsed expressions and conditions held in the class's tables (muaExpression,
' muCondition, muaVariableDetails, muaFunctionDetails). Elements in these tables point at one
' another by index and each carries a value and a calculated flag. The tokenizing helpers close a
' pending number or variable token and push it into the expression, condition or function-argument
' token arrays. CalculateConditionValues then copies computed variable and function values into
' the condition and reduces it through math, relational and logical operators, in that order.
' AddNewVariableRule registers variable naming rules and appends each rule's opening character to
' msSetOfFirstCharOfVarName.
Option Compare Text
Option Strict Off
Option Explicit On 

Imports PriroZo.cGlobalGen

Partial Public Class C_ExpressionSolving

    ''' <summary>
    ''' The value is passed ByRef so that a handler of the GetVariableValue event can hand back the
    ''' value for the named variable.
    ''' </summary>
    Public Delegate Sub GetVariableValueEventHandler(ByVal sVariableName As String, ByRef sVariableValue As String)
    Public Delegate Sub ShowProcessingStatusEventHandler(ByVal sStatus As String)

    'The end parentheses are necessary in these next 3 lines since MAX, MIN, and ROUND are
    'formerly parsed as variables

    'Array of variables and functions, will be set to expression and condition

    'Array of expression, condition and stacks

    'Error alert


    'Variable rules

    'Error Handler variables

    'allows for the expression solving module to
    'determine if a variable, relational operator, logical operators, etc. can
    'contain spaces, always set to false

    Public Enum VariableEnclosingCharSet
        ''' <summary>
        ''' Each value is used as an index into msaVarNameOpeningChars when a rule is added, and
        ''' AddNewVariableRule accepts only these five values.
        ''' </summary>
        ExpNone = 0
        ExpSquareBracket = 1
        ExpTilde = 2
        ExpHash = 3
        ExpDollar = 4
    End Enum

    ''' <summary>
    ''' Returns True only when no uncalculated variable is still used in the expression it belongs
    ''' to. The function returns False on the first such variable, after logging it, and also
    ''' returns False when an exception is caught.
    ''' </summary>
    Private Function AreValidVariableValues() As Boolean

        Dim bVarAreValid As Boolean = False

        Dim iVar As Short
        Dim iExpIndex As Short
        Dim iExpParseIndex As Short

        Dim iMinExpParseIndex, iMaxExpParseIndex As Short
        Dim sErrorMessage As String


        Try

            ' The scan stops one short of UBound because these arrays keep one spare element after
            ' the counted entries, as AddNewVariableRule's ReDim to the count shows for the rules
            ' array.
            iMaxExpParseIndex = UBound(muaVariableDetails) - 1

            For iVar = 0 To iMaxExpParseIndex

                If muaVariableDetails(iVar).bCalculated = False Then

                    ' iElementIndex of a variable is the index of the expression it belongs to, so
                    ' only that expression's parsed elements are searched.
                    iExpIndex = muaVariableDetails(iVar).iElementIndex
                    iMinExpParseIndex = UBound(muaExpression(iExpIndex).uaExpressionParsing) - 1


                    For iExpParseIndex = 0 To iMinExpParseIndex
                        ' A match is a variable element ("V") whose index points back at this
                        ' variable, meaning the expression still needs a value that was never
                        ' computed.
                        If (muaExpression(iExpIndex).uaExpressionParsing(iExpParseIndex).sElementType = "V" _
                            And muaExpression(iExpIndex).uaExpressionParsing(iExpParseIndex).iElementIndex = iVar) Then
                            sErrorMessage = ExpSolGlobal.GetLangString(109) & " " & muaVariableDetails(iVar).sVariableName
                            WriteErrorToLogFile(sErrorMessage, True)
                            ' Exit Function leaves the return value at its default, False.
                            Exit Function
                        End If
                    Next

                End If

            Next

            bVarAreValid = True

            AreValidVariableValues = bVarAreValid

        Catch ex As Exception
            ' Forcing ShowMessage on means a failure here is shown in a message box as well as
            ' logged, because cException logs by default.
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function
    ''' <summary>
    ''' Returns the result of a MIN, MAX or ROUND call as a string, using the two argument values
    ''' already stored for the function at iIndex.
    ''' </summary>
    Private Function EvaluateFunction(ByVal iIndex As Short) As String
        'Note: only tested with MIN and MAX functions

        Dim sEvaluateFunction As String = ""

        Dim iSecondArgument As Integer
        Dim nFirstArgument, nSecondArgument, nResultValue As Single
        Dim sFunctionName As String
        Dim sSyntax As String
        Try

            nResultValue = 0
            sSyntax = ""

            sFunctionName = muaFunctionDetails(iIndex).sFunctionName

            'Check if function is valid
            If Mid$(sFunctionName, 1, Len(ms_MIN_SYNTAX)) = ms_MIN_SYNTAX Then
                sSyntax = ms_MIN_SYNTAX
            ElseIf Mid$(sFunctionName, 1, Len(ms_MAX_SYNTAX)) = ms_MAX_SYNTAX Then
                sSyntax = ms_MAX_SYNTAX
            ElseIf Mid$(sFunctionName, 1, Len(ms_ROUND_SYNTAX)) = ms_ROUND_SYNTAX Then
                sSyntax = ms_ROUND_SYNTAX
            End If

            ' Both argument slots are read whatever the function is, so each function entry must
            ' hold at least two argument elements.
            nFirstArgument = muaFunctionDetails(iIndex).uaArgumentDetails(0).nValue
            nSecondArgument = muaFunctionDetails(iIndex).uaArgumentDetails(1).nValue

            ' An unrecognised name leaves sSyntax empty, no case runs and the result stays 0,
            ' which is returned as "0".
            Select Case sSyntax
                Case ms_MIN_SYNTAX
                    nResultValue = GetMin(nFirstArgument, nSecondArgument)
                Case ms_MAX_SYNTAX
                    nResultValue = GetMax(nFirstArgument, nSecondArgument)
                Case ms_ROUND_SYNTAX
                    ' For ROUND, the second argument is turned into a whole number and used as the
                    ' digit count.
                    iSecondArgument = moGlobalGen.CLng1(nSecondArgument)
                    nResultValue = GetRound(nFirstArgument, iSecondArgument)

            End Select

            ' With Option Strict Off, the Single is converted to text in the current culture, so
            ' the decimal separator follows the locale.
            sEvaluateFunction = nResultValue

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

        EvaluateFunction = sEvaluateFunction
    End Function

    ''' <summary>
    ''' Fills in the condition's variable and function elements from their computed values and then
    ''' evaluates the condition. Any missing value or failed evaluation stage sets mbErrorOccured,
    ''' and this routine never clears that flag.
    ''' </summary>
    Private Sub CalculateConditionValues()

        Dim bNotCalculated, bArithmeticBad As Boolean

        Dim iCond As Short
        Dim iIndex As Short
        Dim nBValue As Single
        Dim nFValue As Single

        Try


            ' The sub-expressions the condition depends on must be computed first. If that step
            ' reports an error, nothing below is attempted.
            Call CalculateConditionExpressionValues()

            'Check if all values were calculated
            If mbErrorOccured = True Then
                Exit Sub
            End If

            bNotCalculated = False
            iCond = UBound(muCondition.uaExpressionParsing) - 1
            For iIndex = 0 To iCond
                If muCondition.uaExpressionParsing(iIndex).bCalculated = False Then
                    ' Only variable and function elements take values from other tables. Numbers
                    ' and operators fall to Case Else and are left as they are.
                    Select Case muCondition.uaExpressionParsing(iIndex).sElementType
                        Case "V"
                            If muaVariableDetails(muCondition.uaExpressionParsing(iIndex).iElementIndex).bCalculated = True Then
                                nBValue = muaVariableDetails(muCondition.uaExpressionParsing(iIndex).iElementIndex).nValue
                                muCondition.uaExpressionParsing(iIndex).bCalculated = True
                                muCondition.uaExpressionParsing(iIndex).nValue = nBValue
                            Else
                                ' One uncalculated reference is enough to skip evaluation, but the
                                ' loop still copies every value that is available.
                                bNotCalculated = True
                            End If
                        Case "F"
                            If muaFunctionDetails(muCondition.uaExpressionParsing(iIndex).iElementIndex).bCalculated = True Then
                                nFValue = muaFunctionDetails(muCondition.uaExpressionParsing(iIndex).iElementIndex).nValue
                                muCondition.uaExpressionParsing(iIndex).bCalculated = True
                                muCondition.uaExpressionParsing(iIndex).nValue = nFValue
                            Else
                                bNotCalculated = True
                            End If
                        Case Else
                    End Select
                End If
            Next iIndex

            'Solve expression (only if all sub expression were calculated
            If bNotCalculated = False Then
                ' Despite its name, bArithmeticBad holds True when a stage succeeded. Each stage
                ' runs only if the one before it returned True, so arithmetic is reduced before
                ' comparisons, and comparisons before AND/OR/NOT.
                bArithmeticBad = EvaluateMathOperatorsFromCondition
                If bArithmeticBad = True Then
                    bArithmeticBad = EvaluateRelOperatorsFromCondition
                End If

                If bArithmeticBad = True Then
                    bArithmeticBad = EvaluateLogicalOperatorsFromCondition
                End If
            End If

            ' When a value was missing, bArithmeticBad is never assigned and stays False, so
            ' either test alone is enough to flag the error.
            If bNotCalculated = True Or bArithmeticBad = False Then
                mbErrorOccured = True
            End If

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Maps a token type code to its display name in the current language. Unknown codes are
    ''' returned unchanged, and an empty string is returned if an exception is caught.
    ''' </summary>
    Private Function GetNameOfTokenType(ByVal sTokenType As String) As String
        Dim sTokenTypeName As String = ""

        Dim sTokenTypeNameReturn As String

        Try

            sTokenTypeNameReturn = sTokenType

            Select Case sTokenType
                Case " "
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(114)
                Case "N"
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(115)
                Case "V"
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(116)
                Case "F"
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(117)
                Case ms_RELATIONOPERATOR
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(118)
                Case ms_LOGICALOPERATOR
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(119)
                Case ms_MATHOPERATOR
                    sTokenTypeNameReturn = ExpSolGlobal.GetLangString(120)
                Case Else
                    sTokenTypeNameReturn = sTokenType
            End Select

            sTokenTypeName = sTokenTypeNameReturn

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

        GetNameOfTokenType = sTokenTypeName
    End Function

    ''' <summary>
    ''' Registers a naming rule (prefix plus opening and closing character) and returns True only if
    ''' it was added. It returns False for a rule with no prefix and no enclosing characters, for
    ''' out-of-range enum values, for a rule already present, or when an exception is caught.
    ''' </summary>
    Public Function AddNewVariableRule(ByVal sPrefix As String, ByVal enumOpeningChar As VariableEnclosingCharSet, ByVal enumClosingChar As VariableEnclosingCharSet) As Boolean
        Dim bProceedWithAddVarRule As Boolean
        Dim iIndex As Short

        Try

            If sPrefix = "" And enumOpeningChar = VariableEnclosingCharSet.ExpNone And enumClosingChar = VariableEnclosingCharSet.ExpNone Then
                bProceedWithAddVarRule = False
            Else
                'check if opening and closing chars were initialized
                bProceedWithAddVarRule = True
                ' An enum parameter can carry any Short value through conversion, so both
                ' characters are checked against the defined members. The cases list the members
                ' and do nothing, and anything else rejects the rule.
                Select Case enumOpeningChar
                    Case VariableEnclosingCharSet.ExpNone, _
                        VariableEnclosingCharSet.ExpDollar, _
                        VariableEnclosingCharSet.ExpHash, _
                        VariableEnclosingCharSet.ExpSquareBracket, _
                        VariableEnclosingCharSet.ExpTilde
                    Case Else
                        bProceedWithAddVarRule = False
                End Select

                Select Case enumClosingChar
                    Case VariableEnclosingCharSet.ExpNone, _
                        VariableEnclosingCharSet.ExpDollar, _
                        VariableEnclosingCharSet.ExpHash, _
                        VariableEnclosingCharSet.ExpSquareBracket, _
                        VariableEnclosingCharSet.ExpTilde
                    Case Else
                        bProceedWithAddVarRule = False
                End Select

            End If


            If bProceedWithAddVarRule = True Then

                'check if rule is already defined
                For iIndex = 0 To miVariableRulesCount
                    If muaVariableRules(iIndex).sPrefix = sPrefix And _
                        muaVariableRules(iIndex).iOpeningChar = enumOpeningChar And _
                        muaVariableRules(iIndex).iClosingChar = enumClosingChar Then
                        bProceedWithAddVarRule = False
                        Exit For
                    Else
                        bProceedWithAddVarRule = True
                    End If
                Next

                If bProceedWithAddVarRule Then
                    'count new rule
                    miVariableRulesCount = miVariableRulesCount + 1

                    ' Example: with a count of 0, the count becomes 1, the array grows to two
                    ' elements (indexes 0 and 1) and the rule is written at index 0, leaving the
                    ' last element spare.
                    ReDim Preserve muaVariableRules(miVariableRulesCount)
                    iIndex = miVariableRulesCount - 1

                    muaVariableRules(iIndex).sPrefix = sPrefix
                    muaVariableRules(iIndex).iOpeningChar = enumOpeningChar
                    muaVariableRules(iIndex).iClosingChar = enumClosingChar

                    ' The opening character for the enum value is appended even when it is
                    ' ExpNone, whose entry is index 0 of msaVarNameOpeningChars.
                    msSetOfFirstCharOfVarName = msSetOfFirstCharOfVarName & msaVarNameOpeningChars(enumOpeningChar)
                End If
            End If

            AddNewVariableRule = bProceedWithAddVarRule


        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Closes the number or variable token being built when an expression token ends, validates it
    ''' and appends it with type "N" or "V". The matching ByRef flag is cleared only on success. If
    ''' neither flag is set, it returns True and does nothing.
    ''' </summary>
    Private Function CompletePrevTokenIsValidExpression(ByRef sToken As String, ByRef bNumberStart As Boolean, ByRef bVariableStart As Boolean) As Boolean

        Try
            CompletePrevTokenIsValidExpression = True

            ' The number flag is tested first, so if both flags were set, only the number is
            ' closed.
            If bNumberStart Then
                If IsValidNumber(sToken) = True Then
                    Call AddToExpTokensArray(sToken, "N")
                    bNumberStart = False
                Else
                    CompletePrevTokenIsValidExpression = False
                    Exit Function
                End If
            ElseIf bVariableStart Then
                If IsValidVariable(sToken) = True Then
                    Call AddToExpTokensArray(sToken, "V")
                    bVariableStart = False
                Else
                    CompletePrevTokenIsValidExpression = False
                    Exit Function
                End If
            End If

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function


    ''' <summary>
    ''' Works like the expression version but writes to the condition token array. A word token that
    ''' is OR, AND or NOT is stored as a logical operator instead of a variable.
    ''' </summary>
    Private Function CompletePrevTokenIsValidCondtion(ByRef sToken As String, ByRef bNumberStart As Boolean, ByRef bVariableStart As Boolean) As Boolean

        Try

            CompletePrevTokenIsValidCondtion = True

            If bNumberStart Then
                If IsValidNumber(sToken) = True Then
                    Call AddToConTokensArray(sToken, "N")
                    bNumberStart = False
                Else
                    CompletePrevTokenIsValidCondtion = False
                    Exit Function
                End If
            ElseIf bVariableStart Then
                ' Option Compare Text makes this test case-insensitive, so "and" or "Or" are also
                ' taken as operators.
                If sToken = "OR" Or sToken = "AND" Or sToken = "NOT" Then
                    Call AddToConTokensArray(sToken, ms_LOGICALOPERATOR)
                    bVariableStart = False
                ElseIf IsValidVariable(sToken) = True Then
                    Call AddToConTokensArray(sToken, "V")
                    bVariableStart = False
                Else
                    CompletePrevTokenIsValidCondtion = False
                    Exit Function
                End If
            End If


        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Closes a pending number or variable token inside a function call, passing bFromCondition
    ''' through so the token goes to the function entry at iIndex. The third argument to
    ''' AddToFunctionTokensArray is True until the argument separator has been seen and False after
    ''' it.
    ''' </summary>
    Private Function CompletePrevTokenIsValidFunctionsInExp(ByRef sToken As String, ByRef bSeparatorFound As Boolean, _
        ByRef bNumberStart As Boolean, ByRef bVariableStart As Boolean, _
        ByRef iIndex As Short, ByRef bFromCondition As Boolean) As Boolean

        Dim bRetVal As Boolean

        Try

            bRetVal = True

            If bNumberStart Then
                If IsValidNumber(sToken) = False Then
                    bRetVal = False
                    ' On an invalid token, the jump skips the add and leaves the start flag set,
                    ' so the caller sees both the False result and the still-open token.
                    GoTo CompleteTokenExit
                End If
                If bSeparatorFound Then
                    Call AddToFunctionTokensArray(sToken, "N", False, iIndex, bFromCondition)
                Else
                    Call AddToFunctionTokensArray(sToken, "N", True, iIndex, bFromCondition)
                End If
                bNumberStart = False
            ElseIf bVariableStart Then
                'Close variable
                If IsValidVariable(sToken) = False Then
                    bRetVal = False
                    GoTo CompleteTokenExit
                End If
                If bSeparatorFound Then
                    Call AddToFunctionTokensArray(sToken, "V", False, iIndex, bFromCondition)
                Else
                    Call AddToFunctionTokensArray(sToken, "V", True, iIndex, bFromCondition)
                End If
                bVariableStart = False
            End If

CompleteTokenExit:

            CompletePrevTokenIsValidFunctionsInExp = bRetVal


        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Each instance gets its own exception reporter, which logs without showing messages until a
    ''' routine turns messages on. The config path is stored before Class_Initialize_Renamed runs,
    ''' so it is already available there.
    ''' </summary>
    Public Sub New(ByVal sClientConfigPath As String)
        MyBase.New()

        moException = New cException
        ' Blank spaces are never allowed inside variables, operators and similar tokens.
        mbAllowBlankSpaces = False
        msClientConfigPath = sClientConfigPath
        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' The class handles its own GetVariableValue event with an empty body, so unless another
    ''' handler sets it, sVariableValue keeps whatever the caller passed in.
    ''' </summary>
    Private Sub C_ExpressionSolving_GetVariableValue(ByVal sVariableName As String, ByRef sVariableValue As String) Handles Me.GetVariableValue

    End Sub

End Class
