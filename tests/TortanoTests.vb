Imports Xunit
Imports TORTANO

' The expression solver as 002 cImportExportFeeds uses it: values come through GetVariableValue.
Public Class TortanoTests
    ''' <summary>
    ''' WithEvents lets moSolver_GetVariableValue supply every variable value the solver asks for.
    ''' </summary>
    Private WithEvents moSolver As New C_ExpressionSolving("") With {.AllowBlankSpaces = True}
    ''' <summary>
    ''' The case-insensitive comparer lets "Mg" in an expression find the MG entry.
    ''' </summary>
    Private moValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"MG", "10"}, {"HOC", "100"}, {"A", "2"}, {"B", "3"}}

    Public Sub New()
        ' Reflection reaches TORTANO.cLangInitialize by name and points LanguageFilePath at the
        ' LanguageFile folder beside the test assembly.
        GetType(C_ExpressionSolving).Assembly.GetType("TORTANO.cLangInitialize").GetProperty("LanguageFilePath").SetValue(Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TortanoTests).Assembly.Location), "LanguageFile"))
    End Sub

    Private Sub moSolver_GetVariableValue(ByVal sVariableName As String, ByRef sVariableValue As String) Handles moSolver.GetVariableValue
        ' A name missing from moValues throws from the dictionary lookup.
        sVariableValue = moValues(sVariableName)
    End Sub

    ''' <summary>
    ''' Validates, sets and solves in that order, failing the test with the solver's error message
    ''' if solving fails.
    ''' </summary>
    Private Function Solve(ByVal sExpression As String) As String
        Assert.True(moSolver.IsValidExpression(sExpression))
        moSolver.Expression = sExpression
        Assert.True(moSolver.SolveExpression(), moSolver.ExpressionErrorMessage)
        Return moSolver.ExpressionResultValue
    End Function

    <Fact>
    Public Sub SolvesWithPrecedenceBracketsAndDecimals()
        ' 0.006*100 = 0.6, then 10-0.6 = 9.4.
        Assert.Equal("9.4", Solve("Mg-(0.006*HOC)"))
        ' The names come back upper-cased, ending in a Nothing entry.
        Assert.Equal({"MG", "HOC", Nothing}, moSolver.GetArrayOfVariables())
        ' 4^2 = 16, times 3 is 48, plus 2 is 50.
        Assert.Equal("50", Solve("2+3*4^2"))
        Assert.Equal("3.75", Solve("1.5*(A+0.5)"))
    End Sub

    <Fact>
    Public Sub SolvesMaxMinRound()
        Assert.Equal("4", Solve("MAX(A,B)+MIN(1,2)"))
        Assert.Equal("3.33", Solve("ROUND(10/3,2)"))
    End Sub

    <Fact>
    Public Sub RejectsUnbalancedBracket()
        Assert.False(moSolver.IsValidExpression("(MG+1"))
        Assert.Contains("bracket", moSolver.ExpressionErrorMessage, StringComparison.OrdinalIgnoreCase)
        ' A closing bracket without an opening one is refused too.
        Assert.False(moSolver.IsValidExpression("MG+1)"))
    End Sub

    ' In a condition, a product whose right operand is a parenthesized sum is solved as a whole
    ' (2*(3+1) = 8) before the relation decides whether the expression is solved.
    <Fact>
    Public Sub Condition_ParenthesizedRightOperand_SolvedBeforeRelation()
        moSolver.Condition = "A*(B+1)>7"
        Assert.Equal("2", Solve("A"))
        moSolver.Condition = "A*(B+1)<7"
        moSolver.Expression = "A"
        ' 2*(3+1) = 8 is not below 7, so solving fails and leaves a blank result.
        Assert.False(moSolver.SolveExpression())
        Assert.Equal("", moSolver.ExpressionResultValue)
    End Sub
End Class
