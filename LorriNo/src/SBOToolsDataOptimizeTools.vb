Imports Microsoft.VisualBasic
Imports System
Partial Public Class SBOTools
    ''' <summary>
    ''' The explicit values keep the numbers stable if members are reordered.
    ''' </summary>
    Public Enum Sql_Object_Type
        Fonction = 0
        Procedure = 1
        Vue = 2
        Table = 3
        TableType = 4
    End Enum

    ''' <summary>
    ''' The implicit values are 0 to 3; reordering changes the stored numbers.
    ''' </summary>
    Public Enum enSQLSaveMode
        Local_Registre
        Global_Registre
        Database
        Auto
    End Enum

End Class
