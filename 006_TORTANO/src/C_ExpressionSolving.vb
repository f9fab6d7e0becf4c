Option Compare Text
Option Explicit On

Partial Public Class C_ExpressionSolving

#Region "Precise reserved words"
    Private Const ms_EXPRESSION As String = "E"
    Private Const ms_FUNCTION As String = "F"
    Private Const ms_VARIABLE As String = "V"
    Private Const ms_NUMBER As String = "N"

    Private Const ms_MATHOPERATOR As String = "MO"
    Private Const ms_RELATIONOPERATOR As String = "RO"
    Private Const ms_LOGICALOPERATOR As String = "LO"

    Private Const ms_MAX_SYNTAX As String = "MAX("
    Private Const ms_MIN_SYNTAX As String = "MIN("
    Private Const ms_ROUND_SYNTAX As String = "ROUND("
    Private Const ms_SPACE As String = " "

#End Region

    Const ms_DEFAULT_ERROR_FILE As String = "ExpSolError.log"
    Const ms_DEFAULT_DEBUG_FILE As String = "ExpSolDebug.log"

    ''' <summary>
    ''' These values are upper array bounds, not counts: the math table has five entries (0 to 4),
    ''' logical three, relational six and reserved words six.
    ''' </summary>
    Const mi_MATH_OPERATORS As Short = 4
    Const mi_LOGICAL_OPERATORS As Short = 2
    Const mi_RELATION_OPERATORS As Short = 5
    Const mi_RESERVED_WORDS As Short = 5

    Private msExpressionCharSet As String
    Private msCondition As String
    Private msExpression As String
    Private msErrorLogFileName As String
    Private msDebugFileName As String

    Private msExpressionErrorMessage As String

    Private miErrorFileNum As Short
    Private miDebugFileNum As Short

    Private miStartFunIndexOfCondition As Short
    Private miEndFunIndexOfCondition As Short
    Private miStartExpIndexOfCondition As Short
    Private miEndExpIndexOfCondition As Short
    Private mbErrLogFileOpened As Boolean
    Private mbDebugFileOpened As Boolean
    Private msConditionCharSet As String
    Private msFirstCharSetExp As String
    Private mbAllVariablesSolved As Boolean
    Private mbAllFunctionsSolved As Boolean
    Private mbValidDecimalSymbol As Boolean
    Private mbErrorOccured As Boolean
    Private mbDoNotCloseDebugFile As Boolean
    Private mbFunctionFoundInExpression As Boolean
    Private mbFunctionFoundInCondition As Boolean
    Private mbDivisionByZeroFound As Boolean 'HANDLES VALIDITY OF DIVISION BY ZERO
    Private mbGenerateErrorLogFile As Boolean
    Private mbGenerateDebugFile As Boolean
    Private mbGenerateErrorEvents As Boolean
    Private mbAppendToErrorLogFile As Boolean
    Private mbAppendToDebugFile As Boolean
    Private mbKeepVariableValues As Boolean
    Private mbIgnoreDivByZeroValidity As Boolean

    Private muaMathsOperators() As ExpSolGlobal.OperatorDetails
    Private muaLogicalOperators() As ExpSolGlobal.OperatorDetails
    Private muaRelationalOperators() As ExpSolGlobal.OperatorDetails
    'USED TO ELIMINATE FUNCTIONS FROM EXPTOKENS AND VARIABLE LIST
    Private msaReservedWords() As String
    Private muaVariableDetails() As ExpSolGlobal.VariableDetails
    Private muaFunctionDetails() As ExpSolGlobal.FunctionDetails
    Private muaExpression() As ExpSolGlobal.ExpressionDetails
    Private muaExpressionTokens() As ExpSolGlobal.ExpTokenDetails
    Private muaConditionTokens() As ExpSolGlobal.ExpTokenDetails
    Private muaExpTokenFunctions() As ExpSolGlobal.TokenFunctionDetails
    Private muaConTokenFunctions() As ExpSolGlobal.TokenFunctionDetails
    Private muCondition As ExpSolGlobal.ExpressionDetails

    Public Event GetVariableValue As GetVariableValueEventHandler
    Public Event ShowProcessingStatus As ShowProcessingStatusEventHandler

    Private muaVariableRules() As ExpSolGlobal.VariableRules
    Private msaVarNameOpeningChars() As String
    Private miVariableRulesCount As Short
    Const miUB_VAROPEN_CHARS As Short = 4
    Private msClientConfigPath As String

    Dim moLanguage As cLangInitialize
    Private moGlobalGen As PriroZo.cGlobalGen
    Private moException As cException
#Region " ExpressionSolving Document (Properties Section) "
#Region "Sets Append to DebugFile"
    '''<Description>
    '''Get sets Value that specify whether or not the debug file should be appended to
    '''</Description>
    Public WriteOnly Property AppendToDebugFile() As Boolean
        Set(ByVal bAppend As Boolean)
            mbAppendToDebugFile = bAppend
        End Set
    End Property
#End Region
#Region "Sets Append to ErrorLogFile"
    '''<Description>
    '''Get sets Value that specify whether or not the log file should be appended to
    '''</Description>
    Public WriteOnly Property AppendToErrorLogFile() As Boolean
        Set(ByVal bAppend As Boolean)
            mbAppendToErrorLogFile = bAppend
        End Set
    End Property
#End Region
#Region "Sets Condition"
    '''<Description>
    '''Set the condition to be solved
    '''</Description>
    Public WriteOnly Property Condition() As String
        Set(ByVal sCondition As String)
            ' The previous result and error are cleared. The variable list is reset unless
            ' KeepVariableValues is already True, so that property must be set before the
            ' condition.
            msExpressionErrorMessage = ""
            msExpressionResultValue = ""
            If Not mbKeepVariableValues Then
                ReDim muaVariableDetails(0)
            End If
            msCondition = sCondition
        End Set

    End Property
#End Region
#Region "Sets GenerateErrorLogFile"
    '''<Description>
    '''Sets value that specifies whether to generate an error log file
    '''</Description>
    Public WriteOnly Property GenerateErrorLogFile() As Boolean
        Set(ByVal bErrorLogFile As Boolean)
            mbGenerateErrorLogFile = bErrorLogFile
        End Set
    End Property
#End Region
#Region "Sets GenerateDebugFile"
    '''<Description>
    '''Sets value that specifies whether to generate a debug file
    '''</Description>
    Public WriteOnly Property GenerateDebugFile() As Boolean
        Set(ByVal bDebugFile As Boolean)
            mbGenerateDebugFile = bDebugFile
        End Set

    End Property
#End Region
#Region "Sets GenerateErrorEvents"
    '''<Description>
    '''Sets value that specifies whether to show error messages as events
    '''</Description>
    Public WriteOnly Property GenerateErrorEvents() As Boolean
        Set(ByVal bErrorEvents As Boolean)
            mbGenerateErrorEvents = bErrorEvents
        End Set

    End Property
#End Region
#Region "Sets ErrorLogFileName"
    '''<Description>
    '''Sets Name of error log file to be generated
    '''</Description>
    Public WriteOnly Property ErrorLogFileName() As String

        Set(ByVal sErrorLogFile As String)
            msErrorLogFileName = sErrorLogFile
        End Set

    End Property
#End Region
#Region "Sets DebugFileName"
    '''<Description>
    '''Sets Name of debug file to be generated
    '''</Description>
    Public WriteOnly Property DebugFileName() As String
        Set(ByVal sDebugFile As String)
            msDebugFileName = sDebugFile
        End Set

    End Property
#End Region
#Region "Sets KeepVariableValues"
    '''<Description>
    '''Sets value that specifies whether to retain values of variables encountered in the
    '''expressions that have been solved earlier
    '''</Description>
    Public WriteOnly Property KeepVariableValues() As Boolean
        Set(ByVal bKeepValue As Boolean)
            mbKeepVariableValues = bKeepValue
        End Set

    End Property
#End Region
#Region "Sets Expression"
    '''<Description>
    '''Set the expression to be solved
    '''</Description>
    Public WriteOnly Property Expression() As String
        Set(ByVal sExpression As String)
            ' The same reset applies as for Condition, so KeepVariableValues must be set before
            ' the expression to keep earlier variable values.
            msExpressionErrorMessage = ""
            msExpressionResultValue = ""
            If Not mbKeepVariableValues Then
                ReDim muaVariableDetails(0)
            End If
            msExpression = sExpression
        End Set
    End Property
#End Region
#Region "Sets or Gets Value that specify whether or ignore the Validity of DivisionByZero"
    '''<Description>
    '''Get sets Value that specify whether or not the Validity of DivisionByZero should be ignored(Good for Migration)
    '''</Description>
    Public WriteOnly Property IgnoreDivByZeroValidity() As Boolean
        Set(ByVal bIgnoreDivByZeroValidity As Boolean)
            mbIgnoreDivByZeroValidity = bIgnoreDivByZeroValidity
        End Set
    End Property
#End Region
#Region "Gets Expression Results"
    '''<Description>
    '''Get the results at the instant of solving the expression and is valid only for expression
    '''</Description>
    Private msExpressionResultValue As String
    Public ReadOnly Property ExpressionResultValue() As String
        Get
            Return msExpressionResultValue
        End Get
    End Property
#End Region

#Region "Gets ErrorMessage"
    '''<Description>
    '''Get the error message in case an error is encountered
    '''</Description>
    Public ReadOnly Property ExpressionErrorMessage() As String
        Get
            Return msExpressionErrorMessage
        End Get
    End Property
#End Region
#Region "Set FunctionArgument Separator"
    '''<Description>
    '''This is set with User specified Function Argument Separator.
    '''</Description>
    Public WriteOnly Property FunctionArgumentSeparator() As String
        Set(ByVal sFunctionArgumentSeparator As String)
            msFunctionArgumentSeparator = sFunctionArgumentSeparator

        End Set
    End Property


#End Region
#Region "Set AllowBlankSpaces"
    '''<Description>
    '''Sets value that specifies whether blank spaces are allowed in the expression
    '''</Description>
    Public WriteOnly Property AllowBlankSpaces() As Boolean
        Set(ByVal bAllowBlankSpaces As Boolean)
            mbAllowBlankSpaces = bAllowBlankSpaces
            ' Setting this property rebuilds every character set and operator table. It also sets
            ' both append flags back to True and clears the variable list and variable rules.
            ' FunctionArgumentSeparator must therefore be set before this property to take part in
            ' the character sets, and the append properties must be set after it.
            GetDefaultSettingsOfClass()
        End Set
    End Property
#End Region
#End Region

    Private msFunctionArgumentSeparator As String
    Private mbAllowBlankSpaces As Boolean

    'VARIABLE PARSING IN EXPRESSION
    Private msCharSetVariableName As String
    Private msLastCharSetExp As String
    Private msSpecialChars As String
    Private msOpeningVarNameChars As String
    Private msSetOfFirstCharOfVarName As String

#Region " ErrorMessages "
#Region "Gets the value of DecimalSymbol"
    '''<Description>
    '''Get the value of DecimalSymbol (Information about regional settings of the system)
    '''</Description>
    Private Function GetDecimalSymbol() As Boolean
        Dim lResult As Integer
        Dim sReturnedString As String
        Dim sLocaleInfo As String
        Const LOCALE_SDECIMAL As Integer = &HE       '  'decimal separator
        Const DECIMALSIZE As Short = 5
        Try
            GetDecimalSymbol = True
            sLocaleInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            lResult = Len(sLocaleInfo) + 1

            ' lResult counts a terminating null as GetLocaleInfo did, so 2 means exactly
            ' one symbol character, as with "." or ",".
            If lResult = 2 Then 'expected length has been returned , so decimal value is as return
                gsDecimalSymbol = Left(sLocaleInfo, 1)
            Else
                ' A return of 0 means the locale call failed, so gsDecimalSymbol keeps whatever
                ' value it had before.
                If lResult = 0 Then 'Returned error 
                    sReturnedString = GetLangString(15)
                Else
                    ' A symbol longer than one character is still stored, keeping lResult - 1
                    ' characters without the null, but the method returns False. For example, a
                    ' return of 3 keeps two characters.
                    gsDecimalSymbol = Left(sLocaleInfo, lResult - 1)

                    ' "Invalid Regional Settings"
                    sReturnedString = GetLangString(16) & gsDecimalSymbol
                End If

                If mbGenerateErrorLogFile Then
                    WriteErrorToLogFile(sReturnedString)
                End If
                GetDecimalSymbol = False
            End If
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function

#End Region
#End Region
#Region "Initialize"
    Private Sub Class_Initialize_Renamed()
        GetDefaultSettingsOfClass()
    End Sub

    Public Sub InitLanguage()
        moLanguage = New cLangInitialize
        cLangInitialize.ClientConfigPath = msClientConfigPath
        If cLangInitialize.LoadLanguage = False Then
            MsgBox("Language Not Loaded")
        End If
    End Sub
#End Region
#Region "Set Default Properties"
    Private Sub GetDefaultSettingsOfClass()
        Try
            moGlobalGen = New PriroZo.cGlobalGen
            mbValidDecimalSymbol = GetDecimalSymbol()
            ' When the decimal symbol is invalid, the method leaves before any character set or
            ' operator table is built, so those keep their earlier contents.
            If Not mbValidDecimalSymbol Then
                ' The error is written even when GenerateErrorLogFile is off, so
                ' ExpressionErrorMessage is always set. Both files are closed afterwards.
                WriteErrorToLogFile(GetLangString(17), True)
                Exit Sub
            End If

            msSpecialChars = "_$#[]~:" 'Variable name characters can be "_", "$", "#", "["
            msOpeningVarNameChars = "$#[~"
            'ADD Function argument separator to msExpressionCharSet.
            If gsDecimalSymbol = "." Then
                ' With "." as the decimal symbol the set is fixed and already holds ",", "." and
                ' ";". The separator property is not used here.
                msExpressionCharSet = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890+-*/^,().;" & msSpecialChars
            Else
                ' The regional decimal symbol and the argument separator are taken out of the
                ' variable-name characters, so neither can be read as part of a name.
                msSpecialChars = Replace(msSpecialChars, gsDecimalSymbol, "")
                msSpecialChars = Replace(msSpecialChars, msFunctionArgumentSeparator, "")
                msExpressionCharSet = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890+-*/^,();" & gsDecimalSymbol & msFunctionArgumentSeparator & msSpecialChars
            End If
            ' This is built before the blank-space step below, so conditions always accept spaces
            ' and the relational characters, whatever AllowBlankSpaces is.
            msConditionCharSet = msExpressionCharSet & "<>= " 'Added Space in condition character set

            ' An expression may start with a letter, digit, "(", a minus sign, the decimal symbol
            ' or a variable opening character.
            msFirstCharSetExp = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890(-" & gsDecimalSymbol & msOpeningVarNameChars

            If mbAllowBlankSpaces = True Then
                msFirstCharSetExp = msFirstCharSetExp & " "
                msExpressionCharSet = msExpressionCharSet & " "
                msCharSetVariableName = msCharSetVariableName & " "
            End If

            mbAppendToDebugFile = True
            mbAppendToErrorLogFile = True

            ReDim muaVariableDetails(0)
            FillLogicalOperatorsArray()
            FillMathOperatorsArray()
            FillRelationalOperatorsArray()
            FillReservedWordsArray()

            miVariableRulesCount = 0
            ReDim muaVariableRules(miVariableRulesCount)

            'VARIABLE RULES
            msSetOfFirstCharOfVarName = ""
            ' This is assigned after msSpecialChars has been reduced above, so the regional
            ' decimal symbol is never a name character.
            msCharSetVariableName = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890" & msSpecialChars

            'EXCLUDE REGIONAL DECIMAL AND SEPARATOR
            msLastCharSetExp = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890)" & msSpecialChars
            'FIX - ADD SPACE IN VARIABLE AND EXPRESSION CHARACTER SET TO ALLOW
            'BLANK SPACES IN EXPRESSION
            If mbAllowBlankSpaces = True Then
                msLastCharSetExp = msLastCharSetExp & " "
                msCharSetVariableName = msCharSetVariableName & " "
            End If

            ' Slot 0 is the empty string for a name with no opening character. Slots 1 to 4 hold
            ' the same characters as msOpeningVarNameChars, and 4 is the upper bound named by
            ' miUB_VAROPEN_CHARS.
            ReDim msaVarNameOpeningChars(miUB_VAROPEN_CHARS)
            msaVarNameOpeningChars(4) = "$"
            msaVarNameOpeningChars(3) = "#"
            msaVarNameOpeningChars(0) = ""
            msaVarNameOpeningChars(1) = "["
            msaVarNameOpeningChars(2) = "~"

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Sub
#End Region
    Public Function GetArrayOfVariables() As String()
        Dim iUBound As Short
        Dim saVariables() As String
        Dim i As Short
        ' The variable array always has at least slot 0, so the returned array has at least one
        ' element even when no variable was found.
        iUBound = CShort(UBound(muaVariableDetails))
        ReDim saVariables(iUBound)
        Try
            For i = 0 To iUBound
                saVariables(i) = muaVariableDetails(i).sVariableName
            Next
            Return CType(CopyArray(saVariables), String())

        Catch ex As Exception
            GetArrayOfVariables = CType(CopyArray(saVariables), String())
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function

#Region "Fills Math Operators Array"
    Private Sub FillMathOperatorsArray()
        Try

            ReDim muaMathsOperators(mi_MATH_OPERATORS)
            ' Priority 1 for + and -, 2 for * and /, and 3 for ^ means, for example, that 2+3*4^2
            ' is read as 2+(3*(4^2)) = 50.
            muaMathsOperators(0).sOperator = "+"
            muaMathsOperators(0).iPriority = 1
            muaMathsOperators(1).sOperator = "-"
            muaMathsOperators(1).iPriority = 1
            muaMathsOperators(2).sOperator = "*"
            muaMathsOperators(2).iPriority = 2
            muaMathsOperators(3).sOperator = "/"
            muaMathsOperators(3).iPriority = 2
            muaMathsOperators(4).sOperator = "^"
            muaMathsOperators(4).iPriority = 3

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Fills Relational Operators Array"
    Private Sub FillRelationalOperatorsArray()
        Try
            ReDim muaRelationalOperators(mi_RELATION_OPERATORS)
            ' Every relational operator has the same priority, so none of them binds more tightly
            ' than another.
            muaRelationalOperators(0).sOperator = "<"
            muaRelationalOperators(0).iPriority = 1
            muaRelationalOperators(1).sOperator = ">"
            muaRelationalOperators(1).iPriority = 1
            muaRelationalOperators(2).sOperator = "="
            muaRelationalOperators(2).iPriority = 1
            muaRelationalOperators(3).sOperator = "<>"
            muaRelationalOperators(3).iPriority = 1
            muaRelationalOperators(4).sOperator = "<="
            muaRelationalOperators(4).iPriority = 1
            muaRelationalOperators(5).sOperator = ">="
            muaRelationalOperators(5).iPriority = 1

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Fills Logical Operators Array"
    Private Sub FillLogicalOperatorsArray()
        Try
            ReDim muaLogicalOperators(mi_LOGICAL_OPERATORS)
            muaLogicalOperators(0).sOperator = "AND"
            muaLogicalOperators(0).iPriority = 1
            muaLogicalOperators(1).sOperator = "OR"
            muaLogicalOperators(1).iPriority = 1
            ' NOT has priority 2 and so binds before AND and OR, which share priority 1.
            muaLogicalOperators(2).sOperator = "NOT"
            muaLogicalOperators(2).iPriority = 2

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Fills Reserved Words Array"
    'USED FOR ELIMINATING FUNCTIONS FROM VARIABLE LIST
    Private Sub FillReservedWordsArray()
        Try
            ' Function names are listed here together with the logical operators, so that none of
            ' these words is taken as a variable name.
            ReDim msaReservedWords(mi_RESERVED_WORDS)
            msaReservedWords(0) = "AND"
            msaReservedWords(1) = "OR"
            msaReservedWords(2) = "NOT"
            msaReservedWords(3) = "MIN"
            msaReservedWords(4) = "MAX"
            msaReservedWords(5) = "ROUND"

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Initiating Variables"
    Private Sub InitVariables()
        Try
            With muCondition
                .bCalculated = False
                .nValue = 0
                .sCondition = ""
                .sExpression = ""
                ReDim .uaExpressionParsing(0)
            End With
            ReDim muaExpression(0)
            ReDim muaFunctionDetails(0)
            ' Three argument slots (0 to 2) are prepared for the first function entry.
            ReDim muaFunctionDetails(0).uaArgumentDetails(2)
            If Not mbKeepVariableValues Then
                ReDim muaVariableDetails(0)
            End If
            mbErrorOccured = False
            mbAllVariablesSolved = False
            mbAllFunctionsSolved = False
            mbFunctionFoundInExpression = False
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
#End Region
#Region "Removes All white spaces from Expression"
    Private Function RemoveAllWhiteSpaces(ByVal sString As String) As String
        Dim sWhiteSpaceRemoved As String
        sWhiteSpaceRemoved = ""

        Try

            ' Concatenating with an empty string turns a Nothing argument into "", so Replace
            ' always receives a string.
            sString = sString + ""
            sString = Replace(sString, " ", "")

            sWhiteSpaceRemoved = sString
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
        Return sWhiteSpaceRemoved
    End Function

#End Region
#Region "Removes Extra blank spaces"
    Private Function RemoveExtraWhiteSpaces(ByVal sString As String) As String
        Dim iStringLenght As Short
        RemoveExtraWhiteSpaces = ""

        Try

            sString = sString + ""
            sString = Trim(sString)


            iStringLenght = 0

            ' Each Replace pass halves runs of spaces, so the loop repeats until no double space
            ' is left. For example, four spaces become two and then one.
            iStringLenght = InStr(1, sString, ms_SPACE + " ")
            Do Until iStringLenght <= 0
                sString = Replace(sString, ms_SPACE + " ", ms_SPACE)
                iStringLenght = InStr(1, sString, ms_SPACE + " ")
            Loop

            RemoveExtraWhiteSpaces = sString
            Return RemoveExtraWhiteSpaces
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

#End Region
#Region "Replaces Square brackets"
    Private Function ReplaceSquareBracket(ByVal sString As String) As String
        ReplaceSquareBracket = ""

        Try

            ' Square brackets become parentheses, so "[A+B]" is read as "(A+B)".
            sString = sString + ""
            sString = Replace(sString, "[", "(")
            sString = Replace(sString, "]", ")")

            ReplaceSquareBracket = sString
            Return ReplaceSquareBracket

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function
#End Region
#Region "Calculates Maximum"
    Private Function GetMax(ByVal nArguemnt1 As Single, ByVal nArgument2 As Single) As Single
        Dim nMaxValue As Single
        Try

            nMaxValue = nArguemnt1
            ' When the two values are equal, the first argument is returned.
            If nMaxValue < nArgument2 Then
                nMaxValue = nArgument2
            End If

            GetMax = nMaxValue
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function
#End Region
#Region "Calculates Minimum"
    Private Function GetMin(ByVal nArguemnt1 As Single, ByVal nArgument2 As Single) As Single
        Dim nMinValue As Single
        Try
            nMinValue = nArguemnt1
            ' When the two values are equal, the first argument is returned.
            If nMinValue > nArgument2 Then
                nMinValue = nArgument2
            End If
            Return nMinValue
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function
#End Region
#Region "Calculates Round"
    Private Function GetRound(ByVal nNumber As Single, ByVal lPrecision As Integer) As Single
        Dim nReturnValue As Single
        Try
            nReturnValue = nNumber
            ' A negative precision leaves the number unrounded.
            If lPrecision >= 0 Then
                ' Math.Round rounds halves to the even digit, so ROUND(2.5, 0) gives 2 and
                ' ROUND(3.5, 0) gives 4. Precision above 15 throws, the handler runs, and the
                ' function then returns 0.
                nReturnValue = Math.Round(nReturnValue, lPrecision)
            End If

            Return nReturnValue
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Function
#End Region

#Region "Writes to Log File"
    Private Function WriteErrorToLogFile(ByVal sErrMessage As String, Optional ByVal bCloseFile As Boolean = False) As Boolean

        Try

            ' Every logged error becomes the text returned by ExpressionErrorMessage, replacing
            ' any earlier one.
            msExpressionErrorMessage = sErrMessage

            ' An empty status is raised first, so a listener clears its display before the message
            ' itself is raised from WriteDebugToFile.
            RaiseEvent ShowProcessingStatus("")
            ' The error is written to the debug file as well. bCloseFile closes that file too.
            WriteDebugToFile(sErrMessage, bCloseFile)
            mbErrorOccured = True
            WriteErrorToLogFile = False
            If mbGenerateErrorLogFile Then
                If Not mbErrLogFileOpened Then
                    mbErrLogFileOpened = OpenErrorLogFile()
                End If
                If mbErrLogFileOpened Then
                    PrintLine(miErrorFileNum, sErrMessage)
                    If bCloseFile Then
                        CloseErrorLogFile()
                    End If
                End If
            End If

            ' True is returned even when no log file is written because GenerateErrorLogFile is
            ' off or the file could not be opened.
            Return True
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try

    End Function

#End Region
#Region "Writes to Debub File"
    ' File debugging is an important implementation issue in asynchronous systems.
    ' In single-process designs there are numerous debugging tools that will help you easily trace, step into, and analyze processes. 
    ' Finding the cause of common problems such as race conditions or deadlocks is often difficult or even impossible. 
    ' However, by encoding a certain amount of information into a logfile that is written in real time as the process progresses, you can 
    ' get a good idea of the internal state of your system when problems occur. 
    ' The main difficulty with this logging strategy is that it takes memory, processor time, and disk space to store the log. 
    ' If you log a lot of information this storage resource will be correspondingly heavily used. In addition to the actual text you are 
    ' trying to write, a timestamp will often be recorded as well. Unfortunately this takes time as well as storage space. 
    ' One way to decrease the amount of resources used by the log is to only write information to it if a certain debug level is set. 
    ' This debug level can be pre-defined within your source code as a global constant, or it can be variable if it is set within a debug 
    ' configuration file or input from the user. By carefully adjusting the execution speed of your program you can often catch 
    ' asynchronous process bugs by viewing the log, but once again this is often annoying or simply not an option due to real-time requirements. 
    ' If you test your code as an independent task it will often work fine.
    ' <Description>
    ' bCloseFile as Boolean -- closes the debug file after writing
    ' caller: WriteErrorToLogFile
    ' </Description>
    Private Function WriteDebugToFile(ByVal sDebugMessage As String, Optional ByVal bCloseFile As Boolean = False) As Boolean

        ' Any failure makes the function return False without raising, so debug output never stops
        ' evaluation.
        On Error GoTo ErrHan
        If mbGenerateDebugFile Then
            If Not mbDebugFileOpened Then
                mbDebugFileOpened = OpenDebugFile()
            End If
            If mbDebugFileOpened Then
                PrintLine(miDebugFileNum, sDebugMessage)
                If bCloseFile Then
                    CloseDebugFile()
                End If
            End If
        End If
        ' When error events are on, every debug message is raised as a status event, whether or
        ' not a debug file is kept.
        If mbGenerateErrorEvents Then
            RaiseEvent ShowProcessingStatus(sDebugMessage)
        End If
        WriteDebugToFile = True
        Exit Function

ErrHan:
    End Function
#End Region
#Region "Opens ErrorLogFile"
    Private Function OpenErrorLogFile() As Boolean
        Dim sTitle As String
        Dim sStart As String
        Dim sLine As String
        Dim sFullMessage As String
        Dim sTempStr As String
        On Error GoTo Openerr
        ' An empty name, or one that CheckFile rejects, falls back to the default log file in the
        ' application folder.
        If msErrorLogFileName = "" Then
            msErrorLogFileName = GetAppPath(My.Application.Info.DirectoryPath) & ms_DEFAULT_ERROR_FILE
        Else
            If Not CheckFile(msErrorLogFileName, "", "") Then
                msErrorLogFileName = GetAppPath(My.Application.Info.DirectoryPath) & ms_DEFAULT_ERROR_FILE
            End If
        End If
        ' With appending off, the file is deleted each time it is opened. After CloseErrorLogFile,
        ' the next error therefore starts a new file.
        If Not mbAppendToErrorLogFile Then
            Call FileKill(msErrorLogFileName)
        End If
        sTempStr = GetLangString(18)
        sStart = sTempStr
        sLine = New String("-"c, 80)
        sTitle = Trim(My.Application.Info.Title)
        If sTitle = "" Then
            sTempStr = GetLangString(19)
            sTitle = sTempStr
        End If
        sTempStr = GetLangString(20)
        sFullMessage = sStart & vbCrLf & sLine & vbCrLf & sTitle & vbCrLf & vbCrLf & GetLangString(20) & " " & Now & vbCrLf & _
        GetLangString(21) & " " & sTitle & vbCrLf & sLine
        ' FreeFile supplies the next unused file number. It is kept, so that later writes and the
        ' close use the same file.
        miErrorFileNum = CShort(FreeFile())
        ' Append mode creates the file if it is missing, so this also covers the deleted file.
        FileOpen(miErrorFileNum, msErrorLogFileName, OpenMode.Append)
        mbErrLogFileOpened = True
        PrintLine(miErrorFileNum, sFullMessage)
        OpenErrorLogFile = True
        Exit Function
' Any failure while opening leaves the function returning False, and the caller then skips
' writing.
Openerr:
    End Function
#End Region
#Region "Opens DebugFile"
    Private Function OpenDebugFile() As Boolean
        On Error GoTo Openerr
        Dim sTitle As String
        Dim sStart As String
        Dim sLine As String
        Dim sFullMessage As String
        Dim sTempStr As String
        ' An empty name, or one that CheckFile rejects, falls back to the default debug file in
        ' the application folder.
        If msDebugFileName = "" Then
            msDebugFileName = GetAppPath(My.Application.Info.DirectoryPath) & ms_DEFAULT_DEBUG_FILE
        Else
            If Not CheckFile(msDebugFileName, "", "") Then
                msDebugFileName = GetAppPath(My.Application.Info.DirectoryPath) & ms_DEFAULT_DEBUG_FILE
            End If
        End If
        ' With appending off, the file is deleted on every open. A close followed by a new message
        ' therefore drops what was written before.
        If Not mbAppendToDebugFile Then
            Call FileKill(msDebugFileName)
        End If
        sTempStr = GetLangString(22)
        sStart = sTempStr
        sLine = New String("-"c, 80)
        sTitle = Trim(My.Application.Info.Title)
        If sTitle = "" Then
            sTempStr = GetLangString(19)
            sTitle = sTempStr
        End If
        sFullMessage = sStart & vbCrLf & sLine & vbCrLf & sTitle & vbCrLf & vbCrLf & GetLangString(20) & " " & Now & vbCrLf & _
        GetLangString(21) & " " & sTitle & vbCrLf & sLine
        miDebugFileNum = CShort(FreeFile())
        FileOpen(miDebugFileNum, msDebugFileName, OpenMode.Append)
        mbDebugFileOpened = True
        PrintLine(miDebugFileNum, sFullMessage)
        OpenDebugFile = True
        Exit Function
' Any failure while opening returns False, and WriteDebugToFile then skips the write.
Openerr:

    End Function
#End Region
#Region "Closes Error Log File"
    Private Function CloseErrorLogFile() As Boolean
        On Error GoTo CloseErr
        ' The open flag is cleared after closing, so the next write reopens the file and writes
        ' its header again.
        If mbErrLogFileOpened Then
            FileClose(miErrorFileNum)
            CloseErrorLogFile = True
            mbErrLogFileOpened = False
        End If
        Exit Function
CloseErr:
    End Function
#End Region
#Region "Closes Debug File"
    Private Function CloseDebugFile() As Boolean

        On Error GoTo CloseErr

        ' The open flag is cleared after closing, so the next write reopens the file and writes
        ' its header again.
        If mbDebugFileOpened Then
            FileClose(miDebugFileNum)
            CloseDebugFile = True
            mbDebugFileOpened = False
        End If

        Exit Function
CloseErr:

    End Function
#End Region

End Class
