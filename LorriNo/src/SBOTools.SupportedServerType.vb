Partial Public Class SBOTools
    ''' <summary>
    ''' SQL Server ou Hana
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SupportedServerType
        ''' <summary>
        ''' HANA is 0, so an unassigned variable of this type reads as HANA.
        ''' </summary>
        HANA
        MSSQL
        MSSQL_AND_HANA
    End Enum


End Class
