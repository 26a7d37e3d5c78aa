' Shared enumerations for data source kinds, alignments, command execution modes and record
' modification states, each with explicit integer values.
Option Explicit On


Public Module mCommonGlobals

    Public Enum DataSourceType
        ''' <summary>
        ''' Zero is the default value of an unassigned DataSourceType variable, so NotSet marks a
        ''' source that was never chosen.
        ''' </summary>
        NotSet = 0
        SQLServer = 1
        Access = 2
    End Enum

    Public Enum Alignments
        LeftAlign = 1
        CenterAlign = 2
        RightAlign = 3
    End Enum

    Public Enum CommandType
        ExecuteReader = 1
        ExecuteScalar = 2
        ExecuteNonQuery = 3
    End Enum

    Public Enum ModifyStatus
        NEW_RCD = 1
        OLD_RCD = 2
        MOD_RCD = 3
        DEL_RCD = 4
    End Enum

End Module
