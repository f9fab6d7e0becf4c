''' <summary>
''' Program-wide enumerations with fixed numeric values for record modification states, alignments,
''' command execution kinds and data source kinds; an unassigned DataSourceType variable defaults to
''' zero, which is NotSet.
''' </summary>
Public Module mCommonGlobals

    Public Enum ModifyStatus
        NEW_RCD = 1
        OLD_RCD = 2
        MOD_RCD = 3
        DEL_RCD = 4
    End Enum

    Public Enum Alignments
        LeftAlign = 1
        CenterAlign = 2
        RightAlign = 3
    End Enum

    Public Enum DataSourceType
        NotSet = 0
        SQLServer = 1
        Access = 2
        Oracle = 3
    End Enum

    Public Enum CommandType
        ExecuteReader = 1
        ExecuteScalar = 2
        ExecuteNonQuery = 3
    End Enum

End Module
