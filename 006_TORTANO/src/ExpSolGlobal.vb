' Declares the record types the expression solver and its tokenizer fill and link by index, along
' with the language and locale globals of the module. It also provides small helpers for paths and
' files, and routes language lookups to cLangInitialize. Parsed elements refer to variable,
' function or expression tables through iElementIndex, and each table entry records a value and
' whether it has been calculated.
Option Compare Text
Option Strict Off
Option Explicit On

Module ExpSolGlobal

    ''' <summary>
    ''' One parsed element. sElementType holds a code such as "N", "V" or "F", and iElementIndex
    ''' points into the variable or function table for "V" and "F".
    ''' </summary>
    Structure ExpressionDistribution
        Dim sElementType As String
        Dim iElementIndex As Short
        Dim nValue As Single
        Dim bCalculated As Boolean
    End Structure

    Structure FunctionDetails
        Dim sFunctionName As String
        ''' <summary>
        ''' EvaluateFunction reads elements 0 and 1 of this array as the first and second argument.
        ''' </summary>
        Dim uaArgumentDetails() As ExpressionDistribution
        Dim nValue As Single
        Dim bCalculated As Boolean
    End Structure

    Structure VariableDetails
        Dim sVariableName As String
        Dim sValueFromUser As String
        Dim sElementType As String
        ''' <summary>
        ''' For a variable, this is the index of the expression in muaExpression that it belongs to.
        ''' </summary>
        Dim iElementIndex As Short
        Dim nValue As Single
        Dim bCalculated As Boolean
    End Structure

    Structure ExpressionDetails
        Dim sExpression As String
        Dim sCondition As String
        Dim uaExpressionParsing() As ExpressionDistribution
        Dim nValue As Single
        Dim bCalculated As Boolean
    End Structure

    Structure VariableRules
        Dim sPrefix As String
        ''' <summary>
        ''' Both fields hold VariableEnclosingCharSet values.
        ''' </summary>
        Dim iOpeningChar As Short
        Dim iClosingChar As Short
    End Structure

    Structure TokenFunctionDetails
        Dim sFunction As String
        Dim sArgument1 As String
        Dim sArgument2 As String
        ''' <summary>
        ''' Token lists for the two arguments of a two-argument function call.
        ''' </summary>
        Dim uaArgument1Tokens() As ExpTokenDetails
        Dim uaArgument2Tokens() As ExpTokenDetails
    End Structure

    Structure OperatorDetails
        Dim sOperator As String
        Dim iPriority As Short
    End Structure

    Structure ExpTokenDetails
        Dim sToken As String
        Dim sTokenType As String
    End Structure

    Public gnCurLangPtr As Short
    Public glLangCnt As Short

    Public gsLangFile As String
    Public gsToolLangFile As String

    Public LangArray() As String

    Public Const gsProgramId As String = "EXSOL"
    Public gsDecimalSymbol As String
    Public Const LOCALE_SDECIMAL As Short = 14 'decimal marker only
    Public Const CTRY_DEFAULT As Short = 0

    ''' <summary>
    ''' Uses the ANSI entry point, which writes into lpLCData. The caller must pass a string already
    ''' sized to cchData characters.
    ''' </summary>
    Public Declare Function GetLocaleInfo Lib "KERNEL32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer


    ''' <summary>
    ''' Returns the path with exactly one trailing backslash added if missing, for example "C:\App"
    ''' becomes "C:\App\". An empty input returns an empty string.
    ''' </summary>
    Public Function GetAppPath(ByVal sAppPath As String) As String
        Dim sPath As String = ""

        If sAppPath <> "" Then
            If Right(sAppPath, 1) = "\" Then
                sPath = sAppPath
            Else
                sPath = sAppPath & "\"
            End If
        End If

        GetAppPath = sPath
    End Function

    Public Sub FileKill(ByVal sFileName As String)

        On Error GoTo GUD_ERR_FileKill

        ' Any error from Kill, such as a missing file, is swallowed by the handler below.
        Kill(sFileName)

GUD_END_FileKill:

        Exit Sub

GUD_ERR_FileKill:

        Resume GUD_END_FileKill

    End Sub
    ''' <summary>
    ''' Splits a full path that contains a "." into folder and file name, for example
    ''' "C:\Data\in.txt" gives "C:\Data" and "in.txt". Without a "." the whole text is taken as the
    ''' folder. The function returns False and clears both outputs when the folder does not exist.
    ''' </summary>
    Public Function CheckFile(ByVal sCheckPath As String, ByRef sPath As String, ByRef sFileName As String) As Boolean

        On Error GoTo GUD_ERR_CheckFile

        CheckFile = True

        ' A name with a "." but no backslash leaves sPath and sFileName as the caller passed them.
        If InStr(sCheckPath, ".") <> 0 Then
            If InStr(sCheckPath, "\") <> 0 Then
                sPath = Left(sCheckPath, InStrRev(sCheckPath, "\") - 1)
                sFileName = Mid(sCheckPath, InStrRev(sCheckPath, "\") + 1)
            End If
        Else
            sPath = sCheckPath
        End If

        If Dir(sPath, FileAttribute.Directory) = "" Then
            sPath = ""
            sFileName = ""
            CheckFile = False
            GoTo GUD_END_CheckFile
        End If

        Exit Function


GUD_END_CheckFile:

        Exit Function

GUD_ERR_CheckFile:
        ' Error 52 resumes at the next statement. Any other error ends the function with CheckFile
        ' still True from its first assignment.
        If Err.Number = 52 Then
            Resume Next
        End If

    End Function
    Public Function GetLangString(ByRef sPtr As String) As String

        GetLangString = cLangInitialize.GetLangString(sPtr)
        Exit Function

    End Function

End Module

''' <summary>
''' CopyArray of the VB6 compatibility library, which is not to be had: a shallow copy of the array.
''' </summary>
Module VB6
    Public Function CopyArray(ByVal aSource As Array) As Array
        ' A Nothing source returns Nothing instead of throwing.
        Return If(aSource Is Nothing, Nothing, CType(aSource.Clone(), Array))
    End Function
End Module
