''' <summary>
''' Gathers the shared program identifier constant and the enumerations for color, report setup,
''' button placement and lookup choices. LogFilePath is write-only and only stores its value in the
''' public field gsLogFilePath, so reading the path goes through that field, which stays Nothing
''' until it is set. GetLangString forwards its argument unchanged to cLangInitialize.GetLangString
''' and returns that call's result.
''' </summary>
Public Module mGlobal

    Friend Const gsProgramId As String = "GENUT"

    Public Enum EnumColorSettings
        AlternateOddRowColor = 1
        AlternateEvenRowColor = 2
        SelectionForeColor = 3
        SelectionBackColor = 4
        ReadOnlyColumnForeColor = 5
        ReadOnlyColumnBackColor = 6
        SortedColumnHeaderColor = 7
        UnSortedColumnHeaderColor = 8
        TextboxForeColor = 9
        TextboxBackColor = 10
        ValueChangedColor = 11
        ActualAALevelBarColor = 12
        RecommLevelLineColor = 13
        DifferenceColor = 14
    End Enum
    Public gsLogFilePath As String
    Public WriteOnly Property LogFilePath() As String
        Set(ByVal Value As String)
            gsLogFilePath = Value
        End Set
    End Property

    Public Enum EnumReportSetupOptions
        UserName = 1
        HeaderInfo = 2
        CustomerLogo = 3
        HeaderFont = 4
        DetailFont = 5
        DisplayPageOptions = 6
    End Enum

    Public Enum SetButtonsPosition
        OnTop = 1
        OnBottom = 2
    End Enum

    Public Enum EnumLookupType
        Ingredient = 1
        Nutrient = 2
    End Enum

    Friend Function GetLangString(ByVal sStr As String) As String
        Return cLangInitialize.GetLangString(sStr)
    End Function

End Module
