' Wraps an ODBC data reader as a forward-only recordset. Open builds or takes a command, and
' MoveFirst executes it, reads the first row and points Fields at the new reader. After that, EOF
' tells whether a current row exists and MoveNext advances. Item and Fields return clsField
' objects that read the current row of the reader each time Value is asked for. The command is
' kept so MoveFirst can run it again, and so RecordCount can rerun its text inside a COUNT query.
Imports System.Data.Odbc
Public Class ADONET_ODBCRecordset
    ''' <summary>
    ''' Starts True, so a recordset that was never opened reports no current row.
    ''' </summary>
    Private _EOF As Boolean = True
    Private MyDataReader As OdbcDataReader
    Private MyCmd As OdbcCommand
    Public LastError As String = ""
    ''' <summary>
    ''' Built while MyDataReader is still Nothing, so it has no reader until MoveFirst calls SetTb;
    ''' it can only be used after a successful Open.
    ''' </summary>
    Public Fields As New clsFields(MyDataReader)

    Public ReadOnly Property DataReader() As OdbcDataReader
        Get
            Return MyDataReader
        End Get
    End Property

    Public ReadOnly Property Command() As OdbcCommand
        Get
            Return MyCmd
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return _EOF
        End Get
    End Property

    ''' <summary>
    ''' Resolves the column name through GetOrdinal on the current reader, so it needs an open
    ''' reader.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pFieldName As String) As clsField
        Get
            Return New clsField(MyDataReader, MyDataReader.GetOrdinal(pFieldName))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pIndexField As Integer) As clsField
        Get
            Return New clsField(MyDataReader, pIndexField)
        End Get
    End Property

    ''' <summary>
    ''' Has no Try block, so errors from building or executing the command reach the caller; when it
    ''' returns, it returns True.
    ''' </summary>
    Public Function Open(ByVal pReqSql As String, ByVal pCnx As OdbcConnection, Optional pCurrentTransaction As OdbcTransaction = Nothing) As Boolean
        If Not MyDataReader Is Nothing AndAlso Not MyDataReader.IsClosed Then
            Me.Close()
        End If
        MyCmd = New OdbcCommand(pReqSql, pCnx, pCurrentTransaction)
        ' Executes the command and loads the first row, so the caller reads fields before its
        ' first MoveNext.
        MoveFirst()
        Return True
    End Function

    Public Function Open(ByVal pCmd As OdbcCommand) As Boolean
        Try
            MyCmd = pCmd
            MoveFirst()
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    Public ReadOnly Property RecordCount() As Long
        Get
            ' Counts by running a second query on the command's connection: for command text
            ' SELECT a FROM t, the text sent is SELECT COUNT(*) FROM (SELECT a FROM t)vRowCount.
            Return ADONETTools.GetSelect(MyCmd.Connection, "SELECT COUNT(*) FROM (" & MyCmd.CommandText & ")vRowCount", "")
        End Get
    End Property

    ''' <summary>
    ''' Returns False only when Read throws, with the message in LastError; running out of rows
    ''' still returns True and shows through EOF.
    ''' </summary>
    Public Function MoveNext() As Boolean
        Try
            _EOF = If(MyDataReader.Read(), False, True)
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Data readers only go forward, so returning to the first row means closing the current reader
    ''' and executing the command again. Fields is repointed to the new reader, while clsField
    ''' objects taken earlier still hold the old one.
    ''' </summary>
    Public Sub MoveFirst()
        If Not MyDataReader Is Nothing AndAlso Not MyDataReader.IsClosed Then
            Me.Close()
        End If

        MyDataReader = MyCmd.ExecuteReader()
        _EOF = If(MyDataReader.Read(), False, True)
        Fields.SetTb(MyDataReader)
    End Sub

    Public Function Close() As Boolean
        Try
            MyDataReader.Close()
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    <System.Reflection.DefaultMember("Value")>
    Public Class clsField
        Private Tb As OdbcDataReader
        Private FieldIndex As Integer

        Public Sub New(ByVal pTb As OdbcDataReader, ByVal pFieldIndex As Integer)
            Tb = pTb
            FieldIndex = pFieldIndex
        End Sub

        Public Sub SetTb(ByVal pTb As OdbcDataReader)
            Tb = pTb
        End Sub

        Public Sub SetField(ByVal pFieldIndex As Integer)
            FieldIndex = pFieldIndex
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return Tb.Item(FieldIndex)
            End Get
        End Property

        Public ReadOnly Property Type() As String
            Get
                Return Tb.GetDataTypeName(FieldIndex)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Tb.GetName(FieldIndex)
            End Get
        End Property

        Public ReadOnly Property DefinedSize() As Integer
            Get
                ' Takes the size from inside the parentheses of the type name: for VARCHAR(50),
                ' "(" is at 7 and ")" at 10, so the substring from 8 of length 2 is 50, converted
                ' to Integer on return. CHAR without parentheses gives 1, and a name without
                ' uppercase CHAR gives -1.
                Dim pType As String = Tb.GetDataTypeName(FieldIndex)
                If pType.Contains("CHAR") Then
                    If pType.Contains("(") Then
                        Return pType.Substring(pType.IndexOf("(") + 1, pType.IndexOf(")") - (pType.IndexOf("(") + 1))
                    Else
                        Return 1
                    End If
                Else
                    Return -1
                End If
            End Get
        End Property

        ''' <summary>
        ''' Bracketed so the name GetType can be reused; it returns a clsFieldType bound to the same
        ''' reader and column index.
        ''' </summary>
        Public ReadOnly Property [GetType]() As clsFieldType
            Get
                Return New clsFieldType(Tb, FieldIndex)
            End Get
        End Property

        Public Class clsFieldType
            Private Tb As OdbcDataReader
            Private FieldIndex As Integer

            Public Sub New(ByVal pTb As OdbcDataReader, ByVal pFieldIndex As Integer)
                Tb = pTb
                FieldIndex = pFieldIndex
            End Sub

            Public ReadOnly Property Name() As String
                Get
                    Return Tb.GetDataTypeName(FieldIndex)
                End Get
            End Property
        End Class
    End Class

    Public Class clsFields
        Private Tb As OdbcDataReader
        Public Sub New(ByVal pTb As OdbcDataReader)
            Tb = pTb
        End Sub

        Public Sub SetTb(ByVal pTb As OdbcDataReader)
            Tb = pTb
        End Sub

        Default Public ReadOnly Property Item(ByVal pFieldName As String) As clsField
            Get
                Return New clsField(Tb, Tb.GetOrdinal(pFieldName))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal pIndexField As Integer) As clsField
            Get
                Return New clsField(Tb, pIndexField)
            End Get
        End Property

        Public ReadOnly Property Count() As Long
            Get
                Return Tb.FieldCount
            End Get
        End Property
    End Class
End Class
