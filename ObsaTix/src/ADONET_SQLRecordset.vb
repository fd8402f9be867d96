' Wraps a SQL Server data reader as a forward-only recordset that opens on a passed connection or
' on DefaultCnx. Open reads the first row when there is one, MoveNext advances, and EOF reports
' when no current row remains. When a key has been set through K, Item passes each value through
' Objets.StrDecrypt before returning it.
Imports System.Data.SqlClient
Public Class ADONET_SQLRecordset
    Private _EOF As Boolean = True
    ''' <summary>
    ''' Becomes True once Read finds no more rows, so later MoveNext calls set EOF without reading
    ''' again.
    ''' </summary>
    Private _LastRec As Boolean = False
    Private Tb As SqlDataReader
    Public LastError As String = ""
    Private _K As String = ""
    Public DefaultCnx As SqlClient.SqlConnection = Nothing

    WriteOnly Property K
        Set(value)
            _K = value
        End Set
    End Property
    Public ReadOnly Property EOF()
        Get
            Return _EOF
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pFieldName As String)
        Get
            ' With an empty key the raw value comes back; otherwise the value is turned into text
            ' and passed with _K to Objets.StrDecrypt.
            If _K = "" Then
                Return Tb.Item(pFieldName)
            Else
                Return (Objets.StrDecrypt(Tb.Item(pFieldName).ToString, _K, False))
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pIndexField As Integer)
        Get
            If _K = "" Then
                Return Tb.Item(pIndexField)
            Else
                Return (Objets.StrDecrypt(Tb.Item(pIndexField).ToString, _K, False))
            End If
        End Get
    End Property


    ''' <summary>
    ''' Has no Try block, so errors propagate; when it returns, it returns True.
    ''' </summary>
    Public Function Open(ByVal pReqSql As String, Optional ByVal pCnx As SqlClient.SqlConnection = Nothing) As Boolean
        Dim pCmd As SqlClient.SqlCommand
        If pCnx Is Nothing Then
            pCmd = New SqlClient.SqlCommand(pReqSql, DefaultCnx)
        Else
            pCmd = New SqlClient.SqlCommand(pReqSql, pCnx)
        End If
        If Tb IsNot Nothing AndAlso Not Tb.IsClosed Then Tb.Close()
        Tb = pCmd.ExecuteReader()
        ' For two rows: Open reads row 1, the next MoveNext reads row 2, and the one after sees
        ' Read fail, so _LastRec and EOF both turn True.
        If Tb.HasRows Then
            _EOF = False
            _LastRec = False
            MoveNext()
        Else
            _EOF = True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same as the other Open, with the arguments in the opposite order.
    ''' </summary>
    Public Function Open(ByVal pCnx As SqlClient.SqlConnection, ByVal pReqSql As String) As Boolean
        Return Open(pReqSql, pCnx)
    End Function

    Public Function MoveNext() As Boolean
        If _LastRec Then
            _EOF = True
        Else
            _LastRec = If(Tb.Read(), False, True)
            _EOF = _LastRec
        End If
        Return True
    End Function


    Public Function Close() As Boolean
        Tb.Close()
        Return True
    End Function

    Public ReadOnly Property FieldsCount()
        Get
            Return Tb.FieldCount
        End Get
    End Property
End Class
