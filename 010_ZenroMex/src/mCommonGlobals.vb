' Declares enumerations shared across the program for text alignment, the kind of database command
' to run, the database back end, and a record's edit state.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Public Module mCommonGlobals

#Region " Enums"
    Enum Alignments
        LeftAlign = 1
        CenterAlign = 2
        RightAlign = 3 ' to accomadate number fields
    End Enum

    Enum CommandType
        ExecuteReader = 1
        ExecuteScalar = 2
        ExecuteNonQuery = 3
    End Enum

    Enum DataSourceType
        ''' <summary>
        ''' Zero means no source has been chosen yet, which is also what an unassigned
        ''' DataSourceType variable holds.
        ''' </summary>
        NotSet = 0
        SQLServer = 1
        Access = 2
    End Enum


    Enum ModifyStatus
        NEW_RCD = 1
        OLD_RCD = 2
        MOD_RCD = 3
        DEL_RCD = 4
    End Enum

#End Region


End Module
