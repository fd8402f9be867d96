' Wraps an OLE DB data reader as a forward-only recordset. Each Open closes any reader still open,
' executes the command, reads the first row and points Fields at the new reader. EOF then shows
' whether a current row exists and MoveNext advances. Item returns raw column values, while Fields
' gives clsField objects that read the current row on demand. Open, MoveNext and Close catch
' exceptions, store the message in LastError and return False.
Imports System.Data.OleDb
Public Class ADONET_OLERecordset
    ''' <summary>
    ''' Stays True until an Open reads a first row.
    ''' </summary>
    Private _EOF As Boolean = True
    Private Tb As OleDbDataReader
    Public LastError As String = ""
    ''' <summary>
    ''' Created while Tb is still Nothing; it only gets a reader from SetTb in Open.
    ''' </summary>
    Public Fields As New clsFields(Tb)

    Public ReadOnly Property EOF()
        Get
            Return _EOF
        End Get
    End Property

    ''' <summary>
    ''' Returns the reader's own value for the column as Object, without a clsField wrapper.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pFieldName As String)
        Get
            Return Tb.Item(pFieldName)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pIndexField As Integer)
        Get
            Return Tb.Item(pIndexField)
        End Get
    End Property

    Public Function Open(ByVal pReqSql As String, ByVal pCnx As OleDbConnection) As Boolean
        Try
            ' Closes the previous reader before executing again.
            If Tb IsNot Nothing AndAlso Not Tb.IsClosed Then Tb.Close()
            Dim pCmd As New OleDbCommand(pReqSql, pCnx)
            Tb = pCmd.ExecuteReader()
            ' Reads the first row here, so fields are available right after Open, and the first
            ' MoveNext moves to the second row.
            _EOF = If(Tb.Read(), False, True)
            Fields.SetTb(Tb)
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function
    Public Function Open(ByVal pCmd As OleDbCommand) As Boolean
        Try
            If Tb IsNot Nothing AndAlso Not Tb.IsClosed Then Tb.Close()
            Tb = pCmd.ExecuteReader()
            _EOF = If(Tb.Read(), False, True)
            Fields.SetTb(Tb)
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True even when the rows run out, which EOF reports; False means Read threw.
    ''' </summary>
    Public Function MoveNext() As Boolean
        Try
            _EOF = If(Tb.Read(), False, True)
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    Public Function Close() As Boolean
        Try
            ' If no Open ever set Tb, this throws and the message lands in LastError.
            Tb.Close()
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    <System.Reflection.DefaultMember("Value")>
    Public Class clsField
        Private Tb As OleDbDataReader
        Private FieldIndex As Integer

        Public Sub New(ByVal pTb As OleDbDataReader, ByVal pFieldIndex As Integer)
            Tb = pTb
            FieldIndex = pFieldIndex
        End Sub

        Public Sub SetTb(ByVal pTb As OleDbDataReader)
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
                ' Same parsing as the ODBC field: NCHAR(10) gives 10, CHAR alone gives 1, and
                ' other types give -1.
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
    End Class

    Public Class clsFields
        Private Tb As OleDbDataReader
        Public Sub New(ByVal pTb As OleDbDataReader)
            Tb = pTb
        End Sub

        Public Sub SetTb(ByVal pTb As OleDbDataReader)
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

        ''' <summary>
        ''' Has no declared type, so it returns an Object holding the reader's field count.
        ''' </summary>
        Public ReadOnly Property Count
            Get
                Return Tb.FieldCount
            End Get
        End Property
    End Class
End Class
