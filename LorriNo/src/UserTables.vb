' Keeps the state for building inserts into one user table: column and value fragments keyed by
' position, the table name, a fixed code size, and recordset and ADO connection slots.
Partial Public Class SBOTools
    Partial Public Class DI
        Partial Public Class UserTables

            Partial Public Class InsertManager

                Private InsertListColPart As New Generic.Dictionary(Of Integer, String)
                Private InsertValuesPart As New Generic.Dictionary(Of Integer, String)
                Private TableName As String
                Private CodeFixedSize As Integer = 0

                Private RunQuery_Tb As SAPquadaTec.Recordset = Nothing
                Private RunQuery_ADOcnSBO As ADODB.Connection = Nothing
                Private RunQuery_ADOTb As New ADODB.Recordset

                Public Sub New(ByVal pTableName As String, Optional ByVal CodeSizeFixed As Integer = 0)
                    ' Quotes, '@' and square brackets are stripped, so "[@MYTAB]" is stored as
                    ' "MYTAB".
                    TableName = pTableName.Replace("""", "").Replace("@", "").Replace("[", "").Replace("]", "")
                    CodeFixedSize = CodeSizeFixed
                End Sub
            End Class

        End Class
    End Class
End Class
