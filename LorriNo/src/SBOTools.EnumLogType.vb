' Lists the logging levels, from no logging to logging everything.
Partial Public Class SBOTools
    Public Enum EnumLogType
        LogNone
        LogError
        LogWarningAndError
        LogAll
    End Enum


End Class
