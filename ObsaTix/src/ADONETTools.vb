' Builds connection strings and opens ADO.NET connections, then wraps common data access in shared
' helpers that are overloaded for SqlClient, OLE DB and ODBC connections. The helpers execute
' statements or GO-separated scripts, read one value, fill DataTables, and test for rows or
' catalog objects on SQL Server, HANA and MySQL. CopyTable reads a source table through
' ADONET_ODBCRecordset, can drop, truncate or create the destination, and replays each row as an
' INSERT built from literal values. Failures go to the shared LastError fields or to a
' caller-supplied collection. The nested Statement class keeps a process-wide registry of named
' ODBC commands, whose parameters SetParams creates and whose preparation can run on a background
' thread.
Imports System.data.sqlClient
Imports System.Runtime.InteropServices

Public Class ADONETTools
	''' <summary>
	''' The member values do not follow version order (HANADB sits between MSSQL2016 and MSSQL2017),
	''' so compare members rather than numeric ranges. ACCESS has no counterpart in the simple enum.
	''' </summary>
	Public Enum en_DataServerTypes As Integer
		MSSQL = 1
		MSSQL2005 = 4
		MSSQL2008 = 6
		MSSQL2012 = 7
		MSSQL2014 = 8
		MSSQL2016 = 10
		MSSQL2017 = 11
		MSSQL2019 = 15
		HANADB = 9
		MySQL = 3306
		ACCESS = 99001
	End Enum
	''' <summary>
	''' MSSQL, HANADB and MySQL carry the same values as in en_DataServerTypes, so casting between
	''' the two enums keeps those three members.
	''' </summary>
	Public Enum en_DataServerTypesSimple As Integer
		MSSQL = 1
		HANADB = 9
		MySQL = 3306
	End Enum

	''' <summary>
	''' Collapses every SQL Server version into MSSQL; for example MSSQL2016 (10) becomes MSSQL (1).
	''' ACCESS, or any value not listed, throws.
	''' </summary>
	Public Shared Function SimplifiedServerType(pServerType As en_DataServerTypes) As en_DataServerTypesSimple
		Select Case pServerType
			Case en_DataServerTypes.MSSQL, en_DataServerTypes.MSSQL2005, en_DataServerTypes.MSSQL2008, en_DataServerTypes.MSSQL2012, en_DataServerTypes.MSSQL2014, en_DataServerTypes.MSSQL2016, en_DataServerTypes.MSSQL2017, en_DataServerTypes.MSSQL2019
				Return en_DataServerTypesSimple.MSSQL
			Case en_DataServerTypes.HANADB
				Return en_DataServerTypesSimple.HANADB
			Case en_DataServerTypes.MySQL
				Return en_DataServerTypesSimple.MySQL
			Case Else
				Throw New Exception("ADOTools.SimplifiedServerType : Le type de serveur '" & pServerType.ToString & "' n'est pas géré.")
		End Select
	End function

	''' <summary>
	''' The connection type is matched on its FullName, and only SqlConnection and OdbcConnection
	''' are accepted. pServerType is read only on the ODBC path, where it picks the driver template.
	''' </summary>
	Public Shared Function GetConnectionStringFromParameters(pCnxType As System.Type, pServer As String, pLogin As String, pPassword As String, pAuthWin As Boolean, Optional pDB As String = Nothing, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL2012) As String

		Dim lCnxStr As String = ""
		Dim lCatalogue As String = ""
		Select Case pCnxType.FullName
			Case GetType(SqlConnection).FullName
				If pAuthWin Then
					' SqlClient path: Windows authentication uses SSPI, and SQL authentication
					' puts the login and password directly in the string.
					lCnxStr = "Integrated Security=SSPI;Data Source=" & pServer
					lCatalogue = "Initial Catalog=" & pDB
				Else
					lCnxStr = "Data Source=" & pServer & ";User ID=" & pLogin & ";Password=" & pPassword
					lCatalogue = "Initial Catalog=" & pDB
				End If
				' Unlike the ODBC path, an empty but non-Nothing pDB still appends "Initial
				' Catalog=" with no name.
				If pDB IsNot Nothing Then lCnxStr &= ";" & lCatalogue
				Return lCnxStr

			Case GetType(System.Data.odbc.OdbcConnection).FullName
				Dim lServerName As String = pServer
				Dim lDBName As String = pDB
				Dim lModeHana As Boolean = False
				'Test si on est sur un serveur HANADB
				If lServerName.Contains(":30013") AndAlso lServerName.Contains("@") Then
					lServerName = lServerName.Substring(lServerName.IndexOf("@") + 1) & ";DATABASENAME=" & lServerName.Substring(0, lServerName.IndexOf("@"))
					lModeHana = True
					' This overrides whatever server type the caller passed, so HANA is chosen by
					' the server string format alone.
					pServerType = en_DataServerTypes.HANADB
				End If
				' Each template carries the $[SERVER], $[DB], $[Login] and $[Password]
				' placeholders, which are filled in below. Plain MSSQL (1), MySQL and ACCESS are
				' not listed and throw.
				Select Case pServerType
					Case en_DataServerTypes.MSSQL2005
						lCnxStr = "Driver={SQL Server};Server=$[SERVER];Database=$[DB];"
						If pAuthWin Then
							lCnxStr &= "Trusted_Connection=Yes;"
						Else
							lCnxStr &= "Uid=$[Login];Pwd=$[Password];"
						End If
						' The SQL Server ODBC templates enable multiple active result sets, so
						' several readers can stay open on one connection.
						lCnxStr &= "MARS_Connection=YES;MultipleActiveResultSets=True;"

					Case en_DataServerTypes.MSSQL2008
						lCnxStr = "Driver={SQL Server Native Client 10.0};Server=$[SERVER];Database=$[DB];"
						If pAuthWin Then
							lCnxStr &= "Trusted_Connection=Yes;"
						Else
							lCnxStr &= "Uid=$[Login];Pwd=$[Password];"
						End If
						lCnxStr &= "MARS_Connection=YES;MultipleActiveResultSets=True;"

					Case en_DataServerTypes.MSSQL2012, en_DataServerTypes.MSSQL2014, en_DataServerTypes.MSSQL2016, en_DataServerTypes.MSSQL2017, en_DataServerTypes.MSSQL2019
						lCnxStr = "Driver={SQL Server Native Client 11.0};Server=$[SERVER];Database=$[DB];"
						If pAuthWin Then
							lCnxStr &= "Trusted_Connection=Yes;"
						Else
							lCnxStr &= "Uid=$[Login];Pwd=$[Password];"
						End If
						lCnxStr &= "MARS_Connection=YES;MultipleActiveResultSets=True;"

					Case en_DataServerTypes.HANADB
						' The HANA driver name follows the bitness of the running process. Only
						' HANA fills lCatalogue; for SQL Server it stays "", and the template's
						' own Database attribute carries the name.
						If Objets.Is64BitProcess Then
							lCnxStr = "DRIVER={HDBODBC};UID=$[Login];PWD=$[Password];SERVERNODE=$[SERVER]"
						Else
							lCnxStr = "DRIVER={HDBODBC32};UID=$[Login];PWD=$[Password];SERVERNODE=$[SERVER]"
						End If
						lCatalogue = "DATABASE=$[DB]"
					Case Else
						Throw New Exception("ADOTools.GetConnectionStringFromParameters : Le type de serveur '" & pServerType.ToString & "'n'est pas géré.")
				End Select
				' For HANA, lServerName may already hold ";DATABASENAME=...", so that text lands
				' inside SERVERNODE's part of the string.
				lCnxStr = lCnxStr.Replace("$[SERVER]", lServerName)
				' For ODBC, the database is added only when its name is neither Nothing nor empty;
				' otherwise the SQL Server templates' database attribute is dropped.
				If Not String.IsNullOrEmpty(lDBName) Then
					lCnxStr = (lCnxStr & ";" & lCatalogue).Replace("$[DB]", lDBName)
				Else
					lCnxStr = lCnxStr.Replace("Database=$[DB];", "")
				End If
				' With Windows authentication the SQL Server templates hold no login placeholders; the
				' HANA one always does.
				lCnxStr = lCnxStr.Replace("$[Login]", pLogin).Replace("$[Password]", pPassword)
				Return lCnxStr

			Case Else
				' Any other connection type, OLE DB included, is rejected.
				Throw New Exception("ADONETTools.GetConnectionStringFromParameters : Le type de connexion '" & pCnxType.ToString & "'n'est pas géré !")
		End Select
	End Function

	''' <summary>
	''' This overload always passes MSSQL2012, so for ODBC it gets the Native Client 11.0 template
	''' unless the server string triggers HANA mode.
	''' </summary>
	Public Shared Function CreateADONETCnx(pCnxType As System.Type, pServer As String, pLogin As String, pPassword As String, pAuthWin As Boolean, Optional pDB As String = Nothing) As system.data.IDBConnection
		Dim lCnxStr As String = GetConnectionStringFromParameters(pCnxType, pServer, pLogin, pPassword, pAuthWin, pDB, en_DataServerTypes.MSSQL2012)
		Return CreateADONETCnx(pCnxType, lCnxStr)
	End Function

	''' <summary>
	''' The type must have a constructor that takes a connection string and must implement
	''' IDbConnection. The connection is opened before it is returned, and the caller owns it and
	''' must close it.
	''' </summary>
	Public Shared Function CreateADONETCnx(pCnxType As System.Type, pCnxString As String) As system.data.IDBConnection
		Dim lCnx As System.Data.IDBConnection
		lCnx = Activator.CreateInstance(pCnxType, pCnxString)
		lCnx.Open()
		Return lCnx
	End Function

	Public Enum enumModes As Integer
		ModeCompatible = 0
		ModeAccess = 1
		ModeSQLServer = 2
	End Enum
	''' <summary>
	''' These shared fields are written by CopyTable's error handler and by Proc_Background_Execute,
	''' for every caller and thread alike. CopyTable does not clear them on success, so read them
	''' right after a failing call.
	''' </summary>
	Public Shared LastErrorNum As Integer
	Public Shared LastErrorString As String
	Public Shared LastErrorSource As String
	Public Shared OptimizationMode As enumModes = ADONETTools.enumModes.ModeCompatible
	''' <summary>
	''' One failed CopyTable row: the error details plus the INSERT text that was last built.
	''' </summary>
	Structure sErreurCopie
		Dim ErrNumber As Integer
		Dim ErrDescription As String
		Dim ErrSource As String
		Dim Requete As String
	End Structure
	''' <summary>
	''' A timeout of -1 keeps the provider default. With pIgnoreFail, any exception from building or
	''' running the command is swallowed.
	''' </summary>
	Public Shared Sub SqlExecute(ByVal pCnx As SqlConnection, pReqSql As String, Optional pCommandTimeout As Integer = -1, Optional pIgnoreFail As Boolean = False)
		Try
			Dim lcmd As New SqlCommand(pReqSql, pCnx)
			If pCommandTimeout <> -1 Then lcmd.CommandTimeout = pCommandTimeout
			lcmd.ExecuteNonQuery()
		Catch ex As Exception
			If pIgnoreFail = False Then Throw
		End Try
	End Sub
	Public Shared Sub SqlExecute(ByVal pCnx As OleDb.OleDbConnection, pReqSql As String, Optional pCommandTimeout As Integer = -1, Optional pIgnoreFail As Boolean = False)
		Try
			Dim lcmd As New OleDb.OleDbCommand(pReqSql, pCnx)
			If pCommandTimeout <> -1 Then lcmd.CommandTimeout = pCommandTimeout
			lcmd.ExecuteNonQuery()
		Catch ex As Exception
			If pIgnoreFail = False Then Throw
		End Try
	End Sub
	''' <summary>
	''' The transaction is passed to the command so that it can run on a connection that has an open
	''' transaction. Note that pIgnoreFail is the fifth argument here but the fourth in the other
	''' overloads.
	''' </summary>
	Public Shared Sub SqlExecute(ByVal pCnx As Odbc.OdbcConnection, pReqSql As String, Optional pCommandTimeout As Integer = -1, Optional pCurrentTransaction As Odbc.OdbcTransaction = Nothing, Optional pIgnoreFail As Boolean = False)
		Try
			Dim lcmd As New Odbc.OdbcCommand(pReqSql, pCnx, pCurrentTransaction)
			If pCommandTimeout <> -1 Then lcmd.CommandTimeout = pCommandTimeout
			lcmd.ExecuteNonQuery()
		Catch ex As Exception
			If pIgnoreFail = False Then Throw
		End Try
	End Sub

	''' <summary>
	''' Splits the file into batches on lines whose trimmed text is exactly "GO" (case-sensitive),
	''' and runs each batch through SqlExecute. Because pCnx is Object, the overload is chosen at
	''' run time from the connection's real type. For example, the lines "A", "GO", "B" give the
	''' batches vbCrLf &amp; "A" and vbCrLf &amp; "B". Two GO lines in a row produce an empty batch.
	''' </summary>
	Public Shared Sub SqlExecuteScript(ByVal pCnx As Object, ByVal pFichierScript As String, Optional pIgnoreErreurs As Boolean = False)
		' With this set, any failing line, including a failing batch or an unreadable file, is
		' skipped and execution continues with the next statement.
		If pIgnoreErreurs = True Then On Error Resume Next 'on gère les erreurs
		Dim lFSLecture As System.IO.StreamReader = Nothing
		Dim lSbExecute As System.Text.StringBuilder = Nothing
		Dim lLigneSQL As String = ""
		lFSLecture = New IO.StreamReader(pFichierScript)
		lLigneSQL = lFSLecture.ReadLine
		While lLigneSQL IsNot Nothing
			lSbExecute = New System.Text.StringBuilder
			Do Until lLigneSQL Is Nothing OrElse lLigneSQL.Trim = "GO"
				lSbExecute.Append(vbCrLf & lLigneSQL)
				lLigneSQL = lFSLecture.ReadLine
			Loop
			ADONETTools.SqlExecute(pCnx, lSbExecute.ToString)
			' This skips the GO line itself. The reader advances only when the file has not ended,
			' so the outer loop stops at end of file.
			If lLigneSQL IsNot Nothing Then lLigneSQL = lFSLecture.ReadLine
		End While
		If lFSLecture IsNot Nothing Then lFSLecture.Close()
	End Sub
	''' <summary>
	''' The whole result is loaded, but only row 0 is used: column 0, or the named column when
	''' pField is given. No rows and a DBNull value both return "", so callers cannot tell them
	''' apart. A pField that names no column throws from the DataRow indexer. The value is converted
	''' to String implicitly.
	''' </summary>
	Public Shared Function GetOne(ByVal pCnx As SqlConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Dim larsTmp As New DataTable
		Dim lDaTmp As New SqlDataAdapter(pReqSql, pCnx)
		lDaTmp.Fill(larsTmp)
		If larsTmp.Rows.Count < 1 Then Return ""
		If pField = "" Then
			If IsDBNull(larsTmp.Rows(0)(0)) Then Return "" Else Return larsTmp.Rows(0)(0)
		Else
			If IsDBNull(larsTmp.Rows(0)(pField)) Then Return "" Else Return larsTmp.Rows(0)(pField)
		End If
	End Function
	Public Shared Function GetOne(ByVal pCnx As OleDb.OleDbConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Dim larsTmp As New DataTable
		Dim lDaTmp As New OleDb.OleDbDataAdapter(pReqSql, pCnx)
		lDaTmp.Fill(larsTmp)
		If larsTmp.Rows.Count < 1 Then Return ""
		If pField = "" Then
			If IsDBNull(larsTmp.Rows(0)(0)) Then Return "" Else Return larsTmp.Rows(0)(0)
		Else
			If IsDBNull(larsTmp.Rows(0)(pField)) Then Return "" Else Return larsTmp.Rows(0)(pField)
		End If
	End Function
	Public Shared Function GetOne(ByVal pCnx As Odbc.OdbcConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Dim larsTmp As New DataTable
		Dim lDaTmp As New Odbc.OdbcDataAdapter(pReqSql, pCnx)
		lDaTmp.Fill(larsTmp)
		If larsTmp.Rows.Count < 1 Then Return ""
		If pField = "" Then
			If IsDBNull(larsTmp.Rows(0)(0)) Then Return "" Else Return larsTmp.Rows(0)(0)
		Else
			If IsDBNull(larsTmp.Rows(0)(pField)) Then Return "" Else Return larsTmp.Rows(0)(pField)
		End If
	End Function
	''' <summary>
	''' GetSelect is an alias that forwards to GetOne for each provider.
	''' </summary>
	Public Shared Function GetSelect(ByVal pCnx As SqlConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Return GetOne(pCnx, pReqSql, pField)
	End Function
	Public Shared Function GetSelect(ByVal pCnx As System.Data.OleDb.OleDbConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Return GetOne(pCnx, pReqSql, pField)
	End Function
	Public Shared Function GetSelect(ByVal pCnx As Odbc.OdbcConnection, ByVal pReqSql As String, Optional pField As String = "") As String
		Return GetOne(pCnx, pReqSql, pField)
	End Function
	''' <summary>
	''' FillSchema first copies the columns, the primary key and the constraints from the source.
	''' With a primary key in place, Fill then merges rows that share a key instead of adding
	''' duplicates. The adapter opens a closed connection for the call and closes it again
	''' afterwards.
	''' </summary>
	Public Shared Function QueryToDataTable(ByVal pCnx As SqlConnection, ByVal pReqSql As String, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Dim TmpDa As SqlDataAdapter
		Dim lDt As DataTable
		If Not pTableName = "" Then
			lDt = New DataTable(pTableName)
		Else
			lDt = New DataTable
		End If

		TmpDa = New SqlDataAdapter(pReqSql, pCnx)
		If pFillSchema Then TmpDa.FillSchema(lDt, SchemaType.Source)
		TmpDa.Fill(lDt)

		Return lDt


	End Function
	Public Shared Function QueryToDataTable(ByVal pCnx As OleDb.OleDbConnection, ByVal pReqSql As String, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Dim TmpDa As OleDb.OleDbDataAdapter
		Dim lDt As DataTable
		If Not pTableName = "" Then
			lDt = New DataTable(pTableName)
		Else
			lDt = New DataTable
		End If
		TmpDa = New OleDb.OleDbDataAdapter(pReqSql, pCnx)
		If pFillSchema Then TmpDa.FillSchema(lDt, SchemaType.Source)
		TmpDa.Fill(lDt)
		Return lDt
	End Function
	Public Shared Function QueryToDataTable(ByVal pCnx As Odbc.OdbcConnection, ByVal pReqSql As String, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Dim TmpDa As Odbc.OdbcDataAdapter
		Dim lDt As DataTable
		If Not pTableName = "" Then
			lDt = New DataTable(pTableName)
		Else
			lDt = New DataTable
		End If
		TmpDa = New Odbc.OdbcDataAdapter(pReqSql, pCnx)
		If pFillSchema Then TmpDa.FillSchema(lDt, SchemaType.Source)
		TmpDa.Fill(lDt)
		Return lDt
	End Function

	''' <summary>
	''' CommandBehavior.KeyInfo makes the returned schema table include key and base-table metadata
	''' for each column of the query.
	''' </summary>
	Public Shared Function GetSchemaTableFromQuery(ByVal pCnx As Odbc.OdbcConnection, ByVal pReqSql As String) As DataTable
		Dim lCmd As New System.Data.Odbc.OdbcCommand(pReqSql, pCnx)
		Dim RDR As System.Data.Odbc.OdbcDataReader = lCmd.ExecuteReader(CommandBehavior.KeyInfo)
		Return RDR.GetSchemaTable()
	End Function

	''' <summary>
	''' These overloads take the SQL text first and forward to the connection-first versions.
	''' </summary>
	Public Shared Function QueryToDataTable(ByVal pReqSql As String, ByVal pCnx As OleDb.OleDbConnection, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Return QueryToDataTable(pCnx, pReqSql, pTableName, pFillSchema)
	End Function
	Public Shared Function QueryToDataTable(ByVal pReqSql As String, ByVal pCnx As SqlConnection, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Return QueryToDataTable(pCnx, pReqSql, pTableName, pFillSchema)
	End Function
	Public Shared Function QueryToDataTable(ByVal pReqSql As String, ByVal pCnx As Odbc.OdbcConnection, Optional pTableName As String = "", Optional pFillSchema As Boolean = False) As DataTable
		Return QueryToDataTable(pCnx, pReqSql, pTableName, pFillSchema)
	End Function
	''' <summary>
	''' The result is True when the query returns at least one row. The whole result is filled, so
	''' pass a query that returns few rows.
	''' </summary>
	Public Shared Function Exists(ByVal pCnx As SqlConnection, ByVal pReqSql As String) As Boolean
		Dim lDataTable As New DataTable
		Dim lDataAdapter As New SqlDataAdapter(pReqSql, pCnx)
		lDataAdapter.Fill(lDataTable)
		Return lDataTable.Rows.Count > 0
	End Function
	Public Shared Function Exists(ByVal pCnx As OleDb.OleDbConnection, ByVal pReqSql As String) As Boolean
		Dim lDataTable As New DataTable
		Dim lDataAdapter As New OleDb.OleDbDataAdapter(pReqSql, pCnx)
		lDataAdapter.Fill(lDataTable)
		Return lDataTable.Rows.Count > 0
	End Function
	Public Shared Function Exists(ByVal pCnx As Odbc.OdbcConnection, ByVal pReqSql As String) As Boolean
		Dim lDataTable As New DataTable
		Dim lDataAdapter As New Odbc.OdbcDataAdapter(pReqSql, pCnx)
		lDataAdapter.Fill(lDataTable)
		Return lDataTable.Rows.Count > 0
	End Function
	''' <summary>
	''' Looks up the stored spelling of a table name, or of a column name when pColumnName is given,
	''' without regard to case, and returns it as found in PUBLIC.TABLES or PUBLIC.TABLE_COLUMNS.
	''' The column lookup compares the table name exactly, so pass the stored table name. Single
	''' quotes are doubled before the names go into the literals.
	''' </summary>
	Public Shared Function HANARestoreCase(pADONETcn As Odbc.OdbcConnection, pTableName As String, Optional pColumnName As String = "") As String
		Dim lRes As String
		Dim lRst As New ADONET_ODBCRecordset
		If pColumnName = "" Then
			lRst.Open("SELECT TABLE_NAME FROM PUBLIC.TABLES WHERE UCASE(TABLE_NAME)=UCASE('" & pTableName.Replace("'", "''") & "')", pADONETcn)
		Else
			lRst.Open("SELECT COLUMN_NAME FROM PUBLIC.TABLE_COLUMNS WHERE TABLE_NAME='" & pTableName.Replace("'", "''") & "' AND UCASE(COLUMN_NAME)=UCASE('" & pColumnName.Replace("'", "''") & "')", pADONETcn)
		End If
		lRes = Objets.GetStr(lRst(0).Value)
		lRst.Close()
		Return lRes
	End Function
	''' <summary>
	''' Existence is probed by running SELECT * ... WHERE 1=2. The result is True if that succeeds,
	''' and any exception, whatever its cause, gives False. A name that starts with neither "[" nor
	''' a double quote is wrapped in square brackets, so "Clients" becomes "[Clients]".
	''' </summary>
	Public Shared Function TableExists(ByRef pADONETcn As Odbc.OdbcConnection, ByVal pTable As String) As Boolean
		Try
			Dim ltableName As String
			Dim lRs As New ADONET_ODBCRecordset
			ltableName = pTable
			If Not ltableName.StartsWith("[") AndAlso Not ltableName.StartsWith("""") Then
				ltableName = "[" & ltableName & "]"
			End If
			lRs.Open("SELECT * FROM " & ltableName & " WHERE 1=2", pADONETcn)
			lRs.Close()
			' The COM object is released only when the recordset is a COM object; a plain .NET
			' object is just dropped.
			If System.Runtime.InteropServices.Marshal.IsComObject(lRs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(lRs)
			lRs = Nothing
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
	''' <summary>
	''' Queries the catalog of the given server type. HANA reads SYS.TABLES by schema, and MySQL
	''' reads information_schema.TABLES. Every other type, every SQL Server version included, goes
	''' to the Else branch, which uses the three-part name "db"."sys"."tables". The result is True
	''' when the query returns a row.
	''' </summary>
	Public Shared Function TableExists(ByRef pADONETcn As Odbc.OdbcConnection, ByVal pDataBaseName As String, ByVal pTableName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
		Dim lRs As New ADONET_ODBCRecordset
		Dim lQuery As String = ""
		Select Case pServerType
			Case en_DataServerTypes.HANADB
				lQuery = "SELECT 1 FROM ""SYS"".""TABLES"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName) & "' AND ""TABLE_NAME"" = '" & Objets.StrClean(pTableName) & "'"
				lRs.Open(lQuery, pADONETcn)
			Case en_DataServerTypes.MySQL
				lQuery = "SELECT 1 FROM `information_schema`.`TABLES` WHERE TABLE_SCHEMA = '" & Objets.StrClean(pDataBaseName) & "' AND TABLE_NAME='" & Objets.StrClean(pTableName) & "'"
				lRs.Open(lQuery, pADONETcn)
			Case Else
				lRs.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName) & """.""sys"".""tables"" WHERE ""name"" = '" & Objets.StrClean(pTableName) & "'", pADONETcn)
		End Select
		TableExists = Not lRs.EOF
		lRs.Close()
	End Function
	''' <summary>
	''' This follows the same pattern as TableExists, using the procedure catalogs. MySQL filters
	''' ROUTINES on ROUTINE_TYPE 'PROCEDURE'.
	''' </summary>
	Public Shared Function ProcedureExists(ByRef pADOCn As Odbc.OdbcConnection, ByVal pDataBaseName As String, ByVal pProcedureName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
		Dim lRs As New ADONET_ODBCRecordset()
		Select Case pServerType
			Case en_DataServerTypes.HANADB
				lRs.Open("SELECT 1 FROM ""SYS"".""PROCEDURES"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName) & "' AND ""PROCEDURE_NAME"" = '" & Objets.StrClean(pProcedureName) & "'", pADOCn)
			Case en_DataServerTypes.MySQL
				lRs.Open("SELECT 1 FROM `information_schema`.`ROUTINES` WHERE `ROUTINE_TYPE` = 'PROCEDURE' AND `ROUTINE_SCHEMA` = '" & Objets.StrClean(pDataBaseName) & "' AND `SPECIFIC_NAME` = '" & Objets.StrClean(pProcedureName) & "'", pADOCn)
			Case Else
				lRs.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName) & """.""sys"".""procedures"" WHERE ""name"" = '" & Objets.StrClean(pProcedureName) & "'", pADOCn)
		End Select
		ProcedureExists = Not lRs.EOF
		lRs.Close()
	End Function
	''' <summary>
	''' On SQL Server, the type codes cover scalar, inline and table-valued functions, plus the CLR
	''' scalar and CLR table-valued kinds.
	''' </summary>
	Public Shared Function FunctionExists(ByRef pADOCn As Odbc.OdbcConnection, ByVal pDataBaseName As String, ByVal pFunctionName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
		Dim lRs As New ADONET_ODBCRecordset()
		Select Case pServerType
			Case en_DataServerTypes.HANADB
				lRs.Open("SELECT 1 FROM ""SYS"".""FUNCTIONS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName) & "' AND ""FUNCTION_NAME"" = '" & Objets.StrClean(pFunctionName) & "'", pADOCn)
			Case en_DataServerTypes.MySQL
				lRs.Open("SELECT 1 FROM `information_schema`.`ROUTINES` WHERE `ROUTINE_TYPE` = 'FUNCTION' AND `ROUTINE_SCHEMA` = '" & Objets.StrClean(pDataBaseName) & "' AND `SPECIFIC_NAME` = '" & Objets.StrClean(pFunctionName) & "'", pADOCn)
			Case Else
				lRs.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName) & """.""sys"".""objects"" WHERE ""type"" IN (N'FN', N'IF', N'TF', N'FS', N'FT') AND ""NAME"" = '" & Objets.StrClean(pFunctionName) & "'", pADOCn)
		End Select
		FunctionExists = Not lRs.EOF
		lRs.Close()
	End Function
	''' <summary>
	''' This follows the same pattern as TableExists, using each server's view catalog.
	''' </summary>
	Public Shared Function ViewExists(ByRef pADOcn As Odbc.OdbcConnection, ByVal pDataBaseName As String, ByVal pViewName As String, Optional pServerType As en_DataServerTypes = en_DataServerTypes.MSSQL) As Boolean
		Dim lRs As New ADONET_ODBCRecordset()
		Select Case pServerType
			Case en_DataServerTypes.HANADB
				lRs.Open("SELECT 1 FROM ""SYS"".""VIEWS"" WHERE ""SCHEMA_NAME"" = '" & Objets.StrClean(pDataBaseName) & "' AND ""VIEW_NAME"" = '" & Objets.StrClean(pViewName) & "'", pADOcn)
			Case en_DataServerTypes.MySQL
				lRs.Open("SELECT 1 FROM `information_schema`.`VIEWS` WHERE `TABLE_SCHEMA` = '" & Objets.StrClean(pDataBaseName) & "' AND `TABLE_NAME` = '" & Objets.StrClean(pViewName) & "'", pADOcn)
			Case Else
				lRs.Open("SELECT 1 FROM """ & Objets.StrClean(pDataBaseName) & """.""sys"".""views"" WHERE ""name"" = '" & Objets.StrClean(pViewName) & "'", pADOcn)
		End Select
		ViewExists = Not lRs.EOF
		lRs.Close()
	End Function
	'Fonction Copie
	Public Shared Function CopyTable(ByVal ADOsource As Odbc.OdbcConnection, ByVal ADOdestination As Odbc.OdbcConnection, _
									 ByVal pNomTable As String, Optional ByVal NomTableDestination As String = "*", _
									 Optional ByVal ModeCompatibilite As String = "Access", _
									 Optional ByRef pProgressBar As System.Windows.Forms.ProgressBar = Nothing, _
									 Optional pFiltre As String = "", Optional pAppend As Boolean = False, _
									 Optional ByRef pColErreurs As Collection = Nothing, _
									 Optional pDoNotRebuildTable As Boolean = False, _
									 Optional pDoNotUseBrackets As Boolean = False, _
									 Optional ByVal pForceMonoThread As Boolean = False, _
									 Optional ByVal pSourceBracketOpen As String = "[", Optional ByVal pSourceBracketClose As String = "]", _
									 Optional ByVal pDestinationBracketOpen As String = "[", Optional ByVal pDestinationBracketClose As String = "]", _
									 Optional ByVal pDestinationIsHanaPleaseRestoreCases As Boolean = False) As Boolean
		' Copies a table between two ODBC connections one row at a time. The destination is
		' rebuilt, truncated or appended to, then one literal INSERT runs per source row. The
		' result is True when the loop ends and False when the error handler gives up. When
		' pColErreurs is given, failing rows are recorded and the copy goes on, so the result can
		' still be True.
		Dim lRs As New ADONET_ODBCRecordset
		Dim lnbEnr As Long = 0
		Dim lIndex As Integer
		Dim lNbChamps As Integer
		Dim lNomTableSource As String
		Dim lNomTableDestination As String
		Dim lCasEstAccess As Boolean
		Dim lNomChamp As String
		Dim lDoAppend As Boolean
		Dim lRowByRowRetry As Integer = 0
		Dim lFiltre As String = ""
		Dim lSQL As String
		Dim lValeursSQLFinales As String
		lNomTableSource = pNomTable.Trim
		' A name that already starts with the open bracket is left alone. With pSourceBracketOpen
		' = """", "Clients" becomes "Clients" wrapped in double quotes.
		If pDoNotUseBrackets = False AndAlso lNomTableSource.StartsWith(pSourceBracketOpen) = False Then lNomTableSource = pSourceBracketOpen & lNomTableSource & pSourceBracketClose
		lNomChamp = ""
		If Not pFiltre = "" Then lFiltre &= " WHERE " & pFiltre
		' "*" means the destination uses the trimmed source name, before any brackets are added.
		If NomTableDestination = "*" Then NomTableDestination = pNomTable.Trim
		If pDoNotUseBrackets = False AndAlso NomTableDestination.StartsWith(pDestinationBracketOpen) = False Then NomTableDestination = pDestinationBracketOpen & NomTableDestination & pDestinationBracketClose
		' From here on, any runtime error jumps to Err_CopieToADONET.
		On Error GoTo Err_CopieToADONET
		If pProgressBar IsNot Nothing Then
			'ProgressBar calcul max
			lRs.Open("SELECT count(*) FROM " & lNomTableSource & lFiltre, ADOsource)
			pProgressBar.Maximum = lRs.Fields(0).Value
			lRs.Close()
		End If
		lRs = New ADONET_ODBCRecordset
		lSQL = "SELECT * FROM " & lNomTableSource & lFiltre
		lRs.Open(lSQL, ADOsource)
		' lNbChamps is the last field index, not the number of fields.
		lNbChamps = lRs.Fields.Count - 1
		' Only the exact string "Access" turns on Access-style #...# date literals.
		lCasEstAccess = ModeCompatibilite = "Access"
		' Without pAppend, an existing destination is truncated when pDoNotRebuildTable is set and
		' dropped otherwise. It is then created only if it is missing, so a truncated table keeps
		' its own structure.
		If Not pAppend Then
			If pDoNotRebuildTable Then
				If TableExists(ADOdestination, NomTableDestination) Then
					lSQL = "TRUNCATE TABLE " & NomTableDestination
					SqlExecute(ADOdestination, lSQL)
				End If
			Else
				If TableExists(ADOdestination, NomTableDestination) Then
					lSQL = "DROP TABLE " & NomTableDestination
					SqlExecute(ADOdestination, lSQL)
				End If
			End If
			' Each column takes its type name from the source field. CHAR types get a length from
			' ColumnSize, passed through Objets.Min with 8000. DECIMAL and NUMERIC get precision
			' and scale. For example, Nom NVARCHAR of size 50 and Prix DECIMAL(18,2) give " [Nom]
			' NVARCHAR(50), [Prix] DECIMAL(18,2)" once Mid drops the first comma. Fields whose
			' cleaned name is empty are left out.
			If Not TableExists(ADOdestination, NomTableDestination) Then
				lSQL = "CREATE TABLE " & NomTableDestination & " ("
				Dim lSQLTMP As String = ""
				For lIndex = 0 To lNbChamps
					lNomChamp = Objets.CleanNomChamp(lRs.Fields(lIndex).Name)
					If lNomChamp.Length > 0 Then
						If pDoNotUseBrackets = False Then
							lSQLTMP &= ", " & pDestinationBracketOpen & lNomChamp.Trim & pDestinationBracketClose
						Else
							lSQLTMP &= ", " & lNomChamp.Trim & " "
						End If
						' Longueur (texte) ou précision (décimal) reprise du schéma de la source
						Dim lSch As DataRow = lRs.DataReader.GetSchemaTable.Rows(lIndex), lTyp As String = lRs.Fields(lIndex).Type.ToUpper
						lSQLTMP &= " " & lRs.Fields(lIndex).Type & If(lTyp.Contains("CHAR"), "(" & Objets.Min(lSch("ColumnSize"), 8000) & ")", If(lTyp = "DECIMAL" OrElse lTyp = "NUMERIC", "(" & lSch("NumericPrecision") & "," & lSch("NumericScale") & ")", ""))
					End If
				Next lIndex
				lSQL = lSQL & Mid(lSQLTMP, 2) & ")"
				SqlExecute(ADOdestination, lSQL)
			End If
		End If
		' The column list is built only for the first row. lSQL then keeps "INSERT INTO t ( [a],
		' [b]" and reuses it for every later row.
		lDoAppend = False
		If pProgressBar IsNot Nothing Then pProgressBar.Value = 0
		Dim lSB As New System.Text.StringBuilder
		Dim lValeur As Object
		Dim lTypeChamp As String
		Do While Not lRs.EOF
			If lDoAppend = False Then
				lSQL = "INSERT INTO " & NomTableDestination & " ("
			End If
			' The value part is rebuilt for each row and starts with ") VALUES (".
			lSB.Remove(0, lSB.Length)
			lSB.Append(") VALUES (")
			For lIndex = 0 To lNbChamps
				' Binary columns are still created in the destination table, but they get no value
				' from these INSERTs.
				If Not lRs.Fields(lIndex).Type.ToUpper.Contains("BINARY") Then ' binaires non copiés
					lNomChamp = Objets.CleanNomChamp(lRs.Fields(lIndex).Name)
					lValeur = lRs.Fields(lIndex).Value
					If lNomChamp.Length > 0 Then
						If lDoAppend = False Then
							If pDestinationIsHanaPleaseRestoreCases Then
								' The name is looked up once per column, while the list is built.
								' Double quotes are stripped from the table name for the HANA
								' lookup.
								lNomChamp = HANARestoreCase(ADOdestination, NomTableDestination.Replace("""", ""), lNomChamp)
							End If
							If pDoNotUseBrackets = False Then
								lSQL &= " " & pDestinationBracketOpen & lNomChamp.Trim & pDestinationBracketClose & ", "
							Else
								lSQL &= lNomChamp.Trim & ", "
							End If
						End If
						lTypeChamp = lRs.Fields(lIndex).Type.ToUpper ' les pilotes donnent les noms en minuscules ou majuscules
						If lTypeChamp.Contains("CHAR") Then
							' A null text value becomes '' rather than NULL. Embedded quotes are
							' doubled.
							If IsDBNull(lValeur) Then
								lSB.Append("'',")
							Else
								lSB.Append("'")
								lSB.Append(Objets.GetStr(lValeur).Replace("'", "''"))
								lSB.Append("',")
							End If
						ElseIf lTypeChamp.Contains("DATE") Then
							If IsDBNull(lValeur) Then
								lSB.Append("NULL,")
							Else
								If lCasEstAccess Then
									lSB.Append("#")
									' The Access format keeps only the month, day and year, so the
									' time of day is lost.
									lSB.Append(Format$(lValeur, "MM/dd/yyyy"))
									lSB.Append("#,")
								Else
									lSB.Append("'" & CDate(lValeur).ToString("s") & "',") ' ISO 8601, entre quotes
								End If
							End If
						Else
							' A null numeric value becomes 0. Str uses "." as the decimal
							' separator and adds a leading space for non-negative values, so 12.5
							' becomes " 12.5".
							If IsDBNull(lValeur) Then
								lSB.Append("0,")
							Else
								lSB.Append(Str(lValeur))
								lSB.Append(",")
							End If
						End If
					End If
				End If
			Next lIndex
			If lDoAppend = False Then
				' This cuts the trailing ", " from the column list, and it is done once.
				lSQL = Microsoft.VisualBasic.Left(lSQL, Len(lSQL) - 2)
			End If
			lDoAppend = True
			' The trailing comma of the values is dropped. For example, Id=5 and Nom='abc' give
			' "INSERT INTO [T] ( [Id],  [Nom]) VALUES ( 5,'abc')".
			lValeursSQLFinales = lSQL & lSB.ToString(0, lSB.Length - 1) & ")"
			SqlExecute(ADOdestination, lValeursSQLFinales)
			lnbEnr += 1
			If pProgressBar IsNot Nothing Then pProgressBar.Value += 1
			' DoEvents lets the form repaint the progress bar and handle input between rows.
			System.Windows.Forms.Application.DoEvents()
			lRs.MoveNext()
		Loop
		lRs.Close()
		CopyTable = True
		Exit Function

		'Gestion des erreurs
Err_CopieToADONET:
		' For this error number, Resume runs the failing statement again. The counter is never
		' reset, so a whole call gets at most two such retries.
		If Err.Number = -2147467259 Then
			lRowByRowRetry += 1
			If lRowByRowRetry < 3 Then
				Resume
			End If
		End If
		LastErrorNum = Err.Number
		LastErrorString = Err.Description
		LastErrorSource = Err.Source
		' The recorded query is the last INSERT that was built. It can belong to an earlier row,
		' or be Nothing if the failure came before the first INSERT. Resume Next continues with
		' the statement after the one that failed. Errors with the excluded number, or any error
		' when no collection is given, end the copy with False.
		If (pColErreurs IsNot Nothing) AndAlso LastErrorNum <> -2147217865 Then
			Dim lErrConti As sErreurCopie
			lErrConti.ErrNumber = Err.Number
			lErrConti.ErrDescription = Err.Description
			lErrConti.ErrSource = Err.Source
			lErrConti.Requete = lValeursSQLFinales
			pColErreurs.Add(lErrConti)
			Resume Next
		End If
		CopyTable = False
	End Function
	''' <summary>
	''' The recordset's Command must still have an open connection, because the query runs a second
	''' time on the server.
	''' </summary>
	Public Shared Function RecordSetToDataTable(ByVal pTb As ADONET_ODBCRecordset, Optional ByVal pTableName As String = "") As DataTable
		Dim lDT As DataTable
		lDT = New DataTable()
		If Not pTableName = "" Then lDT.TableName = pTableName
		' Open a déjà lu la première ligne du lecteur : la commande est relancée pour tout charger.
		pTb.Close()
		lDT.Load(pTb.Command.ExecuteReader())
		Return lDT
	End Function
	'Background_Execute
	Public Enum enBackground_Execute_Return As Integer
		''' <summary>
		''' Running is set while Proc_Background_Execute is in progress, and Ok or Failed replaces
		''' it when the statement finishes.
		''' </summary>
		Running = 0
		Ok = 1
		Failed = 2
	End Enum
	Public Shared Background_Execute_Return As enBackground_Execute_Return
	Public Shared Background_Execute_Lock As New Object
	''' <summary>
	''' The lock makes concurrent callers take turns. The status and error fields stay as this call
	''' left them until the next call resets them. LastErrorNum is not touched here.
	''' </summary>
	Private Shared Sub Proc_Background_Execute(ByRef ADONETdestination As Odbc.OdbcConnection, ReqSql As String)
		SyncLock Background_Execute_Lock
			LastErrorString = ""
			Background_Execute_Return = enBackground_Execute_Return.Running
			Try
				ADONETTools.SqlExecute(ADONETdestination, ReqSql)
				Background_Execute_Return = enBackground_Execute_Return.Ok
			Catch ex As Exception
				Background_Execute_Return = enBackground_Execute_Return.Failed
				LastErrorString = ex.Message
				LastErrorSource = ex.StackTrace
			End Try
		End SyncLock
	End Sub
	''' <summary>
	''' Runs Proc_Background_Execute on the caller's thread, so it returns only after the statement
	''' has finished.
	''' </summary>
	Public Shared Sub Background_Execute(ByRef ADONETdestination As Odbc.OdbcConnection, ReqSql As String)
		Proc_Background_Execute(ADONETdestination, ReqSql)
	End Sub


	''' <summary>
	''' Holds a named ODBC command together with the names of its parameters. The constructor is
	''' private, so instances come only from Add, which registers each one in a shared dictionary.
	''' </summary>
	Public Class Statement
		Private _Command As Odbc.OdbcCommand
		Private [params] As New Collection
		Private _PrepareComplete As Boolean = False
		Public lastErrorString As String

		''' <summary>
		''' The dictionary is shared by the whole process, and its keys are compared
		''' case-sensitively.
		''' </summary>
		Private Shared _PreparedStatement As New Dictionary(Of String, Statement)
		''' <summary>
		''' An unknown name returns Nothing instead of throwing.
		''' </summary>
		Public Shared ReadOnly Property PreparedStatement(pStatementName As String) As Statement
			Get
				If _PreparedStatement.ContainsKey(pStatementName) Then Return _PreparedStatement(pStatementName) Else Return Nothing
			End Get
		End Property
		Public Shared Sub remove(pStatementName As String)
			If Exists(pStatementName) Then _PreparedStatement.Remove(pStatementName)
		End Sub
		Public Shared Function Exists(pStatementName As String) As Boolean
			Return _PreparedStatement.ContainsKey(pStatementName)
		End Function
		Private Sub New()
		End Sub
		Public ReadOnly Property Command As Odbc.OdbcCommand
			Get
				Return _Command
			End Get
		End Property
		Public ReadOnly Property PrepareComplete As Boolean
			Get
				Return _PrepareComplete
			End Get
		End Property
		''' <summary>
		''' A duplicate name throws. The parameter names are copied into params and later used by
		''' PrepareImediate, so each must have been created through SetParams before preparing, or
		''' the preparation fails.
		''' </summary>
		Public Shared Function Add(pStatementName As String, pReqSQL As String, ByRef pADONETCN As System.Data.Odbc.OdbcConnection, Optional pParams As Collection = Nothing, Optional ptimeOut As Integer = 60) As Statement
			If _PreparedStatement.ContainsKey(pStatementName) Then Throw New Exception("Statement already exists : " & pStatementName)
			Dim lStatement As New Statement
			lStatement._Command = New Odbc.OdbcCommand()
			lStatement._Command.CommandText = pReqSQL
			lStatement._Command.Connection = pADONETCN
			lStatement._Command.CommandTimeout = ptimeOut
			If pParams IsNot Nothing Then Objets.CopyCol(pParams, lStatement.params)
			_PreparedStatement.Add(pStatementName, lStatement)
			Return lStatement
		End Function

		''' <summary>
		''' Starts PrepareImediate on a background thread and returns at once. The outcome shows
		''' only in PrepareComplete and lastErrorString. Because the thread is a background thread,
		''' it does not keep the process alive.
		''' </summary>
		Public Sub Prepare()
			Dim lPatientDeLaRuche As New Threading.Thread(AddressOf PrepareImediate)
			lPatientDeLaRuche.IsBackground = True
			lPatientDeLaRuche.Start()
		End Sub

		''' <summary>
		''' Each listed parameter is reset to DBNull before Prepare. Exceptions are caught, so
		''' failure shows only as False and a message in lastErrorString.
		''' </summary>
		Public Function PrepareImediate() As Boolean
			Try
				Dim lParams As Object
				For Each lParams In params
					_Command.Parameters(lParams).Value = DBNull.Value
				Next
				_Command.Prepare()
				_PrepareComplete = True
				Return True
			Catch ex As Exception
				lastErrorString = ex.Message & vbCrLf & ex.StackTrace
				Return False
			End Try
		End Function

		''' <summary>
		''' The first call for a name creates the parameter, and later calls only change its value.
		''' When no type is forced, Date maps to DateTime, String or Nothing to NVarChar of
		''' pForceParamSize characters, and anything else to Double. For example, SetParams("p1",
		''' 42) creates a Double parameter. ODBC binds parameters by position, so the order of first
		''' calls must match the ? markers.
		''' </summary>
		Public Sub SetParams(pParamName As String, pParamValue As Object, Optional ByVal pForceParamType As Odbc.OdbcType = Nothing, Optional pForceParamSize As Integer = 255)
			If Not _Command.Parameters.Contains(pParamName) Then
				If pForceParamType = Nothing Then
					Select Case If(pParamValue, "").GetType ' Nothing : texte
						Case GetType(Date)
							_Command.Parameters.Add(pParamName, Odbc.OdbcType.DateTime)
						Case GetType(String)
							_Command.Parameters.Add(pParamName, Odbc.OdbcType.NVarChar, pForceParamSize)
						Case Else
							_Command.Parameters.Add(pParamName, Odbc.OdbcType.Double)
					End Select
				Else
					_Command.Parameters.Add(pParamName, pForceParamType, pForceParamSize)
				End If
			End If
			' Nothing, DBNull and the default Date are sent as DBNull; 0 and "" are kept.
			If pParamValue Is Nothing OrElse IsDBNull(pParamValue) OrElse (TypeOf pParamValue Is Date AndAlso CDate(pParamValue) = Date.MinValue) Then
				_Command.Parameters(pParamName).Value = DBNull.Value
			Else
				_Command.Parameters(pParamName).Value = pParamValue
			End If
		End Sub

		''' <summary>
		''' The returned recordset is open on the command, and the caller must close it.
		''' </summary>
		Public Function ExecuteQuery() As ADONET_ODBCRecordset
			Dim lRec As New ADONET_ODBCRecordset
			lRec.Open(_Command)
			Return lRec
		End Function
		''' <summary>
		''' The adapter opens a closed connection for the fill and closes it again afterwards.
		''' </summary>
		Public Function QueryToDataTable(Optional pDataTableName As String = "") As DataTable
			Dim lDT As New DataTable
			If pDataTableName <> "" Then lDT.TableName = pDataTableName
			Dim lDa As New Odbc.OdbcDataAdapter(Command)
			lDa.Fill(lDT)
			Return lDT
		End Function
		''' <summary>
		''' The number of affected rows is discarded.
		''' </summary>
		Public Sub ExecuteNonQuery()
			_Command.ExecuteNonQuery()
		End Sub
	End Class

End Class
