' Answers schema questions against the company database through the shared ADO connection
' ADOcnSBO. It can tell whether a view, procedure, function, table type, table or column exists,
' report a column's type, count a recordset's rows, and add a column. Every public method first
' calls VerifCnx, so the connection is opened on first use and then reused. Each method builds its
' SQL in one of two dialects chosen by IsB1HVersion: the PUBLIC catalog views filtered by schema
' name, or the SQL Server sys.objects and INFORMATION_SCHEMA views. Text values are embedded as
' quoted literals through SqlLit and SqlIdent rather than passed as parameters.
Imports SAPbouiCOM
Imports ObsaTix.Controles
Imports ObsaTix.Objets
Imports LorriNo.SBOTools.DI
Imports LorriNo.SBOTools.WebConnect

Partial Public Class SBOTools


    Partial Public Class ADO

        ''' <summary>
        ''' Each of these constants is a single string of Table.Column references separated by
        ''' semicolons, split over two lines with a line continuation.
        ''' </summary>
        Private Const FieldSBO As String = "@IXVINOR_DVTC_DFEVTS.U_action;" & _
         "@IXVINOR_DVTC_PARAMS.U_ReqSqlInfosItem"
        Private Const FieldWebConnect As String = "Flux.PreSAPAction;" & _
         "Flux.PostSAPAction"
        Private Const FieldCrystalBox As String = "CRExports.EmailsSQL;" & _
         "CRExports.AfterScriptOnSuccess;CRExports.AfterScriptOnError"

        ''' <summary>
        ''' Calls GetADOcnx only when ADOcnSBO is Nothing; an existing connection object is reused
        ''' as is, and its open state is not checked here.
        ''' </summary>
        Public Shared Sub VerifCnx()
            If ADOcnSBO Is Nothing Then
                ADOcnSBO = GetADOcnx()
            End If
        End Sub

        ''' <summary>
        ''' Doubles each single quote so the value stays inside a '...' literal, e.g. O'Brien
        ''' becomes O''Brien.
        ''' </summary>
        Private Shared Function SqlLit(pValue As String) As String
            Return Replace(pValue, "'", "''")
        End Function

        ''' <summary>
        ''' Doubles each double quote so the value stays inside a "..." quoted identifier, e.g. a"b
        ''' becomes a""b.
        ''' </summary>
        Private Shared Function SqlIdent(pValue As String) As String
            Return Replace(pValue, """", """""")
        End Function

        Public Shared Function ViewExists(pDataBaseName As String, pViewName As String) As Boolean
            Dim sqlViewInfos As String
            Dim TbView As New ADODB.Recordset
            VerifCnx()
            ' The query only selects the constant 1, so the answer depends only on whether at
            ' least one row came back.
            sqlViewInfos = "select 1 from "
            If IsB1HVersion Then
                sqlViewInfos = sqlViewInfos & "public.objects where object_name = '" & SqlLit(pViewName) & "' " & _
                    " and Schema_Name='" & SqlLit(pDataBaseName) & "' "
                sqlViewInfos &= " and Object_type ='VIEW'"
            Else
                ' In this branch pDataBaseName is not used: sys.objects lists objects of the
                ' database the connection is currently on, and type 'V' marks views.
                sqlViewInfos = sqlViewInfos & "sys.objects where name = '" & SqlLit(pViewName) & "' " & _
                                  " "
                sqlViewInfos &= " and type ='V'"

            End If

            TbView.Open(sqlViewInfos, ADOcnSBO)
            ' EOF right after Open means no matching row, which gives False.
            ViewExists = Not TbView.EOF
            TbView.Close()
        End Function

        Public Shared Function ProcExists(pDataBaseName As String, pProcName As String) As Boolean
            Dim sqlProcInfos As String
            Dim TbProc As New ADODB.Recordset
            Call VerifCnx()
            sqlProcInfos = "select 1 from "
            If IsB1HVersion Then
                sqlProcInfos = sqlProcInfos & "public.objects where object_name = '" & SqlLit(pProcName) & "' " & _
                                                " and Schema_Name='" & SqlLit(pDataBaseName) & "' "
                sqlProcInfos &= " and Object_type ='PROCEDURE' "

            Else
                ' Type 'P' is a SQL stored procedure in sys.objects; the database argument is
                ' again not part of the filter.
                sqlProcInfos &= "sys.objects where name = '" & SqlLit(pProcName) & "' " & _
                                " "
                sqlProcInfos &= " and type ='P' "
            End If

            TbProc.Open(sqlProcInfos, ADOcnSBO)
            ProcExists = Not TbProc.EOF
            TbProc.Close()
        End Function

        Public Shared Function FunctionExists(pDataBaseName As String, pProcName As String) As Boolean
            Dim sqlFuncInfos As String
            Dim TbFunction As New ADODB.Recordset
            Call VerifCnx()
            sqlFuncInfos = "select 1 from "
            If IsB1HVersion Then
                sqlFuncInfos = sqlFuncInfos & "public.objects where object_name = '" & SqlLit(pProcName) & "' " & _
                                " and Schema_Name='" & SqlLit(pDataBaseName) & "' "
                sqlFuncInfos &= " and Object_type ='FUNCTION' "
            Else
                sqlFuncInfos &= "sys.objects where name = '" & SqlLit(pProcName) & "' " & _
                                " "
                ' IF, FN and TF are the inline table-valued, scalar and table-valued function
                ' types, so any of the three counts as a match.
                sqlFuncInfos &= " and type  in ('IF','FN','TF')"
            End If
            TbFunction.Open(sqlFuncInfos, ADOcnSBO)
            FunctionExists = Not TbFunction.EOF
            TbFunction.Close()
        End Function

        Public Shared Function TableTypeExists(pDataBaseName As String, pTableTypeName As String) As Boolean
            Dim sqlTableTypeInfos As String
            Dim TbTableTypeInfos As New ADODB.Recordset
            Call VerifCnx()
            sqlTableTypeInfos = "select 1 from "
            If IsB1HVersion Then
                sqlTableTypeInfos = sqlTableTypeInfos & "public.objects where object_name = '" & SqlLit(pTableTypeName) & "' " & _
                                " and Schema_Name='" & SqlLit(pDataBaseName) & "' "
                ' This branch matches catalog objects of type TABLE under the given name and
                ' schema.
                sqlTableTypeInfos &= " and Object_type ='TABLE' "

            Else
                ' SQL Server keeps table types in sys.table_types; their backing object in
                ' sys.objects has type TT and is reached through type_table_object_id.
                sqlTableTypeInfos = sqlTableTypeInfos & "sys.objects where object_id in (select type_table_object_id from sys.table_types where name = '" & SqlLit(pTableTypeName) & "') " & _
                                " "
                sqlTableTypeInfos &= " and  type ='TT' "
            End If
            TbTableTypeInfos.Open(sqlTableTypeInfos, ADOcnSBO)
            TableTypeExists = Not TbTableTypeInfos.EOF
            TbTableTypeInfos.Close()
        End Function

        ''' <summary>
        ''' Declared without As, so the Boolean computed from EOF is returned as Object.
        ''' </summary>
        Public Shared Function TableExists(pDataBaseName As String, pTableName As String)
            Dim TbTableInfos As New ADODB.Recordset
            Call VerifCnx()
            If IsB1HVersion Then
                TbTableInfos.Open("SELECT 1 FROM PUBLIC.TABLES WHERE " & _
                    "SCHEMA_NAME='" & SqlLit(pDataBaseName) & "' AND TABLE_NAME='" & SqlLit(pTableName) & "'",
                    ADOcnSBO
                    )
            Else
                ' The three-part name "db".INFORMATION_SCHEMA.TABLES queries the named database's
                ' catalog, unlike the sys.objects checks above.
                TbTableInfos.Open("SELECT 1 FROM " & _
                      """" & SqlIdent(pDataBaseName) & """.INFORMATION_SCHEMA.TABLES WHERE " & _
                      "TABLE_NAME='" & SqlLit(pTableName) & "'",
                      ADOcnSBO
                      )
            End If
            TableExists = Not TbTableInfos.EOF
            TbTableInfos.Close()
        End Function

        Public Shared Function ColumnExists(pDataBaseName As String, pTableName As String, pColumnName As String) As Boolean
            Dim TbColInfos As New ADODB.Recordset
            Call VerifCnx()
            If IsB1HVersion Then
                TbColInfos.Open("SELECT 1 FROM PUBLIC.TABLE_COLUMNS WHERE " & _
                    "SCHEMA_NAME='" & SqlLit(pDataBaseName) & "' AND TABLE_NAME='" & SqlLit(pTableName) & "' " & _
                    "AND COLUMN_NAME='" & StrClean(pColumnName, False) & "'",
                    ADOcnSBO
                    )
            Else
                TbColInfos.Open("SELECT 1 FROM " & _
                       """" & SqlIdent(pDataBaseName) & """.INFORMATION_SCHEMA.COLUMNS WHERE " & _
                       "TABLE_NAME='" & SqlLit(pTableName) & "' AND COLUMN_NAME='" & StrClean(pColumnName, False) & "'",
                       ADOcnSBO
                       )
            End If
            ColumnExists = Not TbColInfos.EOF
            TbColInfos.Close()
        End Function

        Public Shared Function GetColumnInfos(pDataBaseName As String, pTableName As String, pColumnName As String) As ADODB.Recordset
            Dim TbColInfos As New ADODB.Recordset
            Call VerifCnx()
            ' The recordset is returned still open, so the caller reads it and must close it; both
            ' branches expose the same four column names, so callers need not know the dialect.
            If IsB1HVersion Then
                ' LENGTH is read twice, as CHARACTER_MAXIMUM_LENGTH and as NUMERIC_PRECISION, so
                ' the column set matches the INFORMATION_SCHEMA one.
                TbColInfos.Open("SELECT DATA_TYPE_NAME AS DATA_TYPE, LENGTH AS CHARACTER_MAXIMUM_LENGTH, " & _
                "LENGTH AS  NUMERIC_PRECISION, SCALE AS NUMERIC_SCALE FROM PUBLIC.TABLE_COLUMNS WHERE " & _
                    "SCHEMA_NAME='" & SqlLit(pDataBaseName) & "' AND TABLE_NAME='" & SqlLit(pTableName) & "' " & _
                    "AND COLUMN_NAME='" & StrClean(pColumnName, False) & "'",
                    ADOcnSBO
                    )
            Else
                TbColInfos.Open("SELECT DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, " & _
                   "NUMERIC_PRECISION, NUMERIC_SCALE FROM " & _
                       """" & SqlIdent(pDataBaseName) & """.INFORMATION_SCHEMA.COLUMNS WHERE " & _
                       "TABLE_NAME='" & SqlLit(pTableName) & "' AND COLUMN_NAME='" & StrClean(pColumnName, False) & "'",
                       ADOcnSBO
                       )
            End If
            Return TbColInfos
        End Function

        Public Shared Sub AddColumn(pDataBaseName As String, pTableName As String, pColumnName As String, pType As String)
            Dim sqlExec As String
            Call VerifCnx()
            ' pType is appended verbatim as the column definition, e.g. NVARCHAR(50), so it must
            ' be valid DDL for the active dialect.
            If IsB1HVersion Then
                ' This dialect wraps the new column in ADD ( ... ) and addresses the table as
                ' "schema"."table".
                sqlExec = "ALTER TABLE """ & SqlIdent(pDataBaseName) & """.""" & SqlIdent(pTableName) & """ " & _
                          "ADD ( """ & SqlIdent(pColumnName) & """ " & pType & ")"
            Else
                ' The db..table form leaves the schema out, so the database's default schema is
                ' used.
                sqlExec = "ALTER TABLE """ & SqlIdent(pDataBaseName) & """..""" & SqlIdent(pTableName) & """ " & _
                          "ADD """ & SqlIdent(pColumnName) & """ " & pType
            End If
            ' The DDL runs directly on the connection; any error raised by ADO goes to the caller.
            ADOcnSBO.Execute(sqlExec)
        End Sub

        Public Shared Function GetRecordCount(pTb As ADODB.Recordset) As Integer
            GetRecordCount = pTb.RecordCount
            ' ADO reports -1 when the cursor cannot give a count, as with a forward-only cursor;
            ' the source query is then counted on the server instead.
            If GetRecordCount = -1 Then
                Call VerifCnx()
                ' Wraps the original SQL as a derived table, e.g. Source SELECT A FROM T gives
                ' SELECT COUNT(*) FROM (SELECT A FROM T)v; Source must be a query usable as a
                ' subquery, and it runs a second time.
                Dim SqlRecCount As String = "SELECT COUNT(*) FROM (" + pTb.Source + ")v"
                Dim TbRecCount As New ADODB.Recordset
                TbRecCount.Open(SqlRecCount, ADOcnSBO)
                GetRecordCount = CInt(TbRecCount(0).Value)
                TbRecCount.Close()
            End If
        End Function

    End Class


End Class
